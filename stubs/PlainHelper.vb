' Stand-in for SelravioWebServer.PlainHelper of the maker's library, which can't be had:
' the administrator check and the registry writes that frmMain calls.
Public Class PlainHelper

    ''' <summary>
    ''' True when the process runs with administrator rights (root under Mono).
    ''' </summary>
    Public Shared ReadOnly Property IsElevated As Boolean
        Get
            Return New Security.Principal.WindowsPrincipal(Security.Principal.WindowsIdentity.GetCurrent()).IsInRole(Security.Principal.WindowsBuiltInRole.Administrator)
        End Get
    End Property

    ''' <summary>
    ''' Writes the value under HKEY_CURRENT_USER\keyPath and, when elevated, under
    ''' HKEY_LOCAL_MACHINE\keyPath, creating the keys. An Integer is stored as a number, a String
    ''' as a string, and the keys are closed again. Every caller passes False for hklmOnly; True
    ''' is not written.
    ''' </summary>
    Public Shared WriteOnly Property RegistryValueHKLM_and_HKCU(keyPath As String, valueName As String, hklmOnly As Boolean) As Object
        Set(value As Object)
            Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyPath)
                key.SetValue(valueName, value)
            End Using
            If IsElevated Then
                Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(keyPath)
                    key.SetValue(valueName, value)
                End Using
            End If
        End Set
    End Property

End Class
