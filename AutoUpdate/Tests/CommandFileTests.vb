Imports System.IO
Imports AutoUpdate.CodeDom
Imports AutoUpdate.Exceptions

''' <summary>
''' AutoUpdateOBERON reads AutoUpdateCommand.txt beside AutoUpdate.exe, here the test folder, so
''' the tests of this class share that file and run one after another.
''' </summary>
Public Class CommandFileTests

    Private ReadOnly lc_Folder As String = Path.GetDirectoryName(GetType(AutoUpdateOBERON).Assembly.Location)

    ''' <summary>
    ''' Deletes any leftover folder of this name with its contents and recreates it empty, so each
    ''' test starts from the files it writes itself, whatever an earlier run left behind.
    ''' </summary>
    Private Function NewWorkFolder(ByVal u_Name As String) As String
        Dim lo_Folder As String = Path.Combine(lc_Folder, u_Name)
        If Directory.Exists(lo_Folder) Then Directory.Delete(lo_Folder, True)
        Directory.CreateDirectory(lo_Folder)
        Return lo_Folder
    End Function

    ''' <summary>
    ''' With no lines the command file is deleted, which sets up the missing-file case; otherwise
    ''' the lines replace the whole file. The counters and the reboot count come back from
    ''' ExecuteCommandFromFile through the watch and the ByRef argument.
    ''' </summary>
    Private Function Execute(ByVal u_CounterWatch As CounterWatch, ByRef urf_RebootCount As Integer, ParamArray u_Lines As String()) As ZalvonoException
        Dim lo_CommandFile As String = Path.Combine(lc_Folder, "AutoUpdateCommand.txt")
        If u_Lines.Length = 0 Then File.Delete(lo_CommandFile) Else File.WriteAllLines(lo_CommandFile, u_Lines)
        Return New AutoUpdateOBERON().ExecuteCommandFromFile(u_CounterWatch, urf_RebootCount)
    End Function

    <Fact>
    Public Sub MovesAndDeletesEachLineAndGoesOnAfterABadLine()
        Dim lo_Work As String = NewWorkFolder("commands")
        File.WriteAllText(Path.Combine(lo_Work, "new1.txt"), "new 1")
        File.WriteAllText(Path.Combine(lo_Work, "new2.txt"), "new 2")
        File.WriteAllText(Path.Combine(lo_Work, "one.txt"), "old 1")
        File.WriteAllText(Path.Combine(lo_Work, "old1.txt"), "x")
        File.WriteAllText(Path.Combine(lo_Work, "old2.txt"), "x")
        Dim lo_Watch As New CounterWatch, lo_RebootCount As Integer

        ' Relative paths resolve against the test folder, and the last DELETE shows that an
        ' absolute path works too. Successfully is 4: two moves and two deletes. The blank line
        ' counts neither way. The COPY line is the one error, and three.txt is never created.
        Dim lo_Result As ZalvonoException = Execute(lo_Watch, lo_RebootCount,
            "MOVE|commands/new1.txt|commands/one.txt",
            "MOVE|commands/new2.txt|commands/two.txt",
            "",
            "COPY|commands/one.txt|commands/three.txt",
            "DELETE|commands/old1.txt",
            "DELETE|" & Path.Combine(lo_Work, "old2.txt"))

        ' Result stays True although a line failed, so a bad line shows up only in the watch and
        ' the run goes on to the next line.
        Assert.True(lo_Result.Result)
        Assert.Equal(4L, lo_Watch.Successfully)
        Assert.Equal(1L, lo_Watch.Errors)
        Assert.Contains("COPY|commands/one.txt|commands/three.txt", lo_Watch.GetDescription())
        Assert.Equal(0, lo_RebootCount)
        Assert.Equal("new 1", File.ReadAllText(Path.Combine(lo_Work, "one.txt")))
        Assert.Equal("new 2", File.ReadAllText(Path.Combine(lo_Work, "two.txt")))
        ' Only one.txt and two.txt remain. The two old files were deleted, the two new files moved
        ' away, and no copy was made.
        Assert.Equal({"one.txt", "two.txt"}, Directory.GetFiles(lo_Work).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub FailsAndReportsWhenTheCommandFileIsMissing()
        Dim lo_Watch As New CounterWatch, lo_RebootCount As Integer

        Dim lo_Result As ZalvonoException = Execute(lo_Watch, lo_RebootCount)

        ' The failure message names the command file, and that same text is also recorded as the
        ' watch's single error.
        Assert.False(lo_Result.Result)
        Assert.Contains("AutoUpdateCommand.txt", lo_Result.Message)
        Assert.Equal(1L, lo_Watch.Errors)
        Assert.Contains(lo_Result.Message, lo_Watch.GetDescription())
    End Sub

    ''' <summary>
    ''' Runs as root, which Mono counts as administrator, with the kernel32 stand-in beside the
    ''' tests: it records the delayed move and delete in MoveFileEx.txt.
    ''' </summary>
    <Fact>
    Public Sub LeavesADestinationInUseForTheRestart()
        Dim lo_Work As String = NewWorkFolder("in-use")
        Dim lo_Source As String = Path.Combine(lo_Work, "new.txt"), lo_Destination As String = Path.Combine(lo_Work, "target.txt")
        File.WriteAllText(lo_Source, "new")
        File.WriteAllText(lo_Destination, "old")
        Dim lo_Obsolete As String = Path.Combine(lo_Work, "obsolete.txt")
        File.WriteAllText(lo_Obsolete, "x")
        Dim lo_Log As String = Path.Combine(lc_Folder, "MoveFileEx.txt")
        ' The delayed-operation log is removed first, so the assertion below sees only this run's
        ' lines.
        File.Delete(lo_Log)
        Dim lo_Watch As New CounterWatch, lo_RebootCount As Integer, lo_Result As ZalvonoException

        ' Both files are held open with FileShare.Read, so neither can be replaced or deleted now
        ' and each command must be left for the restart.
        Using lo_Held As New FileStream(lo_Destination, FileMode.Open, FileAccess.Read, FileShare.Read),
              lo_HeldObsolete As New FileStream(lo_Obsolete, FileMode.Open, FileAccess.Read, FileShare.Read)
            lo_Result = Execute(lo_Watch, lo_RebootCount, "MOVE|in-use/new.txt|in-use/target.txt", "DELETE|in-use/obsolete.txt")
        End Using

        Assert.True(lo_Result.Result)
        Assert.Equal(2L, lo_Watch.Successfully)
        Assert.Equal(0L, lo_Watch.Errors)
        ' Each postponed operation adds one to the reboot count, and both still count as
        ' successful.
        Assert.Equal(2, lo_RebootCount)
        ' Each log line is source|destination|flags. 5 is MOVEFILE_REPLACE_EXISTING (1) plus
        ' MOVEFILE_DELAY_UNTIL_REBOOT (4). The delete has no destination and only flag 4.
        Assert.Equal({lo_Source & "|" & lo_Destination & "|5", lo_Obsolete & "|(none)|4"}, File.ReadAllLines(lo_Log))
        Assert.Equal("old", File.ReadAllText(lo_Destination))
    End Sub

End Class
