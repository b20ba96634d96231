' Builds an HTML fragment piece by piece in a string builder, turning plain text plus a color and
' a font description into encoded, styled markup, and can wrap the result in a complete HTML page.
' Every Append overload funnels into the color-and-font Append, and AppendLine, the region,
' hyperlink and raw-HTML methods add to the same builder. The nested font class maps a font type,
' size and style either to CSS class names or to literal family names and sizes. The page builder
' emits the matching stylesheet and the show/hide script that regions call. When a line limit is
' set, a length-tracking structure records each line's markup length so the oldest lines can be
' cut from the front, and the methods that would upset those counts throw while the limit is on.
Imports System.Text

Imports System.Drawing
Imports System.Drawing.Text

Imports System.Web

Imports AutoUpdate.Exceptions.mod_Exceptions

Namespace Strings
    ''' <summary>
    ''' Marked so the debugger steps over its members rather than into them; all state lives in the
    ''' instance, while the shared members only format strings.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Public Class HTMLText

        ''' <summary>
        ''' Holds the whole fragment; Length, ToString and the trimming in AppendLine all read this
        ''' one builder, and Clear replaces it with a new instance.
        ''' </summary>
        Private lc_StringBuilder As StringBuilder = New StringBuilder
        ''' <summary>
        ''' Font type the enclosing page assumes: in CSS mode text of this type gets no class, and
        ''' the overloads without a font object build fonts of this type.
        ''' </summary>
        Private lc_DefaultFont_Type As cls_Font.enm_FontTypes = cls_Font.enm_FontTypes.Monospaced
        ''' <summary>
        ''' When set, Append forces every caller-supplied font onto the default type before
        ''' rendering.
        ''' </summary>
        Private lc_AlwaysUseDefaultFontType As Boolean = False

        ''' <summary>
        ''' Last region number used; the caption-only Append_Region_Begin increments it so each
        ''' region div gets a distinct id, and Clear resets it to 0.
        ''' </summary>
        Private lc_RegionIndex As Integer = 0
        ''' <summary>
        ''' Per-line markup lengths, used only while MaxLinesCount is nonzero. Being a structure
        ''' held in a field, the method calls below change this field in place; assigning Nothing
        ''' resets it to zero counters and no list.
        ''' </summary>
        Private lc_LinesLengthInfo As stc_LinesLengthInfoValues = Nothing

        ''' <summary>
        ''' Default cap, in characters, on the text of one Append call.
        ''' </summary>
        Private Const C_MAX_APPEND_TEXT_LENGTH As Integer = 5000

        Private Const C_HTML_TAG_HORIZONTAL_LINE As String = "<hr>"
        ''' <summary>
        ''' Each style format wraps text that is already encoded; {0} receives it.
        ''' </summary>
        Private Const C_HTML_TAG_FORMAT_FONT_BOLD As String = "<b>{0}</b>"
        Private Const C_HTML_TAG_FORMAT_FONT_ITALIC As String = "<i>{0}</i>"
        Private Const C_HTML_TAG_FORMAT_FONT_UNDERLINE As String = "<u>{0}</u>"
        Private Const C_HTML_TAG_FORMAT_FONT_STRIKE As String = "<strike>{0}</strike>"

        ''' <summary>
        ''' CSS class names that CreateHTMLDocument defines in its stylesheet; Append refers to them
        ''' only when UseCSSStyles is on, so the names here and the stylesheet rules must stay in
        ''' step.
        ''' </summary>
        Private Const C_FONT_STYLE_NAME_NORMAL As String = "fnt_nr"
        Private Const C_FONT_STYLE_NAME_MONOSPACED As String = "fnt_ms"

        ''' <summary>
        ''' Pixel size for normal text, used for the page's pre block and as the Normal entry in the
        ''' shared GetFontSize.
        ''' </summary>
        Private Const C_FONT_SIZE_PIXEL_NORMAL As Integer = 11

        ''' <summary>
        ''' The digit in each class name equals the numeric value of the size enum (VerySmall = 1 up
        ''' to ExtraLarge = 6); Normal, 3, has no class because normal text inherits the pre block's
        ''' size.
        ''' </summary>
        Private Const C_FONT_STYLE_SIZE_VERY_SMALL As String = "fnt_s1"
        Private Const C_FONT_STYLE_SIZE_SMALL As String = "fnt_s2"
        Private Const C_FONT_STYLE_SIZE_LARGE As String = "fnt_s4"
        Private Const C_FONT_STYLE_SIZE_VERY_LARGE As String = "fnt_s5"
        Private Const C_FONT_STYLE_SIZE_EXTRA_LARGE As String = "fnt_s6"

        ''' <summary>
        ''' Show and hide labels placed before a region caption; the trailing space separates label
        ''' from caption, and the same strings are written into the page script, so both uses change
        ''' together.
        ''' </summary>
        Private Const C_REGION_SHOW As String = "Zobraziť "
        Private Const C_REGION_HIDE As String = "Schovať "

        ''' <summary>
        ''' The leading space is part of the constant; in monospaced text Append later turns that
        ''' space into &amp;nbsp; as well.
        ''' </summary>
        Public Const C_HTML_TAG_BREAK_LINE As String = " <br>"
        ''' <summary>
        ''' Event hyperlinks get this prefix, then the address, then ");", so address "42" yields
        ''' href="javascript:void(EVENT_42);".
        ''' </summary>
        Public Const C_HYPERLINK_EVENT_HREF As String = "javascript:void(EVENT_"

#Region "Properties"

#Region "Length"

        ''' <summary>
        ''' Counts characters of generated markup, not of visible text, so entities and tags all
        ''' count.
        ''' </summary>
        Public ReadOnly Property Length() As Integer
            Get
                Return lc_StringBuilder.Length
            End Get
        End Property

#End Region

#Region "MaxAppendTextLength"

        ''' <summary>
        ''' Backing field, 5000 unless changed; the setter rejects values below 250.
        ''' </summary>
        Protected prp_MaxAppendTextLength As Integer = C_MAX_APPEND_TEXT_LENGTH

        Public Property MaxAppendTextLength() As Integer
            Get
                Return prp_MaxAppendTextLength
            End Get
            Set(ByVal value As Integer)
                ' Values below 250 throw before the field changes; any value from 250 up is
                ' accepted.
                If value < 250 Then Throw New ArgumentOutOfRangeException(Me.GetType().Name, "Zadaná hodnota je príliš nízka.")

On Error Resume Next
                prp_MaxAppendTextLength = value
            End Set
        End Property

#End Region

#Region "UseCSSStyles"

        ''' <summary>
        ''' On by default, Append then emits class names that only resolve inside a page whose
        ''' stylesheet CreateHTMLDocument generated.
        ''' </summary>
        Private _UseCSSStyles As Boolean = True

        Public Property UseCSSStyles() As Boolean
            Get
                Return Me._UseCSSStyles
            End Get
            Set(ByVal value As Boolean)
                Me._UseCSSStyles = value
            End Set
        End Property

#End Region

