Imports AutoUpdate.Strings

Public Class StringTests

    <Fact>
    Public Sub Convert_To_ArrayStringSplitsACommandLine()
        ' Trimming applies to each part. Empty parts are kept, a trailing separator adds a final
        ' empty item, and empty input yields an empty array.
        Assert.Equal({"MOVE", "a b", "c"}, Convert_To_ArrayString(" MOVE | a b |c", u_ApplyTRIM:=True))
        Assert.Equal({"a", "", "b", ""}, Convert_To_ArrayString("a||b|"))
        Assert.Empty(Convert_To_ArrayString(String.Empty))
    End Sub

    <Fact>
    Public Sub Convert_To_ArrayStringInFillModeReadsBetweenSeparatorPairs()
        ' Fill mode reads only text enclosed by separators: "|a||b|" gives a and b. Text not
        ' opened by a separator gives Nothing.
        Assert.Equal({"a", "b"}, Convert_To_ArrayString("|a||b|", enm_StringSeparator_UsingTypes.Fill))
        Assert.Null(Convert_To_ArrayString("a|b", enm_StringSeparator_UsingTypes.Fill))
    End Sub

    <Fact>
    Public Sub DiacriticsFileSystemNamesAndKeysUseTheWholeTable()
        Assert.Equal("AaAaRr", RemoveDiacriticals("ÄäÁáŘř"))
        Assert.Equal("lLlL", Convert_To_FileSystemString("ĺĹľĽ"))
        ' The space and the dot are dropped, while the slash becomes an underscore.
        Assert.Equal("abc_d", Convert_To_FileSystemString("a b.c/d"))
        ' With 2000 random characters the last one of the set, "0", is as good as certain.
        Dim lo_Key As String = GetUniqueKey(2000)
        Assert.Equal(2000, lo_Key.Length)
        Assert.Contains("0", lo_Key)
    End Sub

    <Fact>
    Public Sub ReplaceInvalidCharsReturnsTheTextUnchangedWhenTheListsDiffer()
        ' Find and replace lists of equal length are applied item by item. Here the lengths are 2
        ' and 1, so the text comes back unchanged.
        Assert.Equal("a b", ReplaceInvalidChars("a" & vbCrLf & "b", {vbCrLf}, {" "}))
        Assert.Equal("a-b", ReplaceInvalidChars("a-b", {"-", "x"}, {"+"}))
    End Sub

    <Fact>
    Public Sub Convert_HTMLText_To_PlainTextDropsTagsAndDecodesEntities()
        ' Tags are removed, &amp; becomes &, and <br> becomes a carriage return.
        Assert.Equal("a & b" & vbCr & "c", Convert_HTMLText_To_PlainText("<span style=""color:Red;"">a &amp; b</span><br>c"))
    End Sub

End Class
