Imports AutoUpdate.CodeDom

Public Class CounterWatchTests

    <Fact>
    Public Sub CountsAndDescribesErrorsWarningsAndInformations()
        Dim lo_Watch As New CounterWatch
        lo_Watch.AddError("error one")
        lo_Watch.AddWarning("warning one")
        lo_Watch.AddInformation("info one")
        lo_Watch.IncreaseSuccessfully()
        ' Without an argument IncreaseSuccessfully adds 1, and with 3 it adds 3, so the total is
        ' 4.
        lo_Watch.IncreaseSuccessfully(3)

        Assert.Equal(1L, lo_Watch.Errors)
        Assert.Equal(1L, lo_Watch.Warnings)
        Assert.Equal(4L, lo_Watch.Successfully)
        ' Texts come out in the order added, each followed by a newline, so the string ends with
        ' one. Information is left out here but appears in GetDescription.
        Assert.Equal(String.Join(Environment.NewLine, "error one", "warning one", ""), lo_Watch.GetErrorsAndWarningsDescription())
        Assert.Equal(String.Join(Environment.NewLine, "error one", "warning one", "info one", ""), lo_Watch.GetDescription())
    End Sub

    <Fact>
    Public Sub IgnoreIfExistsAndEmptyTextsChangeWhatIsStored()
        Dim lo_Watch As New CounterWatch
        lo_Watch.AddError("same", 7)
        ' With the third argument True, a warning whose text and number match a stored item is
        ' skipped entirely: it is neither stored nor counted.
        lo_Watch.AddWarning("same", 7, True)
        ' An empty text is still counted as an error but is not stored. That gives Errors 2 with a
        ' single stored item.
        lo_Watch.AddError(String.Empty)

        Assert.Equal(2L, lo_Watch.Errors)
        Assert.Equal(0L, lo_Watch.Warnings)
        Assert.Single(lo_Watch.CounterWatchItemList)
    End Sub

    <Fact>
    Public Sub HtmlDescriptionsWriteEachTextAsALine()
        Dim lo_Watch As New CounterWatch
        lo_Watch.AddError("bad")
        lo_Watch.AddInformation("info")

        ' The errors-only HTML has no colour span. GetHtmlDescription(True) wraps each text in its
        ' colour, red for errors and black for information, and every line ends with " <br>".
        Assert.Equal("bad <br>", lo_Watch.GetErrorsHtmlDescription().ToString())
        Assert.Equal("<span style=""color:Red;"">bad</span> <br><span style=""color:Black;"">info</span> <br>", lo_Watch.GetHtmlDescription(True).ToString())
    End Sub

    <Fact>
    Public Sub IncreaseAllMergesAnotherWatch()
        Dim lo_Part As New CounterWatch
        lo_Part.AddError("part error")
        lo_Part.IncreaseSuccessfully(2)
        Dim lo_Whole As New CounterWatch
        lo_Whole.AddError("whole error")

        ' IncreaseAll adds the other watch's counters and texts: errors 1 + 1 and successes 0 + 2.
        lo_Whole.IncreaseAll(lo_Part)

        Assert.Equal(2L, lo_Whole.Errors)
        Assert.Equal(2L, lo_Whole.Successfully)
        Assert.Contains("part error", lo_Whole.GetErrorsDescription())
    End Sub

End Class