#Region "UseJavaScripts"

        ''' <summary>
        ''' Read by Append_Region_Begin to choose between clickable collapsible regions and plain
        ''' shaded divs, and passed by the instance overload of CreateHTMLDocument to include the
        ''' script.
        ''' </summary>
        Private _UseJavaScripts As Boolean = True

        Public Property UseJavaScripts() As Boolean
            Get
                Return Me._UseJavaScripts
            End Get
            Set(ByVal value As Boolean)
                Me._UseJavaScripts = value
            End Set
        End Property

#End Region

#Region "TextFormattingHTMLTag"

        ''' <summary>
        ''' Chooses between font-tag attributes and span class/style output in Append; Span by
        ''' default.
        ''' </summary>
        Private _TextFormattingHTMLTag As enm_TextFormattingHTMLTagTypes = enm_TextFormattingHTMLTagTypes.Span

        Public Property TextFormattingHTMLTag() As enm_TextFormattingHTMLTagTypes
            Get
                Return Me._TextFormattingHTMLTag
            End Get
            Set(ByVal value As enm_TextFormattingHTMLTagTypes)
                Me._TextFormattingHTMLTag = value
            End Set
        End Property

#End Region

#Region "WordWrap"

        ''' <summary>
        ''' Only consulted when the instance overload of CreateHTMLDocument builds a page, where it
        ''' adds word-wrap:break-word to the body and the pre block.
        ''' </summary>
        Private _WordWrap As Boolean = True

        Public Property WordWrap() As Boolean
            Get
                Return Me._WordWrap
            End Get
            Set(ByVal value As Boolean)
                Me._WordWrap = value
            End Set
        End Property

#End Region

#Region "MaxLinesCount"

        ''' <summary>
        ''' 0 means no limit and no length tracking; any other value turns on trimming in AppendLine
        ''' and makes the region, hyperlink, raw HTML, insert and remove methods throw.
        ''' </summary>
        Protected prp_MaxLinesCount As Integer = 0

        Public Property MaxLinesCount() As Integer
            Get
                Return prp_MaxLinesCount
            End Get
            Set(ByVal value As Integer)

                ' Zero and values of 15 or more pass; 1 to 14 throw, and so do negatives, since
                ' they are also below 15.
                If value <> 0 And value < 15 Then Throw New System.ArgumentOutOfRangeException("Je potrebné zadať hodnotu väčšiu ako 15 alebo 0 (nula).")

On Error Resume Next

                If value < 0 Then value = 0

                ' Switching a limit on discards existing content, whose markup has no recorded
                ' line lengths; the tracking is reset in both branches, so setting 0 keeps the
                ' text but drops the counts.
                If value >= 15 Then
                    lc_LinesLengthInfo = Nothing

                    If Me.Length > 0 Then
                        Me.Clear()
                    End If

                Else
                    lc_LinesLengthInfo = Nothing
                End If

                prp_MaxLinesCount = value

            End Set
        End Property

#End Region

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Both arguments stay fixed for the instance's lifetime, as no property exposes them.
        ''' </summary>
        Public Sub New(Optional u_DefaultFont_Type As cls_Font.enm_FontTypes = Strings.HTMLText.cls_Font.enm_FontTypes.Monospaced, Optional u_AlwaysUseDefaultFontType As Boolean = False)

On Error Resume Next

            Me.lc_DefaultFont_Type = u_DefaultFont_Type
            Me.lc_AlwaysUseDefaultFontType = u_AlwaysUseDefaultFontType

        End Sub

#End Region

