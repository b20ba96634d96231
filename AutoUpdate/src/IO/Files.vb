' Offers shared helpers that write strings to files, read file times, attributes and sizes, format
' byte counts, sort file names by extension, test whether a file is locked, and delete or move
' files. Failures come back as a result object built by GetDefault, GetOK or [Get], whose Result
' is checked, instead of being thrown; only GetFileSize throws. File_IsUse and DeleteFile are the
' shared building blocks: Write and MoveFileEx clear an existing target through DeleteFile.
' MoveFileEx and DeleteFileEx first ask File_IsUse, and when the file is locked they schedule the
' work for the next Windows restart and set the caller's reboot flag.
Imports System.IO
Imports AutoUpdate.Exceptions.mod_Exceptions

Namespace IO
Public Class Files

#Region " Declarations "


#Region " Enumerations "

    ''' <summary>
    ''' Chooses which timestamp GetLastAccess returns: Open gives LastAccessTime and Write gives
    ''' LastWriteTime.
    ''' </summary>
    Public Enum enm_FileLastAccessMode As Byte
        Open = 0
        Write = 1
    End Enum

    Public Enum enm_Version_Info_Err

        Version_Info_Nothing = -3
        Version_Info_Error_Read = -2
        Version_Info_File_Not_Found = -1
        Version_Info_No_Error = 0

        Version_Info_Older = 1
        Version_Info_Later = 2

    End Enum
#End Region


#Region " Variables "
    Private Const BUFFER_SIZE As Integer = 65536 ' default 65536 B (64 KB)
    Private Shared lcRaiseEventTime As Integer = 1000

    Public Shared Property RaiseEventTime As Integer
        <DebuggerStepThrough()>
        Get
            Return lcRaiseEventTime
        End Get
        <DebuggerStepThrough()>
        Set(ByVal value As Integer)
            lcRaiseEventTime = value
        End Set
    End Property




#End Region

#End Region

#Region " Enums "

    Public Enum enm_File_Types
        Other = 0
        Unknown = 1
        Document = 10
        HelpFile = 12
        Image = 20
        Archive = 30

    End Enum

#End Region

    ''' <summary>
    ''' Progress callback signature; because u_Cancel is ByRef, a handler can set it to True and the
    ''' caller can read that back as a request to stop.
    ''' </summary>
    Public Delegate Sub dgProgressChange(
                                  ByVal u_FileSource As String,
                                  ByVal u_FileDestination As String,
                                  ByVal u_Status_Bytes As Long,
                                  ByVal u_Status_Percent As Short,
                                  ByRef u_Cancel As Boolean
                                  )

#Region " Methods "

    ''' <summary>
    ''' Returns a result object whose Result is True only after the whole string has been written;
    ''' each failure goes to Ending, so an open stream is always disposed.
    ''' </summary>
    Public Shared Function Write(ByVal u_Data As String,
                                     ByVal u_FilePath As String,
                                     Optional ByVal u_OverwriteIfExisting As Boolean = True,
                                     Optional ByVal u_Encoding As System.Text.Encoding = Nothing
                                    ) As ZalvonoException
        On Error Resume Next

        Dim mObj_Return As ZalvonoException = GetDefault(), mObj_Exc As New ZalvonoException
        Dim mBy() As Byte
        Dim mOBJE_Bytes As System.Text.Encoding
        Dim mOBJFs As FileStream = Nothing
        ' VB string comparison treats Nothing as equal to String.Empty, so a Nothing path is
        ' rejected here too.
        If u_FilePath = String.Empty Then mObj_Return = [Get]("Je potrebné zadať umiestnenie súboru.") : GoTo Ending
            ' ak existuje, skontrolujem ci ju maze
            If System.IO.File.Exists(u_FilePath) = True Then
            If u_OverwriteIfExisting = False Then
                mObj_Return = [Get]("Súbor v zadanej ceste '" & u_FilePath & "' už existuje.") : GoTo Ending
            Else
                ' DeleteFile clears a read-only flag first, so a read-only target can still be
                ' replaced; if deletion fails, its result is wrapped and returned.
                mObj_Exc = DeleteFile(u_FilePath)
                If mObj_Exc.Result = False Then mObj_Return = [Get](mObj_Exc) : GoTo Ending
            End If
        End If

        ' zapisem
        Err.Clear()
        mOBJFs = New FileStream(u_FilePath, FileMode.Create, FileAccess.Write)
        If Err.Number <> 0 Then
            Dim ERR_DESC As String = Err.Description
            mObj_Return = [Get]("Chyba pri vytváraní súboru '" & u_FilePath & ". " & vbCrLf & vbCrLf & ERR_DESC)
            GoTo Ending
        End If

        ' Without an explicit encoding, the platform default encoding is used; GetBytes writes no
        ' preamble, so UTF-8 output has no byte-order mark.
        mOBJE_Bytes = Text.Encoding.Default
        If u_Encoding IsNot Nothing Then mOBJE_Bytes = u_Encoding

        mBy = mOBJE_Bytes.GetBytes(u_Data)
        mOBJFs.Write(mBy, 0, mBy.Length)
        ' This check also catches a failure in GetBytes, because On Error Resume Next carries on
        ' to Write after it.
        If Err.Number <> 0 Then
            Dim ERR_DESC As String = Err.Description
            mObj_Return = [Get]("Chyba pri uložení súboru'" & u_FilePath & ". " & vbCrLf & vbCrLf & ERR_DESC)
            GoTo Ending
        End If
        mOBJFs.Close()
        mOBJE_Bytes = Nothing
        mObj_Return.Result = True
