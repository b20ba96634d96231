Imports System.IO
Imports AutoUpdate.IO

Public Class FilesTests

    ''' <summary>
    ''' The folder name is unique per instance, and xUnit builds a new instance for each test, so
    ''' tests never see each other's files.
    ''' </summary>
    Private ReadOnly lc_Folder As String = Path.Combine(Path.GetTempPath(), "AutoUpdate.FilesTests." & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(lc_Folder)
    End Sub

    Private Function FilePath(ByVal u_Name As String) As String
        Return Path.Combine(lc_Folder, u_Name)
    End Function

    <Fact>
    Public Sub WriteCreatesOrReplacesAFileAndRefusesWhenOverwriteIsOff()
        Assert.True(Files.Write("first", FilePath("a.txt")).Result)
        Assert.True(Files.Write("second", FilePath("a.txt")).Result)
        Assert.Equal("second", File.ReadAllText(FilePath("a.txt")))

        ' With overwrite off, an existing file makes Write fail with a message naming the path,
        ' and the content stays as it was.
        Dim lo_Refused = Files.Write("third", FilePath("a.txt"), False)
        Assert.False(lo_Refused.Result)
        Assert.Contains(FilePath("a.txt"), lo_Refused.Message)
        Assert.Equal("second", File.ReadAllText(FilePath("a.txt")))

        ' An empty path comes back as a failed result rather than an exception.
        Assert.False(Files.Write("text", String.Empty).Result)
    End Sub

    <Fact>
    Public Sub DeleteFileDeletesAndReportsAMissingFile()
        File.WriteAllText(FilePath("a.txt"), "x")

        Assert.True(Files.DeleteFile(FilePath("a.txt")).Result)
        Assert.False(File.Exists(FilePath("a.txt")))

        Dim lo_Missing = Files.DeleteFile(FilePath("a.txt"))
        Assert.False(lo_Missing.Result)
        ' Deleting a file that is already gone fails, and the message carries the word
        ' "neexistuje".
        Assert.Contains("neexistuje", lo_Missing.Message)
    End Sub

    <Fact>
    Public Sub MoveFileExReplacesTheDestinationAndReportsAMissingSource()
        File.WriteAllText(FilePath("new.txt"), "new")
        File.WriteAllText(FilePath("old.txt"), "old")
        Dim lo_Reboot As Boolean

        ' A free destination is replaced at once, so the source disappears and no reboot is
        ' needed.
        Assert.True(Files.MoveFileEx(FilePath("new.txt"), FilePath("old.txt"), lo_Reboot).Result)
        Assert.Equal("new", File.ReadAllText(FilePath("old.txt")))
        Assert.False(File.Exists(FilePath("new.txt")))

        ' A missing source fails with a message naming it. lo_Reboot stays False because nothing
        ' was left for a restart.
        Dim lo_Missing = Files.MoveFileEx(FilePath("new.txt"), FilePath("other.txt"), lo_Reboot)
        Assert.False(lo_Missing.Result)
        Assert.Contains(FilePath("new.txt"), lo_Missing.Message)
        Assert.False(lo_Reboot)
    End Sub

    <Fact>
    Public Sub DeleteFileExDeletesAFileNotInUseAndReportsAMissingOne()
        File.WriteAllText(FilePath("a.txt"), "x")
        Dim lo_Reboot As Boolean

        Assert.True(Files.DeleteFileEx(FilePath("a.txt"), lo_Reboot).Result)
        Assert.False(File.Exists(FilePath("a.txt")))
        ' The second call finds no file and fails, again without asking for a reboot.
        Assert.False(Files.DeleteFileEx(FilePath("a.txt"), lo_Reboot).Result)
        Assert.False(lo_Reboot)
    End Sub

    <Fact>
    Public Sub File_IsUseTellsMissingFreeAndHeldFiles()
        ' File_IsUse has three outcomes: UseDefault for a missing file, False for a free one, and
        ' True while another stream holds it open with FileShare.Read.
        Assert.Equal(TriState.UseDefault, Files.File_IsUse(FilePath("a.txt")))
        File.WriteAllText(FilePath("a.txt"), "x")
        Assert.Equal(TriState.False, Files.File_IsUse(FilePath("a.txt")))

        Using lo_Held As New FileStream(FilePath("a.txt"), FileMode.Open, FileAccess.Read, FileShare.Read)
            Assert.Equal(TriState.True, Files.File_IsUse(FilePath("a.txt")))
        End Using
    End Sub

End Class