#Region "Append Methods"

        ''' <summary>
        ''' Core of every Append and AppendLine overload: encodes the text, applies style tags, then
        ''' picks one tag layout from four facts: CSS mode, whether a size class or value exists,
        ''' whether the color is empty, and whether a font class or name exists.
        ''' </summary>
        Public Sub Append(ByVal u_Text As String, ByVal u_Color As Color, Optional ByVal u_Font As cls_Font = Nothing)

On Error Resume Next

            ' Empty or Nothing text appends nothing, not even an empty tag, and leaves the line
            ' counts untouched.
            If u_Text = String.Empty Then Exit Sub

            ' The cap applies to the raw characters before encoding, so the stored markup can be
            ' longer: 5000 "<" characters become 20000 characters of "&lt;".
            If u_Text.Length > prp_MaxAppendTextLength Then u_Text = Microsoft.VisualBasic.Left(u_Text, prp_MaxAppendTextLength)

            ' Encoding comes first so the <br> and style tags added next stay live markup while <,
            ' > and & from the caller become entities.
            u_Text = HttpUtility.HtmlEncode(u_Text)
            ' A CR becomes a break and every LF is dropped, so CRLF and a lone CR each give one
            ' break while a lone LF gives none.
            u_Text = Replace(u_Text, ControlChars.Cr, C_HTML_TAG_BREAK_LINE)
            u_Text = Replace(u_Text, ControlChars.Lf, String.Empty)

            ' Computed up front but only used by the branches where the color is not empty.
            Dim lu_HTMLColor As String = System.Drawing.ColorTranslator.ToHtml(u_Color)

            If u_Font Is Nothing Then
                ' No font means the default type at normal size and regular style, which in CSS
                ' mode yields neither a font class nor a size class.
                u_Font = New Strings.HTMLText.cls_Font(Me.lc_DefaultFont_Type, Strings.HTMLText.cls_Font.enm_FontSizeTypes.Normal, FontStyle.Regular)
            Else
                ' This assigns to the caller's own font object, so the changed type persists after
                ' the call.
                If u_Font IsNot Nothing AndAlso Me.lc_AlwaysUseDefaultFontType Then
                    u_Font.FontType = Me.lc_DefaultFont_Type
                End If
            End If

            If u_Font IsNot Nothing Then

                ' The tests run bold, italic, underline, strikeout, each wrapping the previous
                ' result, so bold plus italic on "x" gives <i><b>x</b></i>.
                If (u_Font.Style And FontStyle.Bold) = FontStyle.Bold Then
                    u_Text = String.Format(C_HTML_TAG_FORMAT_FONT_BOLD, u_Text)
                End If

                If (u_Font.Style And FontStyle.Italic) = FontStyle.Italic Then
                    u_Text = String.Format(C_HTML_TAG_FORMAT_FONT_ITALIC, u_Text)
                End If

                If (u_Font.Style And FontStyle.Underline) = FontStyle.Underline Then
                    u_Text = String.Format(C_HTML_TAG_FORMAT_FONT_UNDERLINE, u_Text)
                End If

                If (u_Font.Style And FontStyle.Strikeout) = FontStyle.Strikeout Then
                    u_Text = String.Format(C_HTML_TAG_FORMAT_FONT_STRIKE, u_Text)
                End If

                ' In CSS mode these come back as Nothing for the default type and for normal size;
                ' VB's = treats Nothing as equal to String.Empty, which is how the tests below
                ' detect "no class".
                Dim lu_HTMLFontName As String = u_Font.GetFontName(Me.UseCSSStyles, Me.lc_DefaultFont_Type)
                Dim lu_HTMLFontSize As String = u_Font.GetFontSize(Me.UseCSSStyles, Me.TextFormattingHTMLTag)

                ' This runs after the bold/italic/underline/strike wrappers and before the
                ' font/span tag is built. Those wrappers contain no spaces, but the outer tags do,
                ' and &nbsp; would break them. A space added to any C_HTML_TAG_FORMAT_* constant
                ' would be turned into &nbsp; here as well.
                If u_Font.FontType = Strings.HTMLText.cls_Font.enm_FontTypes.Monospaced Then u_Text = Replace(u_Text, " ", "&nbsp;")

                ' CSS mode: font and size become class names, joined by a space when both exist,
                ' and the color goes into a color attribute or a style rule.
                If Me.UseCSSStyles Then

                    ' No size class: with neither color nor font class the text goes in bare, with
                    ' no wrapping tag at all.
                    If lu_HTMLFontSize = String.Empty Then

                        If u_Color.IsEmpty Then

                            If lu_HTMLFontName = String.Empty Then

                                Me.lc_StringBuilder.Append(u_Text)

                            Else

                                Select Case Me.TextFormattingHTMLTag
                                    Case enm_TextFormattingHTMLTagTypes.Font
                                        ' Font tag carries the class as an attribute; the Span
                                        ' case below writes the same class on a span.
                                        Me.lc_StringBuilder.Append(String.Format("<font class='{0}'>{1}</font>", lu_HTMLFontName, u_Text))

                                    Case enm_TextFormattingHTMLTagTypes.Span
                                        Me.lc_StringBuilder.Append(String.Format("<span class='{0}'>{1}</span>", lu_HTMLFontName, u_Text))

                                End Select

                            End If

                        Else

                            ' Color but no font class: only the color is written, e.g. <span
                            ' style="color:…;">text</span>.
                            If lu_HTMLFontName = String.Empty Then

                                Select Case Me.TextFormattingHTMLTag
                                    Case enm_TextFormattingHTMLTagTypes.Font
                                        Me.lc_StringBuilder.Append(String.Format("<font color='{0}'>{1}</font>", lu_HTMLColor, u_Text))

                                    Case enm_TextFormattingHTMLTagTypes.Span
                                        Me.lc_StringBuilder.Append(String.Format("<span style=""color:{0};"">{1}</span>", lu_HTMLColor, u_Text))

                                End Select

                            Else

                                Select Case Me.TextFormattingHTMLTag
                                    Case enm_TextFormattingHTMLTagTypes.Font
                                        Me.lc_StringBuilder.Append(String.Format("<font class='{0}' color='{1}'>{2}</font>", lu_HTMLFontName, lu_HTMLColor, u_Text))

                                    Case enm_TextFormattingHTMLTagTypes.Span
                                        Me.lc_StringBuilder.Append(String.Format("<span class='{0}' style=""color:{1};"">{2}</span>", lu_HTMLFontName, lu_HTMLColor, u_Text))

                                End Select

                            End If

                        End If

                    Else

                        ' A size class exists here, so every layout below has at least one class;
                        ' without color and font class it is the size class alone.
                        If u_Color.IsEmpty Then

                            If lu_HTMLFontName = String.Empty Then

                                Select Case Me.TextFormattingHTMLTag
                                    Case enm_TextFormattingHTMLTagTypes.Font
                                        Me.lc_StringBuilder.Append(String.Format("<font class='{0}'>{1}</font>", lu_HTMLFontSize, u_Text))

                                    Case enm_TextFormattingHTMLTagTypes.Span
                                        Me.lc_StringBuilder.Append(String.Format("<span class='{0}'>{1}</span>", lu_HTMLFontSize, u_Text))

                                End Select

                            Else

                                ' Both classes share one class attribute, e.g. a Normal-type font
                                ' at Large size on a monospaced default gives class='fnt_nr
                                ' fnt_s4'.
                                Select Case Me.TextFormattingHTMLTag
                                    Case enm_TextFormattingHTMLTagTypes.Font
                                        Me.lc_StringBuilder.Append(String.Format("<font class='{0} {1}'>{2}</font>", lu_HTMLFontName, lu_HTMLFontSize, u_Text))

                                    Case enm_TextFormattingHTMLTagTypes.Span
                                        Me.lc_StringBuilder.Append(String.Format("<span class='{0} {1}'>{2}</span>", lu_HTMLFontName, lu_HTMLFontSize, u_Text))

                                End Select

                            End If

                        Else

                            If lu_HTMLFontName = String.Empty Then

                                Select Case Me.TextFormattingHTMLTag
                                    Case enm_TextFormattingHTMLTagTypes.Font
                                        Me.lc_StringBuilder.Append(String.Format("<font class='{0}' color='{1}'>{2}</font>", lu_HTMLFontSize, lu_HTMLColor, u_Text))

                                    Case enm_TextFormattingHTMLTagTypes.Span
                                        Me.lc_StringBuilder.Append(String.Format("<span class='{0}' style=""color:{1};"">{2}</span>", lu_HTMLFontSize, lu_HTMLColor, u_Text))

                                End Select

                            Else

                                Select Case Me.TextFormattingHTMLTag
                                    Case enm_TextFormattingHTMLTagTypes.Font
                                        ' Both classes plus color: with the Font tag the color
                                        ' stays a separate attribute rather than a style rule.
                                        Me.lc_StringBuilder.Append(String.Format("<font class='{0} {1}' color='{2}'>{3}</font>", lu_HTMLFontName, lu_HTMLFontSize, lu_HTMLColor, u_Text))

                                    Case enm_TextFormattingHTMLTagTypes.Span
                                        Me.lc_StringBuilder.Append(String.Format("<span class='{0} {1}' style=""color:{2};"">{3}</span>", lu_HTMLFontName, lu_HTMLFontSize, lu_HTMLColor, u_Text))

                                End Select

                            End If

                        End If

                    End If

                Else

                    ' Non-CSS mode: the name is a literal family name from the shared lookup, and
                    ' the size is the enum's number for the Font tag (Large gives size='4') or a
                    ' pixel string for Span (Large gives 12px).
                    If lu_HTMLFontSize = String.Empty Then

                        If u_Color.IsEmpty Then

                            Select Case Me.TextFormattingHTMLTag
                                Case enm_TextFormattingHTMLTagTypes.Font
                                    ' No size value: only the family is written, as a face
                                    ' attribute or a font-family rule.
                                    Me.lc_StringBuilder.Append(String.Format("<font face='{0}'>{1}</font>", lu_HTMLFontName, u_Text))

                                Case enm_TextFormattingHTMLTagTypes.Span
                                    Me.lc_StringBuilder.Append(String.Format("<span style=""font-family:{0};"">{1}</span>", lu_HTMLFontName, u_Text))

                            End Select

                        Else

                            Select Case Me.TextFormattingHTMLTag
                                Case enm_TextFormattingHTMLTagTypes.Font
                                    Me.lc_StringBuilder.Append(String.Format("<font face='{0}' color='{1}'>{2}</font>", lu_HTMLFontName, lu_HTMLColor, u_Text))

                                Case enm_TextFormattingHTMLTagTypes.Span
                                    Me.lc_StringBuilder.Append(String.Format("<span style=""font-family:{0}; color:{1};"">{2}</span>", lu_HTMLFontName, lu_HTMLColor, u_Text))

                            End Select

                        End If

                    Else

                        If u_Color.IsEmpty Then

                            Select Case Me.TextFormattingHTMLTag
                                Case enm_TextFormattingHTMLTagTypes.Font
                                    ' Example: monospaced type, Large size, no color, Font tag
                                    ' gives <font face='…' size='4'>text</font>.
                                    Me.lc_StringBuilder.Append(String.Format("<font face='{0}' size='{1}'>{2}</font>", lu_HTMLFontName, lu_HTMLFontSize, u_Text))

                                Case enm_TextFormattingHTMLTagTypes.Span
                                    Me.lc_StringBuilder.Append(String.Format("<span style=""font-family:{0}; font-size:{1};"">{2}</span>", lu_HTMLFontName, lu_HTMLFontSize, u_Text))

                            End Select

                        Else

                            Select Case Me.TextFormattingHTMLTag
                                Case enm_TextFormattingHTMLTagTypes.Font
                                    Me.lc_StringBuilder.Append(String.Format("<font face='{0}' size='{1}' color='{2}'>{3}</font>", lu_HTMLFontName, lu_HTMLFontSize, lu_HTMLColor, u_Text))

                                Case enm_TextFormattingHTMLTagTypes.Span
                                    ' Span with color puts family, pixel size and color into one
                                    ' inline style, e.g. font-size:12px for Large.
                                    Me.lc_StringBuilder.Append(String.Format("<span style=""font-family:{0}; font-size:{1}; color:{2};"">{3}</span>", lu_HTMLFontName, lu_HTMLFontSize, lu_HTMLColor, u_Text))

                            End Select

                        End If

                    End If

                End If

            Else

                If Me.UseCSSStyles Then

                    If u_Color.IsEmpty Then

                        Me.lc_StringBuilder.Append(u_Text)

                    Else

                        Select Case Me.TextFormattingHTMLTag
                            Case enm_TextFormattingHTMLTagTypes.Font
                                Me.lc_StringBuilder.Append(String.Format("<font color='{0}'>{1}</font>", lu_HTMLColor, u_Text))

                            Case enm_TextFormattingHTMLTagTypes.Span
                                Me.lc_StringBuilder.Append(String.Format("<span style=""color:{0};"">{1}</span>", lu_HTMLColor, u_Text))

                        End Select

                    End If

                Else

                    If u_Color.IsEmpty Then

                        Select Case Me.TextFormattingHTMLTag
                            Case enm_TextFormattingHTMLTagTypes.Font
                                Me.lc_StringBuilder.Append(String.Format("<font face='{0}' size='3'>{1}</font>", cls_Font.GetFontName(Strings.HTMLText.cls_Font.enm_FontTypes.Normal), u_Text))

                            Case enm_TextFormattingHTMLTagTypes.Span
                                Me.lc_StringBuilder.Append(String.Format("<span style=""font-family:{0}; font-size:{1};"">{2}</span>", cls_Font.GetFontName(Strings.HTMLText.cls_Font.enm_FontTypes.Normal), cls_Font.GetFontSize(Strings.HTMLText.cls_Font.enm_FontSizeTypes.Normal), u_Text))

                        End Select

                    Else

                        Select Case Me.TextFormattingHTMLTag
                            Case enm_TextFormattingHTMLTagTypes.Font
                                Me.lc_StringBuilder.Append(String.Format("<font face='{0}' size='3' color='{1}'>{2}</font>", cls_Font.GetFontName(Strings.HTMLText.cls_Font.enm_FontTypes.Normal), lu_HTMLColor, u_Text))

                            Case enm_TextFormattingHTMLTagTypes.Span
                                Me.lc_StringBuilder.Append(String.Format("<span style=""font-family:{0}; font-size:{1}; color:{2};"">{3}</span>", cls_Font.GetFontName(Strings.HTMLText.cls_Font.enm_FontTypes.Normal), cls_Font.GetFontSize(Strings.HTMLText.cls_Font.enm_FontSizeTypes.Normal), lu_HTMLColor, u_Text))

                        End Select

                    End If

                End If

            End If

            ' Records how much markup this call added to the current line, so a later AppendLine
            ' can close the line with the right length.
            If Me.prp_MaxLinesCount <> 0 Then Me.lc_LinesLengthInfo.AddLength(Me.lc_StringBuilder)

        End Sub

        ''' <summary>
        ''' The overloads below differ by parameter order and what they imply; each builds a font of
        ''' the instance default type and forwards to the core Append with an empty color unless one
        ''' is given.
        ''' </summary>
        Public Sub Append(ByVal u_Text As String, ByVal u_FontSize As cls_Font.enm_FontSizeTypes, Optional ByVal u_FontStyle As FontStyle = FontStyle.Regular)

