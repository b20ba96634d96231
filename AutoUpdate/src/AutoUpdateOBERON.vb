Imports System.IO
Imports System.Text
Imports AutoUpdate.CodeDom
Imports AutoUpdate.Exceptions
Imports AutoUpdate.Strings

''' <summary>
''' Runs the commands of AutoUpdateCommand.txt in the application folder, one a line, fields
''' separated by "|": MOVE|source|destination replaces the destination with the source, and
''' DELETE|path deletes the file. A relative path is taken from the application folder.
''' </summary>
Public Class AutoUpdateOBERON

    Private Const C_COMMAND_FILE_NAME As String = "AutoUpdateCommand.txt"  ' do not localize

    ''' <summary>
    ''' A failing line is added to u_CounterWatch as an error and the run goes on with the next
    ''' line; each file left for the restart adds one to urf_RebootCount. The result fails only
    ''' when the command file cannot be read.
    ''' </summary>
    Public Function ExecuteCommandFromFile(ByVal u_CounterWatch As CounterWatch, ByRef urf_RebootCount As Integer) As ZalvonoException
        Dim lo_Folder As String = My.Application.Info.DirectoryPath
        Dim lo_CommandFilePath As String = Path.Combine(lo_Folder, C_COMMAND_FILE_NAME)
        Dim lo_Lines As String()

        Try
            lo_Lines = File.ReadAllLines(lo_CommandFilePath, Encoding.Default)
        Catch ex As Exception
            Dim lo_Return As ZalvonoException = [Get]("Súbor s príkazmi aktualizácie '" & lo_CommandFilePath & "' nie je možné načítať. " & ex.Message)
            u_CounterWatch.AddError(lo_Return.Message)
            Return lo_Return
        End Try

        For Each lo_Line As String In lo_Lines
            If lo_Line.Trim.Length = 0 Then Continue For

            Dim lo_Fields As String() = Convert_To_ArrayString(lo_Line, u_ApplyTRIM:=True)
            Dim lo_RequireReboot As Boolean = False
            Dim lo_Result As ZalvonoException

            If lo_Fields(0) = "MOVE" AndAlso lo_Fields.Length = 3 Then
                lo_Result = IO.Files.MoveFileEx(Path.Combine(lo_Folder, lo_Fields(1)), Path.Combine(lo_Folder, lo_Fields(2)), lo_RequireReboot)
            ElseIf lo_Fields(0) = "DELETE" AndAlso lo_Fields.Length = 2 Then
                lo_Result = IO.Files.DeleteFileEx(Path.Combine(lo_Folder, lo_Fields(1)), lo_RequireReboot)
            Else
                lo_Result = [Get]("Neznámy príkaz alebo chybný počet údajov v riadku '" & lo_Line & "'.")
            End If

            If lo_Result.Result Then
                u_CounterWatch.IncreaseSuccessfully()
            Else
                u_CounterWatch.AddError(lo_Result.Message)
            End If
            If lo_RequireReboot Then urf_RebootCount += 1
        Next

        Return GetOK()
    End Function

End Class
