<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.BtnStart = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.tbxAppPath = New System.Windows.Forms.TextBox()
        Me.tbxPort = New System.Windows.Forms.TextBox()
        Me.tbxVirtPath = New System.Windows.Forms.TextBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.sslp = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cert = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.choose = New System.Windows.Forms.Button()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.c2 = New System.Windows.Forms.Label()
        Me.c1 = New System.Windows.Forms.Label()
        Me.c3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'BtnStart
        '
        Me.BtnStart.Location = New System.Drawing.Point(18, 190)
        Me.BtnStart.Name = "BtnStart"
        Me.BtnStart.Size = New System.Drawing.Size(75, 23)
        Me.BtnStart.TabIndex = 0
        Me.BtnStart.Text = "Start"
        Me.BtnStart.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(174, 190)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(75, 23)
        Me.btnStop.TabIndex = 1
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'tbxAppPath
        '
        Me.tbxAppPath.Location = New System.Drawing.Point(18, 29)
        Me.tbxAppPath.Name = "tbxAppPath"
        Me.tbxAppPath.Size = New System.Drawing.Size(231, 20)
        Me.tbxAppPath.TabIndex = 2
        Me.tbxAppPath.Text = "C:\"
        '
        'tbxPort
        '
        Me.tbxPort.Location = New System.Drawing.Point(18, 87)
        Me.tbxPort.Name = "tbxPort"
        Me.tbxPort.Size = New System.Drawing.Size(75, 20)
        Me.tbxPort.TabIndex = 3
        Me.tbxPort.Text = "8088"
        '
        'tbxVirtPath
        '
        Me.tbxVirtPath.Location = New System.Drawing.Point(18, 149)
        Me.tbxVirtPath.Name = "tbxVirtPath"
        Me.tbxVirtPath.Size = New System.Drawing.Size(231, 20)
        Me.tbxVirtPath.TabIndex = 4
        Me.tbxVirtPath.Text = "/"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(18, 238)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(85, 13)
        Me.LinkLabel1.TabIndex = 5
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "kkkkkkkkkkkkk"
        Me.LinkLabel1.Visible = False
        '
        'sslp
        '
        Me.sslp.Location = New System.Drawing.Point(281, 87)
        Me.sslp.Name = "sslp"
        Me.sslp.Size = New System.Drawing.Size(75, 20)
        Me.sslp.TabIndex = 6
        Me.sslp.Text = "443"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Rootpath:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "HTTP Port:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(278, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "SSL Port:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 133)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "URL:"
        '
        'cert
        '
        Me.cert.Location = New System.Drawing.Point(281, 29)
        Me.cert.Name = "cert"
        Me.cert.Size = New System.Drawing.Size(231, 20)
        Me.cert.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(278, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(184, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "SSL Certificate Hash or Serialnumber:"
        '
        'choose
        '
        Me.choose.Location = New System.Drawing.Point(437, 55)
        Me.choose.Name = "choose"
        Me.choose.Size = New System.Drawing.Size(75, 23)
        Me.choose.TabIndex = 13
        Me.choose.Text = "Choose"
        Me.choose.UseVisualStyleBackColor = True
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(278, 238)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(85, 13)
        Me.LinkLabel2.TabIndex = 14
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "kkkkkkkkkkkkk"
        Me.LinkLabel2.Visible = False
        '
        'c2
        '
        Me.c2.AutoSize = True
        Me.c2.Location = New System.Drawing.Point(278, 156)
        Me.c2.Name = "c2"
        Me.c2.Size = New System.Drawing.Size(190, 13)
        Me.c2.TabIndex = 16
        Me.c2.Text = "in case you are interested in the library,"
        '
        'c1
        '
        Me.c1.AutoSize = True
        Me.c1.Location = New System.Drawing.Point(278, 133)
        Me.c1.Name = "c1"
        Me.c1.Size = New System.Drawing.Size(164, 13)
        Me.c1.TabIndex = 15
        Me.c1.Text = "Please contact info@webserver.example"
        '
        'c3
        '
        Me.c3.AutoSize = True
        Me.c3.Location = New System.Drawing.Point(279, 187)
        Me.c3.Name = "c3"
        Me.c3.Size = New System.Drawing.Size(163, 26)
        Me.c3.TabIndex = 17
        Me.c3.Text = "more features or the sourcecode." & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(535, 285)
        Me.Controls.Add(Me.c3)
        Me.Controls.Add(Me.c2)
        Me.Controls.Add(Me.c1)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.choose)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cert)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.sslp)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.tbxVirtPath)
        Me.Controls.Add(Me.tbxPort)
        Me.Controls.Add(Me.tbxAppPath)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.BtnStart)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Text = "Selravio Web Server"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnStart As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents tbxAppPath As System.Windows.Forms.TextBox
    Friend WithEvents tbxPort As System.Windows.Forms.TextBox
    Friend WithEvents tbxVirtPath As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents sslp As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents cert As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents choose As Button
    Friend WithEvents LinkLabel2 As LinkLabel
    Friend WithEvents c2 As Label
    Friend WithEvents c1 As Label
    Friend WithEvents c3 As Label

End Class