On Error Resume Next

            ' An empty color selects the branches that emit no color attribute or rule.
            Me.Append(u_Text, Color.Empty, New cls_Font(Me.lc_DefaultFont_Type, u_FontSize, u_FontStyle))

        End Sub

        ''' <summary>
        ''' Same as the size-first overload with the arguments swapped, size defaulting to Normal.
        ''' </summary>
        Public Sub Append(ByVal u_Text As String, ByVal u_FontStyle As FontStyle, Optional ByVal u_FontSize As cls_Font.enm_FontSizeTypes = Strings.HTMLText.cls_Font.enm_FontSizeTypes.Normal)

On Error Resume Next

            Me.Append(u_Text, Color.Empty, New cls_Font(Me.lc_DefaultFont_Type, u_FontSize, u_FontStyle))

        End Sub

        Public Sub Append(ByVal u_Text As String, ByVal u_Color As Color, ByVal u_FontSize As Strings.HTMLText.cls_Font.enm_FontSizeTypes, Optional ByVal u_FontStyle As FontStyle = FontStyle.Regular)

On Error Resume Next

            Me.Append(u_Text, u_Color, New Strings.HTMLText.cls_Font(Me.lc_DefaultFont_Type, u_FontSize, u_FontStyle))

        End Sub

        ''' <summary>
        ''' Forwards with Color.Empty, so the text stays uncolored; a Nothing font is replaced by
        ''' the default font in the core method.
        ''' </summary>
        Public Sub Append(ByVal u_Text As String, Optional ByVal u_Font As Strings.HTMLText.cls_Font = Nothing)

On Error Resume Next

            Me.Append(u_Text, Color.Empty, u_Font)

        End Sub

#End Region

#Region "AppendLine Methods"

        ''' <summary>
        ''' Appends the text, then a break, then closes the line in the tracking and trims when the
        ''' limit is exceeded.
        ''' </summary>
        Public Sub AppendLine(ByVal u_Text As String, ByVal u_Color As Color, Optional ByVal u_Font As cls_Font = Nothing)

On Error Resume Next

            Me.Append(u_Text, u_Color, u_Font)
            ' The break is added even when the text is empty, so AppendLine("") still ends a line.
            Me.lc_StringBuilder.Append(C_HTML_TAG_BREAK_LINE)

            If Me.prp_MaxLinesCount <> 0 Then

                ' Counts the five break characters into the current line before AddLine stores
                ' that line's total and starts a new one.
                Me.lc_LinesLengthInfo.AddLength(Me.lc_StringBuilder)
                Me.lc_LinesLengthInfo.AddLine()

                If Me.lc_LinesLengthInfo.LinesLength.Count > Me.prp_MaxLinesCount Then
                    Dim lu_LineIndexMax As Integer = CInt(Me.prp_MaxLinesCount / 3)

                    ' Indices go downwards so each RemoveAt leaves the lower indices unshifted;
                    ' each step cuts that entry's length from the builder's front, and since every
                    ' line from the top index to 0 goes, the total cut equals the combined length
                    ' of those oldest lines.
                    For ii = lu_LineIndexMax To 0 Step -1
                        Call Me.lc_LinesLengthInfo.RemoveLine(ii, Me.lc_StringBuilder)
                    Next

                End If

            End If

        End Sub

        ''' <summary>
        ''' Line-ending counterparts of the Append overloads, each forwarding to the color-and-font
        ''' AppendLine so the tracking and trimming run once.
        ''' </summary>
        Public Sub AppendLine(ByVal u_Text As String, ByVal u_FontSize As cls_Font.enm_FontSizeTypes, Optional ByVal u_FontStyle As FontStyle = FontStyle.Regular)

On Error Resume Next

            Me.AppendLine(u_Text, Color.Empty, New cls_Font(Me.lc_DefaultFont_Type, u_FontSize, u_FontStyle))

        End Sub

        Public Sub AppendLine(ByVal u_Text As String, ByVal u_FontStyle As FontStyle, Optional ByVal u_FontSize As cls_Font.enm_FontSizeTypes = Strings.HTMLText.cls_Font.enm_FontSizeTypes.Normal)

On Error Resume Next

            Me.AppendLine(u_Text, Color.Empty, New cls_Font(Me.lc_DefaultFont_Type, u_FontSize, u_FontStyle))

        End Sub

        Public Sub AppendLine(ByVal u_Text As String, ByVal u_Color As Color, ByVal u_FontSize As Strings.HTMLText.cls_Font.enm_FontSizeTypes, Optional ByVal u_FontStyle As FontStyle = FontStyle.Regular)

On Error Resume Next

            Me.AppendLine(u_Text, u_Color, New Strings.HTMLText.cls_Font(Me.lc_DefaultFont_Type, u_FontSize, u_FontStyle))

        End Sub

        ''' <summary>
        ''' Forwards with Color.Empty; a Nothing font becomes the default font inside Append.
        ''' </summary>
        Public Sub AppendLine(ByVal u_Text As String, Optional ByVal u_Font As Strings.HTMLText.cls_Font = Nothing)

On Error Resume Next

            Me.AppendLine(u_Text, Color.Empty, u_Font)

        End Sub

#End Region

#Region "Other Append Methods"

        ''' <summary>
        ''' Ends a line like AppendLine but without text, and runs no trimming, so the line count
        ''' can pass the limit until the next AppendLine.
        ''' </summary>
        Public Sub Append_NewLine()

