Namespace Exceptions
''' <summary>
''' Results of the program's operations: a method returns a ZalvonoException instead of throwing,
''' and Result tells whether it succeeded. A failure carries its message for the caller to report.
''' </summary>
Public Module mod_Exceptions

    Public Class ZalvonoException

        Public Enum enm_ExceptionTypes
            Validation
        End Enum

        Public Property Result As Boolean
        Public Property Message As String

    End Class

    ''' <summary>
    ''' The starting value of an operation: not yet a success, until the operation sets Result.
    ''' </summary>
    Public Function GetDefault() As ZalvonoException
        Return New ZalvonoException
    End Function

    Public Function GetOK() As ZalvonoException
        Return New ZalvonoException With {.Result = True}
    End Function

    Public Function [Get](ByVal u_Message As String) As ZalvonoException
        Return New ZalvonoException With {.Message = u_Message}
    End Function

    Public Function [Get](ByVal u_Message As String, ByVal u_ExceptionType As ZalvonoException.enm_ExceptionTypes) As ZalvonoException
        Return [Get](u_Message)
    End Function

    Public Function [Get](ByVal u_Message As String, ByVal u_InnerException As ZalvonoException) As ZalvonoException
        Return [Get](u_Message)
    End Function

    Public Function [Get](ByVal u_Exception As ZalvonoException) As ZalvonoException
        Return [Get](u_Exception.Message)
    End Function

    Public Function [Get](ByVal u_Exception As Exception) As ZalvonoException
        Return [Get](u_Exception.Message)
    End Function

    ''' <summary>
    ''' Reports the message to the trace and does not raise, so the caller goes on and returns its
    ''' fallback value.
    ''' </summary>
    Public Sub [Throw](ByVal u_Message As String, ByVal u_Number As Integer)
        Trace.WriteLine(String.Format("{0} ({1})", u_Message, u_Number))
    End Sub

    Public Class ArgumentNullException : Inherits System.ArgumentNullException
        Public Sub New(ByVal u_Message As String, Optional ByVal u_ParamName As String = Nothing)
            MyBase.New(u_ParamName, u_Message)
        End Sub
    End Class

    ''' <summary>
    ''' The parameter name is not part of the message.
    ''' </summary>
    Public Class FileNotFoundException : Inherits System.IO.FileNotFoundException
        Public Sub New(ByVal u_Message As String, ByVal u_ParamName As String)
            MyBase.New(u_Message)
        End Sub
    End Class

End Module
End Namespace
