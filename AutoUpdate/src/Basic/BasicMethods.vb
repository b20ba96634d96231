Imports System.Security.Principal

Namespace Basic
Public Class BasicMethods

    ''' <summary>
    ''' Whether this process runs with administrator rights.
    ''' </summary>
    Public Shared ReadOnly Property ApplicationIsRunningAsAdministrator As Boolean
        Get
            Return New WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole(WindowsBuiltInRole.Administrator)
        End Get
    End Property

End Class
End Namespace