On Error Resume Next

            Me.lc_StringBuilder.Append(C_HTML_TAG_BREAK_LINE)

            If Me.prp_MaxLinesCount <> 0 Then
                Me.lc_LinesLengthInfo.AddLength(Me.lc_StringBuilder)
                Me.lc_LinesLengthInfo.AddLine()
            End If

        End Sub

        ''' <summary>
        ''' The rule is counted into the current line's length but does not end the line.
        ''' </summary>
        Public Sub Append_HorizontalLine()

On Error Resume Next

            Me.lc_StringBuilder.Append(C_HTML_TAG_HORIZONTAL_LINE)

            If Me.prp_MaxLinesCount <> 0 Then
                Me.lc_LinesLengthInfo.AddLength(Me.lc_StringBuilder)
            End If
        End Sub

#Region "Append Regions"

        ''' <summary>
        ''' Numbers regions automatically from the shared counter.
        ''' </summary>
        Public Sub Append_Region_Begin(u_Caption As String, Optional u_Collapsed As Boolean = True)

            Me.lc_RegionIndex += 1
            Append_Region_Begin(Me.lc_RegionIndex, u_Caption, u_Collapsed)

        End Sub

        ''' <summary>
        ''' Region markup is never recorded in the line tracking, so this throws whenever a line
        ''' limit is on.
        ''' </summary>
        Public Sub Append_Region_Begin(u_RegionIndex As Integer, u_Caption As String, Optional u_Collapsed As Boolean = True)
            If Me.prp_MaxLinesCount <> 0 Then Throw New InvalidOperationException("Región nie je možné začať, pokiaľ je zapnuté obmedzenie na maximálny počet riadkov HTML textu (vlastnosť 'MaxLinesCount').")

On Error Resume Next

            ' Stores the given number so a following caption-only call continues from it: opening
            ' region 10 here makes the next automatic one 11.
            Me.lc_RegionIndex = u_RegionIndex

            ' Lowercased once, so the script argument and the visible caption carry the same text.
            Dim lu_Caption As String = LCase(u_Caption)
            ' Region background, converted by ColorTranslator.ToHtml; the page body uses a
            ' different gray.
            Dim lu_HTMLColor As String = System.Drawing.ColorTranslator.ToHtml(Color.LightGray)

            ' With scripts: a link whose click runs showHide for Region_{n}, a break, and a div
            ' with that id. Without scripts: a plain shaded div with no id and no link, always
            ' open.
            If Me.UseJavaScripts Then
                With Me.lc_StringBuilder
                    ' The anchor's content must stay a single text node. showHide replaces
                    ' obj.firstChild.data with the show/hide label plus the caption, so markup
                    ' inside the <a> would change what gets replaced. The caption is lowercased
                    ' here and in the link text, so the toggled text matches; it is encoded for
                    ' the script string and for the text, so quotes and markup stay plain text.
                    .Append(String.Format("<a href=""#"" style=""text-decoration:none;"" onclick=""showHide(this,'Region_{0}','{1}')"">", Me.lc_RegionIndex, HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(lu_Caption))))

                    ' Collapsed regions start with the show label and a hidden div, expanded ones
                    ' with the hide label and a visible div, matching the two branches of
                    ' showHide.
                    If u_Collapsed Then
                        .Append(C_REGION_SHOW)
                        .Append(HttpUtility.HtmlEncode(lu_Caption))
                    Else
                        .Append(C_REGION_HIDE)
                        .Append(HttpUtility.HtmlEncode(lu_Caption))
                    End If

                    .Append("</a>")

                    .Append(C_HTML_TAG_BREAK_LINE)

                    If u_Collapsed Then
                        ' This id, lowercased, is what z_HTMLTextRequire_JavaScripts searches for
                        ' when a page is built from a bare string.
                        .Append(String.Format("<div id=""Region_{0}"" style=""display:none; margin-left:15px; background-color:{1};"">", Me.lc_RegionIndex, lu_HTMLColor))
                    Else
                        .Append(String.Format("<div id=""Region_{0}"" style=""display:block; margin-left:15px; background-color:{1};"">", Me.lc_RegionIndex, lu_HTMLColor))
                    End If

                End With
            Else
                ' Opens a div that Append_Region_End closes the same way as the scripted form.
                Me.lc_StringBuilder.Append(String.Format("<div style=""background-color:{0};"">", lu_HTMLColor))
            End If

        End Sub

        ''' <summary>
        ''' Closes the most recent region div whether or not scripts were used; nothing here tracks
        ''' nesting, so calls have to pair with Append_Region_Begin.
        ''' </summary>
        Public Sub Append_Region_End()
            If Me.prp_MaxLinesCount <> 0 Then Throw New InvalidOperationException("Región nie je možné ukončiť, pokiaľ je zapnuté obmedzenie na maximálny počet riadkov HTML textu (vlastnosť 'MaxLinesCount').")

On Error Resume Next

            Me.lc_StringBuilder.Append("</div>")

        End Sub

#End Region

#Region "Append Hyperlink"

        ''' <summary>
        ''' Emits an anchor to an event href or to a new window; text and address are inserted as
        ''' passed, without encoding. Throws while a line limit is on.
        ''' </summary>
        Public Sub Append_Hyperlink(ByVal u_Text As String, Optional ByVal u_Target As enm_HyperlinkTargetTypes = enm_HyperlinkTargetTypes.NewWindow, Optional ByVal u_Address As String = Nothing)
            If Me.prp_MaxLinesCount <> 0 Then Throw New InvalidOperationException("Hypertextový odkaz nie je možné pridať, pokiaľ je zapnuté obmedzenie na maximálny počet riadkov HTML textu (vlastnosť 'MaxLinesCount').")

On Error Resume Next

            If u_Target = enm_HyperlinkTargetTypes.Event Then
                ' Text "Run" with address "7" gives <a href="javascript:void(EVENT_7);">Run</a>.
                Me.lc_StringBuilder.Append(String.Format("<a href=""{0}{1});"">{2}</a>", C_HYPERLINK_EVENT_HREF, u_Address, u_Text))
            Else
                Me.lc_StringBuilder.Append(String.Format("<a href=""{0}"" target=""_blank"">{1}</a>", u_Address, u_Text))
            End If

            If Me.prp_MaxLinesCount <> 0 Then Me.lc_LinesLengthInfo.AddLength(Me.lc_StringBuilder)

        End Sub

#End Region

#Region "Append HTML"

        ''' <summary>
        ''' Appends caller markup verbatim. With u_IgnoreTestMaxLinesCount set it is allowed under a
        ''' line limit, but AddLength is not called, so the next recorded length counts this text
        ''' into the current line.
        ''' </summary>
        Public Sub Append_HTML(ByVal u_Text As String, Optional u_IgnoreTestMaxLinesCount As Boolean = False)
            If Not u_IgnoreTestMaxLinesCount Then
                If Me.prp_MaxLinesCount <> 0 Then Throw New InvalidOperationException("HTML text nie je možné pridať, pokiaľ je zapnuté obmedzenie na maximálny počet riadkov HTML textu (vlastnosť 'MaxLinesCount').")
            End If

On Error Resume Next

            Me.lc_StringBuilder.Append(u_Text)

        End Sub

        ''' <summary>
        ''' Copies another instance's current markup; its settings and line data are not carried
        ''' over.
        ''' </summary>
        Public Sub Append_HTML(ByVal u_HTMLText As HTMLText)
            If Me.prp_MaxLinesCount <> 0 Then Throw New InvalidOperationException("HTML text nie je možné pridať, pokiaľ je zapnuté obmedzenie na maximálny počet riadkov HTML textu (vlastnosť 'MaxLinesCount').")

On Error Resume Next

            Me.lc_StringBuilder.Append(u_HTMLText.ToString)

        End Sub

#End Region

#Region "Insert HTML"

        ''' <summary>
        ''' Puts markup at the very front. Under a line limit, trimming would cut this text first
        ''' while it is counted to no line, hence the check unless explicitly skipped.
        ''' </summary>
        Public Sub Insert_HTML(ByVal u_Text As String, Optional u_IgnoreTestMaxLinesCount As Boolean = False)
            If Not u_IgnoreTestMaxLinesCount Then
                If Me.prp_MaxLinesCount <> 0 Then Throw New InvalidOperationException("HTML text nie je možné vložiť, pokiaľ je zapnuté obmedzenie na maximálny počet riadkov HTML textu (vlastnosť 'MaxLinesCount').")
            End If

On Error Resume Next

            Me.lc_StringBuilder.Insert(0, u_Text)

        End Sub

        ''' <summary>
        ''' Same front insertion for another instance's markup, with no way to skip the limit check.
        ''' </summary>
        Public Sub Insert_HTML(ByVal u_HTMLText As HTMLText)
            If Me.prp_MaxLinesCount <> 0 Then Throw New InvalidOperationException("HTML text nie je možné vložiť, pokiaľ je zapnuté obmedzenie na maximálny počet riadkov HTML textu (vlastnosť 'MaxLinesCount').")

