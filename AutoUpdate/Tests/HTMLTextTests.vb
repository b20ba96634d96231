Imports AutoUpdate.Strings

Public Class HTMLTextTests

    <Fact>
    Public Sub AppendLineEncodesTheTextAndColoursIt()
        Dim lo_Html As New HTMLText

        ' Text is HTML-encoded and each space becomes &nbsp;. A colour wraps the line in a span,
        ' no colour leaves it bare, and each line ends with " <br>".
        lo_Html.AppendLine("a < b", Drawing.Color.Red)
        lo_Html.AppendLine("x  y")

        Assert.Equal("<span style=""color:Red;"">a&nbsp;&lt;&nbsp;b</span> <br>x&nbsp;&nbsp;y <br>", lo_Html.ToString())
    End Sub

    <Fact>
    Public Sub MaxLinesCountCutsTheOldestLinesPastTheCap()
        Dim lo_Html As New HTMLText
        ' Once the 16th line passes the cap of 15, the oldest six lines are cut, leaving L07 to
        ' L16, ten lines in all.
        lo_Html.MaxLinesCount = 15
        ' A Clear in the middle of a line leaves nothing of it to charge to the next line.
        lo_Html.Append("partial")
        lo_Html.Clear()

        For I As Integer = 1 To 16
            lo_Html.AppendLine(String.Format("L{0:00}", I))
        Next

        Assert.StartsWith("L07 <br>", lo_Html.ToString())
        Assert.EndsWith("L16 <br>", lo_Html.ToString())
    End Sub

    <Fact>
    Public Sub GuardsRejectWhatTheLineCapCannotTrack()
        Dim lo_Html As New HTMLText
        ' A cap of 5 is rejected while 15 is accepted.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() lo_Html.MaxLinesCount = 5)

        lo_Html.MaxLinesCount = 15
        ' While a cap is set, raw HTML and region appends throw InvalidOperationException instead
        ' of being added.
        Assert.Throws(Of InvalidOperationException)(Sub() lo_Html.Append_HTML("<b>x</b>"))
        Assert.Throws(Of InvalidOperationException)(Sub() lo_Html.Append_Region_Begin("caption"))
        ' An empty image path throws the project's own ArgumentNullException type, not the System
        ' one.
        Assert.Throws(Of Exceptions.mod_Exceptions.ArgumentNullException)(Function() HTMLText.GetHTMLTag_Image(String.Empty))
    End Sub

    <Fact>
    Public Sub CreateHTMLDocumentAddsStylesOnlyWhenTheMarkupUsesClasses()
        Dim lo_Html As New HTMLText
        lo_Html.Append("plain")
        ' Plain text gets no style block. Once a font-size class is used, the document gains its
        ' rule and the markup ends inside </pre>.
        Assert.DoesNotContain("<style", HTMLText.CreateHTMLDocument(lo_Html.ToString()))

        lo_Html.Append("small", HTMLText.cls_Font.enm_FontSizeTypes.Small)
        Dim lo_Document As String = HTMLText.CreateHTMLDocument(lo_Html.ToString())
        Assert.Contains(".fnt_s2{font-size: 10px}", lo_Document)
        Assert.Contains("plain<span class='fnt_s2'>small</span></pre>", lo_Document)
    End Sub

    <Fact>
    Public Sub GetHTMLTag_HyperlinkAddsTheSchemeOnlyWhenMissing()
        Assert.Equal("<a href='http://a.b'>x</a>", HTMLText.GetHTMLTag_Hyperlink("x", "a.b"))
        Assert.Equal("<a href='HTTP://a.b'>x</a>", HTMLText.GetHTMLTag_Hyperlink("x", "HTTP://a.b"))
    End Sub

End Class