Ending:
        If mOBJFs IsNot Nothing Then mOBJFs.Dispose() : mOBJFs = Nothing
        Return mObj_Return
    End Function

    ''' <summary>
    ''' On any error, or for a mode other than the two listed, the function falls off the end and
    ''' returns the default Date.
    ''' </summary>
    Public Shared Function GetLastAccess(ByVal u_FilePath As String, ByVal u_Mode As enm_FileLastAccessMode) As Date
        On Error Resume Next

        Dim mOBJFi As New FileInfo(u_FilePath)
        Select Case u_Mode
            Case enm_FileLastAccessMode.Open : Return mOBJFi.LastAccessTime
            Case enm_FileLastAccessMode.Write : Return mOBJFi.LastWriteTime

        End Select

    End Function

    ''' <summary>
    ''' If reading the attributes raises an error, On Error Resume Next skips the Return and the
    ''' function yields 0.
    ''' </summary>
    Public Shared Function GetAttributes(ByVal u_FilePath As String) As System.IO.FileAttributes
        On Error Resume Next

        Dim mOBJFi As New FileInfo(u_FilePath)
        Return mOBJFi.Attributes

    End Function

    ''' <summary>
    ''' These two checks run before On Error Resume Next, so their exceptions reach the caller; a
    ''' later failure while reading the length returns 0 instead.
    ''' </summary>
    Public Shared Function GetFileSize(ByVal u_FilePath As String) As Long

        If u_FilePath = String.Empty Then Throw New ArgumentNullException("Je potrebné zadať umiestnenie súboru.")
        If File.Exists(u_FilePath) = False Then Throw New System.IO.FileNotFoundException("Súbor v zadanej ceste '" & u_FilePath & "' neexistuje.")

        On Error Resume Next
        Dim mOBJFi As New FileInfo(u_FilePath)
        Return mOBJFi.Length

    End Function

    ''' <summary>
    ''' A missing file gives "0 B" rather than an error.
    ''' </summary>
    Public Shared Function GetFileSizeWithUnit(ByVal u_FilePath As String) As String

        On Error Resume Next
        Dim Return_Val As String = "0 B"
        If File.Exists(u_FilePath) = False Then Return (Return_Val)

        Dim mOBJFi As New FileInfo(u_FilePath)
        Return_Val = FormatFileSizeWithUnit(mOBJFi.Length)
        Return (Return_Val)
    End Function

    ''' <summary>
    ''' Uses 1024-based steps rounded to two decimals, for example 1536 gives "1.5 kB" and 1048576
    ''' gives "1 MB"; a negative size falls into the first branch, so -5 gives "-5 B".
    ''' </summary>
    Public Shared Function FormatFileSizeWithUnit(ByVal u_FileSize As Long) As String

        On Error Resume Next
        Dim Return_Val As String = "0 B"
        If u_FileSize < 1024 Then
            ' Byte (B) - mensie ako 1024 B
            Return_Val = u_FileSize & " B"
            Return (Return_Val)
        End If

        If u_FileSize >= 1024 And u_FileSize < 1048576 Then
            ' KiloByte (KB) - medzi 1024 B (1 KB) - 1048576 B (1024 KB)
            Return_Val = Math.Round(u_FileSize / 1024, 2) & " kB"
            Return (Return_Val)
        End If

        If u_FileSize >= 1048576 And u_FileSize < 1073741824 Then
            ' MegaByte (MB) - medzi 1048576 B (1 MB) - 1073741824 B (1024 MB)
            Return_Val = Math.Round(u_FileSize / 1024 / 1024, 2) & " MB"
            Return (Return_Val)
        End If

        If u_FileSize >= 1073741824 Then
            ' GigaByte (GB) - vecsie ako 1073741824 B (1024 MB)
            Return_Val = Math.Round(u_FileSize / 1024 / 1024 / 1024, 2) & " GB"
            Return (Return_Val)
        End If

        Return_Val = u_FileSize & " B"
        Return (Return_Val)
    End Function

    ''' <summary>
    ''' Reports True when the file cannot be opened exclusively, False when it can, and UseDefault
    ''' when it does not exist.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Shared Function File_IsUse(ByVal u_File As String) As TriState


        Dim Return_Val As TriState = TriState.UseDefault
        Dim ErrExc As ZalvonoException = Nothing

        Try
            If File.Exists(u_File) = False Then Throw New System.IO.FileNotFoundException("Súbor '" & u_File & "' neexistuje.")

            Dim mOBJFs As FileStream = Nothing
            Try
                ' FileShare.None fails if any other handle is open; any exception counts as in
                ' use, access denied included.
                mOBJFs = New FileStream(u_File, FileMode.Open, FileAccess.Read, FileShare.None)
                Return_Val = TriState.[False]
            Catch Exc As Exception
                Return_Val = TriState.[True]
            Finally
                If mOBJFs IsNot Nothing Then mOBJFs.Close()
                mOBJFs = Nothing
            End Try

        Catch Exc As Exception
            Return_Val = TriState.UseDefault
        End Try

        Return Return_Val
    End Function

    ''' <summary>
    ''' Maps the extension, case-insensitively, to a category: "photo.JPG" gives "jpg" and so Image;
    ''' an empty name, no extension or an unlisted one gives Unknown.
    ''' </summary>
    Public Shared Function Get_FileType_byExtension(ByVal u_FileName As String) As enm_File_Types
        On Error Resume Next

        If String.IsNullOrEmpty(u_FileName) = True OrElse u_FileName.Trim.Length = 0 Then Return enm_File_Types.Unknown
        Dim mStr_Extension As String = System.IO.Path.GetExtension(u_FileName)
        ' Path.GetExtension returns the extension with its leading dot, for example ".jpg", so the
        ' dot is removed before matching.
        If mStr_Extension.Contains(".") AndAlso mStr_Extension.Substring(0, 1) = "." Then mStr_Extension = mStr_Extension.Substring(1)


        Select Case mStr_Extension.ToLower
            Case "jpg", "jpeg", "png", "gif", "bmp", "wmf", "ico", "icn", "tif", "tiff", "pcd", "psd", "ps", "psid", "psp", "pub", "pict", "pif", "pnt", "pit", "pbm"
                Return enm_File_Types.Image

            Case "doc", "xls", "1sp", "3df", "dochtml", "docm", "docmhtml", "docx", "docxml", "pdf", "msw", "txt", "htm", "html", "xml", "ods", "odt", "odt#", "otp", "ots", "ott", "oxt", "ppt", "pot", "ppg", "rtf", "sdc", "sdp", "sdw", "xlc", "xmls"
                Return enm_File_Types.Document

            Case "chm"
                Return enm_File_Types.HelpFile

            Case "zip", "rar", "r01", "r00", "tar", "7z", "cab", "sfx", "ace", "arj", "jar", "lzh", "lha", "gz", "pae"
                Return enm_File_Types.Archive

            Case Else : Return enm_File_Types.Unknown

        End Select

    End Function

    ''' <summary>
    ''' urf_RequireReboot is only ever set to True here, never reset, so the caller has to set it to
    ''' False before calling.
    ''' </summary>
    Public Shared Function MoveFileEx(ByVal u_FilePath_Source As String, ByVal u_FilePath_Destination As String, ByRef urf_RequireReboot As Boolean) As ZalvonoException

        On Error Resume Next

        Dim Return_Val As ZalvonoException = GetDefault(), mOBJExc As ZalvonoException = Nothing
        If File.Exists(u_FilePath_Destination) = True Then
            ' A UseDefault result, such as when the file disappears after the Exists check, goes
            ' to the delete branch just like False.
            Dim mEnum_File_Usage As TriState = File_IsUse(u_FilePath_Destination)
            If mEnum_File_Usage = TriState.True Then
                ' sa snazila vymazat, ale subor je prave pouzivany
                ' takze skusim skopirovat subor "nabuduce pri spusteni systemu"
                If Basic.BasicMethods.ApplicationIsRunningAsAdministrator = False Then
                    Return [Get]("Nie je možné nahradiť súbor '" & u_FilePath_Destination & "', pretože v tejto chvíli je už používaný. Aby bolo možné súbor nahradiť, aplikáciu je potrebné spustiť s právami administrátora.", ZalvonoException.enm_ExceptionTypes.Validation)
                Else
                    ' MOVEFILE_REPLACE_EXISTING with MOVEFILE_DELAY_UNTIL_REBOOT records the move
                    ' for the next Windows start; a zero return means the request was refused.
                    Dim Int_Ret As Integer = API.mod_API.MoveFileEx(u_FilePath_Source, u_FilePath_Destination, API.mod_API.MOVEFILE_REPLACE_EXISTING Or API.mod_API.MOVEFILE_DELAY_UNTIL_REBOOT)
                    If Int_Ret = 0 Then
                        Return [Get]("Chyba pri presúvaní súboru z '" & u_FilePath_Source & "' do '" & u_FilePath_Destination & "'.")
                    Else
                        urf_RequireReboot = True
                        Return GetOK()
                    End If
                End If
            Else

                ' vymazem
                mOBJExc = DeleteFile(u_FilePath_Destination)
                ' The delete failure is passed in so that its detail travels with the move error.
                If mOBJExc.Result = False Then Return [Get]("Chyba pri presunutí súboru z '" & u_FilePath_Source & "' do '" & u_FilePath_Destination & "', cieľový súbor nebolo možné vymazať.", mOBJExc)
            End If

        End If

        ' presuniem
        Err.Clear()
        System.IO.File.Move(u_FilePath_Source, u_FilePath_Destination)
        If Err.Number <> 0 Then
            Return_Val = [Get]("Chyba pri presúvaní súboru z '" & u_FilePath_Source & "' do '" & u_FilePath_Destination & "'." & vbCrLf & vbCrLf & Err.Description)
            Return (Return_Val)
        End If

        ' vratim hodnotu
        Return_Val = GetOK()
        Return (Return_Val)

    End Function

    ''' <summary>
    ''' Errors are caught and wrapped in the returned object; a missing file counts as a failure,
    ''' not as already deleted.
    ''' </summary>
    Public Shared Function DeleteFile(ByVal u_FilePath As String) As ZalvonoException
        Dim Return_Val As ZalvonoException = GetDefault()

        Try


            If System.IO.File.Exists(u_FilePath) = False Then Throw New Exceptions.mod_Exceptions.FileNotFoundException("Zadaný súbor '" & u_FilePath & "' neexistuje.", "u_FilePath")
            Dim mOBJFi As New FileInfo(u_FilePath)

            ' File.Delete refuses read-only files, so the attributes are reset first; setting
            ' Normal also clears the other attributes.
            If (mOBJFi.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                File.SetAttributes(u_FilePath, FileAttributes.Normal)
            End If

            File.Delete(u_FilePath)

            Return_Val.Result = True
        Catch Exc As Exception
            Return_Val = [Get](Exc)
        End Try

        Return (Return_Val)
    End Function

    ''' <summary>
    ''' A locked file is marked for deletion at the next restart and urf_RequireReboot is set; any
    ''' other file, missing ones too, goes to DeleteFile.
    ''' </summary>
    Public Shared Function DeleteFileEx(ByVal u_FilePath As String, ByRef urf_RequireReboot As Boolean) As ZalvonoException
        On Error Resume Next

        ' skusim bez pricinenia reboot zariadenia
        Dim Return_Val As ZalvonoException = GetDefault()
        Dim Enum_File_Usage As TriState = File_IsUse(u_FilePath)
        If Enum_File_Usage = TriState.True Then
            ' subor som nemohol vymazat, pretoze je prave pouzivany
            ' takze z pedsadim azda  abude mozne ho po restarte vymazat
            Dim Ret_Int As Integer = API.mod_API.MoveFileEx(u_FilePath, vbNullString, API.mod_API.enm_API_Const_File_Copy_Flag.MOVEFILE_DELAY_UNTIL_REBOOT)
            If Ret_Int = 0 Then
                Return_Val = [Get]("Chyba pri vymazaní súboru z '" & u_FilePath & "'.")
                Return (Return_Val)
            Else
                urf_RequireReboot = True
                Return_Val = GetOK()
                Return (Return_Val)
            End If
        Else
            Return_Val = DeleteFile(u_FilePath)
            Return (Return_Val)
        End If

    End Function


#End Region

End Class
End Namespace