On Error Resume Next

            Me.lc_StringBuilder.Insert(0, u_HTMLText.ToString)

        End Sub

#End Region

        ''' <summary>
        ''' Removes a raw character range of the markup, which may split tags; under a line limit
        ''' the recorded line lengths would no longer add up, so it throws.
        ''' </summary>
        Public Sub Remove(u_StartIndex As Integer, u_Length As Integer)
            If Me.prp_MaxLinesCount <> 0 Then Throw New InvalidOperationException("Údaje nie je možné odstrániť, pokiaľ je zapnuté obmedzenie na maximálny počet riadkov HTML textu (vlastnosť 'MaxLinesCount').")

On Error Resume Next

            Me.lc_StringBuilder.Remove(u_StartIndex, u_Length)

        End Sub

#End Region

#Region "Other Methods"

        ''' <summary>
        ''' Resets content, region numbering and line tracking but keeps every setting, including
        ''' MaxLinesCount.
        ''' </summary>
        Public Sub Clear()

On Error Resume Next

            Me.lc_StringBuilder = Nothing
            Me.lc_StringBuilder = New StringBuilder
            Me.lc_RegionIndex = 0

            ' Keeps the existing list object but empties it, and zeroes both counters.
            Me.lc_LinesLengthInfo.Clear()

        End Sub

        Public Overloads Function ToString() As String

On Error Resume Next

            ' Returns the fragment only; CreateHTMLDocument wraps it into a page.
            Return Me.lc_StringBuilder.ToString

        End Function

        Public Shared Function CreateHTMLDocument(u_HTMLText As HTMLText) As String

On Error Resume Next

            ' Uses the instance's own default font, CSS, script and word-wrap settings, so the
            ' page matches how the fragment was produced.
            Return HTMLText.CreateHTMLDocument(u_HTMLText.ToString, u_HTMLText.lc_DefaultFont_Type, u_HTMLText.UseCSSStyles, u_HTMLText.UseJavaScripts, u_HTMLText.WordWrap)

        End Function

        Public Shared Function CreateHTMLDocument(u_HTMLText As String, Optional u_DefaultFont_Type As cls_Font.enm_FontTypes = Strings.HTMLText.cls_Font.enm_FontTypes.Monospaced) As String

On Error Resume Next

            ' For a bare string the flags are read from the markup: class=' anywhere turns on the
            ' stylesheet, a region div id turns on the script.
            Dim lu_UseCSSStyles As Boolean = z_HTMLTextRequire_CSSStyles(u_HTMLText)
            Dim lu_UseJavaScripts As Boolean = z_HTMLTextRequire_JavaScripts(u_HTMLText)

            Return HTMLText.CreateHTMLDocument(u_HTMLText, u_DefaultFont_Type, lu_UseCSSStyles, lu_UseJavaScripts)

        End Function

        Public Shared Function CreateHTMLDocument(u_HTMLText As String, u_DefaultFont_Type As cls_Font.enm_FontTypes, u_UseCSSStyles As Boolean, u_UseJavaScripts As Boolean) As String

On Error Resume Next

            ' Word wrap is on for every page built through this overload.
            Return HTMLText.CreateHTMLDocument(u_HTMLText, u_DefaultFont_Type, u_UseCSSStyles, u_UseJavaScripts, True)

        End Function

        ''' <summary>
        ''' Builds the head (UTF-8 meta, optional stylesheet, optional showHide script) and a body
        ''' whose pre block sets the default family at the normal pixel size, so text without
        ''' classes inherits both.
        ''' </summary>
        Public Shared Function CreateHTMLDocument(u_HTMLText As String, u_DefaultFont_Type As cls_Font.enm_FontTypes, u_UseCSSStyles As Boolean, u_UseJavaScripts As Boolean, u_WordWrap As Boolean) As String

On Error Resume Next

            ' Page background; regions use LightGray so they stand out against it.
            Dim lu_HTMLColor As String = System.Drawing.ColorTranslator.ToHtml(Color.Gainsboro)

            Dim lo_Builder As StringBuilder = New StringBuilder

            With lo_Builder
                .AppendLine("<html>")

                .AppendLine("<head>")
                .AppendLine("<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">")

                If u_UseCSSStyles Then
                    .AppendLine("<style type='text/css'>")
                    ' Braces are doubled for String.Format, so this yields .fnt_nr{font-family:
                    ' <family>}.
                    .AppendLine(String.Format(".{0}{{font-family: {1}}}", C_FONT_STYLE_NAME_NORMAL, cls_Font.GetFontName(Strings.HTMLText.cls_Font.enm_FontTypes.Normal)))
                    .AppendLine(String.Format(".{0}{{font-family: {1}}}", C_FONT_STYLE_NAME_MONOSPACED, cls_Font.GetFontName(Strings.HTMLText.cls_Font.enm_FontTypes.Monospaced)))
                    ' Yields .fnt_s1{font-size: 9px}; the following lines give 10, 12, 14 and 16
                    ' pixels, with no rule for Normal.
                    .AppendLine(String.Format(".{0}{{font-size: {1}}}", C_FONT_STYLE_SIZE_VERY_SMALL, cls_Font.GetFontSize(Strings.HTMLText.cls_Font.enm_FontSizeTypes.VerySmall)))
                    .AppendLine(String.Format(".{0}{{font-size: {1}}}", C_FONT_STYLE_SIZE_SMALL, cls_Font.GetFontSize(Strings.HTMLText.cls_Font.enm_FontSizeTypes.Small)))
                    .AppendLine(String.Format(".{0}{{font-size: {1}}}", C_FONT_STYLE_SIZE_LARGE, cls_Font.GetFontSize(Strings.HTMLText.cls_Font.enm_FontSizeTypes.Large)))
                    .AppendLine(String.Format(".{0}{{font-size: {1}}}", C_FONT_STYLE_SIZE_VERY_LARGE, cls_Font.GetFontSize(Strings.HTMLText.cls_Font.enm_FontSizeTypes.VeryLarge)))
                    .AppendLine(String.Format(".{0}{{font-size: {1}}}", C_FONT_STYLE_SIZE_EXTRA_LARGE, cls_Font.GetFontSize(Strings.HTMLText.cls_Font.enm_FontSizeTypes.ExtraLarge)))
                    .AppendLine("</style>")
                End If

                If u_UseJavaScripts Then
                    .AppendLine("<script language=""javascript"" type=""text/javascript"">")
                    ' showHide(obj, id, text) toggles the element's display between none and block
                    ' and rewrites the link's first text node to the matching label plus text.
                    .AppendLine("function showHide(obj,id,text){")
                    .AppendLine("var s=document.getElementById(id).style;")
                    .AppendLine("if (s.display=='none'){")
                    ' The labels go inside single quotes in the script, so they cannot contain a
                    ' quote.
                    .AppendLine(String.Format("obj.firstChild.data='{0}' + text;", C_REGION_HIDE))
                    .AppendLine("s.display='block'")
                    .AppendLine("}")
                    .AppendLine("else {")
                    .AppendLine(String.Format("obj.firstChild.data='{0}' + text;", C_REGION_SHOW))
                    .AppendLine("s.display='none'")
                    .AppendLine("}")
                    .AppendLine("}")
                    .AppendLine("</script>")
                End If

                .AppendLine("</head>")

                If u_WordWrap Then
                    .AppendLine(String.Format("<body style=""background-color:{0}; word-wrap:break-word;"">", lu_HTMLColor))
                    ' The pre tag is opened with Append, so the fragment follows it directly on
                    ' the same line.
                    .Append(String.Format("<pre style=""font-family: {0}; font-size: {1}; word-wrap:break-word;"">", cls_Font.GetFontName(u_DefaultFont_Type), cls_Font.GetFontSize(Strings.HTMLText.cls_Font.enm_FontSizeTypes.Normal)))
                Else
                    .AppendLine(String.Format("<body style=""background-color:{0};"">", lu_HTMLColor))
                    .Append(String.Format("<pre style=""font-family: {0}; font-size: {1};"">", cls_Font.GetFontName(u_DefaultFont_Type), cls_Font.GetFontSize(Strings.HTMLText.cls_Font.enm_FontSizeTypes.Normal)))
                End If

                ' Inserted verbatim; line breaks come from the fragment's <br> tags, and pre keeps
                ' its spaces as written.
                .Append(u_HTMLText)

                .Append("</pre>")
                .AppendLine("</body>")

                .AppendLine("</html>")
            End With

            Return lo_Builder.ToString
        End Function

        Public Shared Function GetHTMLTag_Image(ByVal u_FilePath As String, Optional ByVal u_Size As Size = Nothing, Optional ByVal u_AlternateText As String = Nothing) As String
            If u_FilePath = String.Empty Then Throw New ArgumentNullException("Je potrebné zadať umiestnenie obrázku.", "u_FilePath")

On Error Resume Next

            Dim lu_HTMLSizeTag As String = Nothing

            ' A Nothing size is the zero structure, which counts as empty, so no width or height
            ' is written.
            If Not u_Size.IsEmpty Then lu_HTMLSizeTag = String.Format("width='{0} px' height='{1} px'", u_Size.Width, u_Size.Height)

            Dim lu_HTMLAlternateTextTag As String = Nothing

            ' VB's <> treats Nothing as empty, so omitting the text leaves the alt attribute out.
            If u_AlternateText <> String.Empty Then lu_HTMLAlternateTextTag = String.Format("alt='{0}'", u_AlternateText)

            Dim lu_FilePath As String = Microsoft.VisualBasic.Replace(u_FilePath, "\", "/")

            Return String.Format("<img src='file:///{0}' {1} {2}/>", lu_FilePath, lu_HTMLSizeTag, lu_HTMLAlternateTextTag)

        End Function

        ''' <summary>
        ''' Both arguments must be non-empty; text and URL are HTML-encoded before the tag is built.
        ''' </summary>
        Public Shared Function GetHTMLTag_Hyperlink(ByVal u_Text As String, ByVal u_URL As String) As String
            If u_Text = String.Empty Then Throw New ArgumentNullException("Je potrebné zadať text odkazu.", "u_Text")
            If u_URL = String.Empty Then Throw New ArgumentNullException("Je potrebné zadať URL adresu odkazu.", "u_URL")

On Error Resume Next

            Dim lu_Text As String = HttpUtility.HtmlEncode(u_Text)
            Dim lu_URL As String = HttpUtility.HtmlEncode(u_URL)

            If Not lu_URL.StartsWith("http://", True, System.Globalization.CultureInfo.InvariantCulture) Then lu_URL = String.Format("http://{0}", lu_URL)

            Return String.Format("<a href='{0}'>{1}</a>", lu_URL, lu_Text)

        End Function

#Region "z_"

        ''' <summary>
        ''' True when the lowercased markup contains a div whose id starts with region, the form
        ''' only the script-enabled region writes.
        ''' </summary>
        Private Shared Function z_HTMLTextRequire_JavaScripts(ByVal u_HTMLText As String) As Boolean

On Error Resume Next

            Dim lu_HTMLText As String = LCase(u_HTMLText)

            If lu_HTMLText.IndexOf("<div id=""region") >= 0 Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' True when any single-quoted class attribute appears, the form Append writes in CSS mode.
        ''' </summary>
        Private Shared Function z_HTMLTextRequire_CSSStyles(ByVal u_HTMLText As String) As Boolean

On Error Resume Next

            Dim lu_HTMLText As String = LCase(u_HTMLText)

            If lu_HTMLText.IndexOf("class='") >= 0 Then
                Return True
            Else
                Return False
            End If

        End Function

#End Region

#End Region

#Region "stc_LinesLengthInfoValues"

        ''' <summary>
        ''' Tracks the builder's length at the last count (TotalLength), the markup added to the
        ''' unfinished line (CurrentLength) and one length per finished line, oldest first.
        ''' </summary>
        Private Structure stc_LinesLengthInfoValues
            Public LinesLength As System.Collections.Generic.List(Of Integer)
            Public CurrentLength As Integer
            Public TotalLength As Integer

#Region "AddLength"

            ''' <summary>
            ''' The difference between the builder's length now and at the last count goes into both
            ''' counters. Example: empty builder, Append adds &lt;b&gt;x&lt;/b&gt;: delta 8, current
            ''' 8, total 8; the break adds 5 more, giving 13 and 13.
            ''' </summary>
            Public Sub AddLength(ByVal u_StringBuilder As StringBuilder)

On Error Resume Next

                Dim lu_CurrentLengthNew As Integer = u_StringBuilder.Length - Me.TotalLength

                Me.CurrentLength += lu_CurrentLengthNew
                Me.TotalLength += lu_CurrentLengthNew

            End Sub

#End Region

#Region "AddLine"

            ''' <summary>
            ''' Stores the finished line's length and starts the next at zero; the list is created
            ''' on first use. In the example above it becomes [13].
            ''' </summary>
            Public Sub AddLine()

On Error Resume Next

                If Me.LinesLength Is Nothing Then Me.LinesLength = New System.Collections.Generic.List(Of Integer)

                Me.LinesLength.Add(Me.CurrentLength)
                Me.CurrentLength = 0

            End Sub

#End Region

#Region "RemoveLine"

            ''' <summary>
            ''' Drops the entry and cuts that many characters from the builder's front, lowering
            ''' TotalLength by the same amount so the next AddLength delta stays correct.
            ''' </summary>
            Public Sub RemoveLine(u_Index As Integer, ByRef urf_StringBuilder As StringBuilder)

On Error Resume Next

                Dim lu_Length As Integer = Me.LinesLength(u_Index)
                Me.LinesLength.RemoveAt(u_Index)
                Me.TotalLength -= lu_Length

                urf_StringBuilder.Remove(0, lu_Length)

            End Sub

#End Region

#Region "Clear"

            ''' <summary>
            ''' Leaves LinesLength as Nothing if it was never created.
            ''' </summary>
            Public Sub Clear()
                If Me.LinesLength IsNot Nothing Then Me.LinesLength.Clear()

                Me.CurrentLength = 0
                Me.TotalLength = 0
            End Sub

#End Region

        End Structure

#End Region

#Region "Enums"

        ''' <summary>
        ''' Font uses presentational attributes (face, size, color); Span uses class and style
        ''' attributes.
        ''' </summary>
        Public Enum enm_TextFormattingHTMLTagTypes As Byte
            Font = 1
            [Span]
        End Enum

        ''' <summary>
        ''' Event builds the javascript:void(EVENT_…) href; NewWindow a plain href with target
        ''' _blank.
        ''' </summary>
        Public Enum enm_HyperlinkTargetTypes As Byte
            [Event] = 1
            NewWindow
        End Enum

#End Region

#Region "cls_Font"

        ''' <summary>
        ''' Font description of type, size and style, with lookups that turn it into class names or
        ''' literal CSS and HTML values.
        ''' </summary>
        Public Class cls_Font

#Region "Properties"

            ''' <summary>
            ''' Defaults are Normal type, Normal size and Regular style, matching the
            ''' single-argument constructors.
            ''' </summary>
            Protected prp_FontType As enm_FontTypes = Strings.HTMLText.cls_Font.enm_FontTypes.Normal

            Public Property FontType() As enm_FontTypes
                Get
                    Return prp_FontType
                End Get
                Set(ByVal value As enm_FontTypes)
                    prp_FontType = value
                End Set
            End Property

            Protected prp_Size As enm_FontSizeTypes = Strings.HTMLText.cls_Font.enm_FontSizeTypes.Normal

            Public Property Size() As enm_FontSizeTypes
                Get
                    Return prp_Size
                End Get
                Set(ByVal value As enm_FontSizeTypes)
                    prp_Size = value
                End Set
            End Property

            Protected prp_Style As FontStyle = FontStyle.Regular

            Public Property Style() As FontStyle
                Get
                    Return prp_Style
                End Get
                Set(ByVal value As FontStyle)
                    prp_Style = value
                End Set
            End Property

#End Region

#Region "Constructors"

            Public Sub New(ByVal u_FontType As enm_FontTypes, Optional ByVal u_Size As enm_FontSizeTypes = Strings.HTMLText.cls_Font.enm_FontSizeTypes.Normal, Optional ByVal u_Style As FontStyle = FontStyle.Regular)

On Error Resume Next

                Me.prp_FontType = u_FontType
                Me.prp_Size = u_Size
                Me.prp_Style = u_Style

            End Sub

            ''' <summary>
            ''' The type is fixed to Normal here, unlike the HTMLText overloads, which pass the
            ''' instance default type.
            ''' </summary>
            Public Sub New(ByVal u_Style As FontStyle)

On Error Resume Next

                Me.prp_FontType = Strings.HTMLText.cls_Font.enm_FontTypes.Normal
                Me.prp_Size = Strings.HTMLText.cls_Font.enm_FontSizeTypes.Normal
                Me.prp_Style = u_Style

            End Sub

            Public Sub New(ByVal u_Size As enm_FontSizeTypes)

On Error Resume Next

                Me.prp_FontType = Strings.HTMLText.cls_Font.enm_FontTypes.Normal
                Me.prp_Size = u_Size
                Me.prp_Style = FontStyle.Regular

            End Sub

#End Region

#Region "GetFontName"

            ''' <summary>
            ''' In CSS mode returns a class name only when the type differs from the page default,
            ''' and Nothing otherwise so no class is written; without CSS returns the installed
            ''' family name.
            ''' </summary>
            Public Function GetFontName(ByVal u_UseCSSStyles As Boolean, DefaultFont_Type As enm_FontTypes) As String

On Error Resume Next

                If u_UseCSSStyles Then
                    Select Case Me.prp_FontType
                        Case Strings.HTMLText.cls_Font.enm_FontTypes.Monospaced
                            If DefaultFont_Type = Me.prp_FontType Then
                                Return Nothing
                            Else
                                Return C_FONT_STYLE_NAME_MONOSPACED
                            End If

                        Case Strings.HTMLText.cls_Font.enm_FontTypes.Normal
                            If DefaultFont_Type = Me.prp_FontType Then
                                Return Nothing
                            Else
                                Return C_FONT_STYLE_NAME_NORMAL
                            End If

                    End Select
                Else
                    Return cls_Font.GetFontName(Me.prp_FontType)
                End If

            End Function

#End Region

#Region "GetFontSize"

            ''' <summary>
            ''' In CSS mode returns a size class, or Nothing for Normal. Without CSS the Font tag
            ''' gets the enum's number (Large gives "4") for its size attribute and Span gets a
            ''' pixel string (Large gives "12px").
            ''' </summary>
            Public Function GetFontSize(ByVal u_UseCSSStyles As Boolean, ByVal u_TextFormattingHTMLTag As enm_TextFormattingHTMLTagTypes) As String

On Error Resume Next

                If u_UseCSSStyles Then
                    Select Case Me.prp_Size
                        Case Strings.HTMLText.cls_Font.enm_FontSizeTypes.VerySmall
                            Return C_FONT_STYLE_SIZE_VERY_SMALL

                        Case Strings.HTMLText.cls_Font.enm_FontSizeTypes.Small
                            Return C_FONT_STYLE_SIZE_SMALL

                        Case Strings.HTMLText.cls_Font.enm_FontSizeTypes.Normal
                            Return Nothing

                        Case Strings.HTMLText.cls_Font.enm_FontSizeTypes.Large
                            Return C_FONT_STYLE_SIZE_LARGE

                        Case Strings.HTMLText.cls_Font.enm_FontSizeTypes.VeryLarge
                            Return C_FONT_STYLE_SIZE_VERY_LARGE

                        Case Strings.HTMLText.cls_Font.enm_FontSizeTypes.ExtraLarge
                            Return C_FONT_STYLE_SIZE_EXTRA_LARGE

                    End Select
                Else
                    Select Case u_TextFormattingHTMLTag
                        Case Strings.HTMLText.enm_TextFormattingHTMLTagTypes.Font
                            Return CStr(Me.prp_Size)

                        Case Strings.HTMLText.enm_TextFormattingHTMLTagTypes.Span
                            Return cls_Font.GetFontSize(Me.prp_Size)

                    End Select

                End If

            End Function

#End Region

#Region "Shared Methods"

            ''' <summary>
            ''' Installed families are listed once into a Static local and reused by later calls;
            ''' each type returns its first preferred family found in that list, or a fixed
            ''' fallback.
            ''' </summary>
            Friend Shared Function GetFontName(ByVal u_FontType As enm_FontTypes) As String

On Error Resume Next

                Static lu_FontsList As ArrayList

                If lu_FontsList Is Nothing Then
                    lu_FontsList = New ArrayList

                    Dim lo_InstalledFonts As InstalledFontCollection = New InstalledFontCollection
                    Dim lu_InstalledFont As FontFamily

                    For Each lu_InstalledFont In lo_InstalledFonts.Families
                        lu_FontsList.Add(lu_InstalledFont.Name)
                    Next
                End If

                Select Case u_FontType
                    Case Strings.HTMLText.cls_Font.enm_FontTypes.Monospaced
                        If lu_FontsList.Contains("Consolas") Then
                            Return "Consolas"
                        Else
                            Return "Courier New"
                        End If

                    Case Strings.HTMLText.cls_Font.enm_FontTypes.Normal
                        If lu_FontsList.Contains("Segoe UI") Then
                            Return "Segoe UI"
                        Else
                            If lu_FontsList.Contains("Verdana") Then
                                Return "Verdana"
                            Else
                                Return "Tahoma"
                            End If
                        End If

                End Select

            End Function

            ''' <summary>
            ''' Pixel sizes rise 9, 10, 11, 12, 14, 16 from VerySmall to ExtraLarge; Normal takes
            ''' the shared constant.
            ''' </summary>
            Friend Shared Function GetFontSize(ByVal u_Size As enm_FontSizeTypes) As String

On Error Resume Next

                Select Case u_Size
                    Case Strings.HTMLText.cls_Font.enm_FontSizeTypes.VerySmall
                        Return String.Format("{0}px", 9)

                    Case Strings.HTMLText.cls_Font.enm_FontSizeTypes.Small
                        Return String.Format("{0}px", 10)

                    Case Strings.HTMLText.cls_Font.enm_FontSizeTypes.Normal
                        Return String.Format("{0}px", C_FONT_SIZE_PIXEL_NORMAL)

                    Case Strings.HTMLText.cls_Font.enm_FontSizeTypes.Large
                        Return String.Format("{0}px", 12)

                    Case Strings.HTMLText.cls_Font.enm_FontSizeTypes.VeryLarge
                        Return String.Format("{0}px", 14)

                    Case Strings.HTMLText.cls_Font.enm_FontSizeTypes.ExtraLarge
                        Return String.Format("{0}px", 16)

                End Select

            End Function

#End Region

#Region "Enums"

            ''' <summary>
            ''' Values start at 1, so a zero-initialized value matches neither member.
            ''' </summary>
            Public Enum enm_FontTypes
                Normal = 1
                Monospaced
            End Enum

            ''' <summary>
            ''' The values 1 to 6 serve directly as the Font tag's size attribute and as the digits
            ''' in the size class names.
            ''' </summary>
            Public Enum enm_FontSizeTypes
                VerySmall = 1
                Small
                Normal
                Large
                VeryLarge
                ExtraLarge
            End Enum

#End Region

        End Class

#End Region

    End Class

End Namespace
