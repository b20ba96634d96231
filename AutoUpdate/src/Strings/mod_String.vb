Imports AutoUpdate.Exceptions

Namespace Strings
''' <summary>
''' Every member here is Public and shared at module level, so callers use the functions without
''' qualifying them by the module name.
''' </summary>
Public Module mod_String

#Region "Deklarácie"
    ' Struktúra pre uloženie hodnoty a popisného parametra.
    Public Structure Values(Of T)
        ' Uloží inicializovanú hodnotu.
        Public Value As T
        ' Uloží popis konkrétnej hodnoty.
        Public Notice As String
    End Structure
#End Region

#Region "Constants"

    ' Enum pre určenie oddelovača.
    Public Enum enm_StringSeparator_UsingTypes As Integer
        ' V prípade, že sa má oddelovač použiť ako oddelovač elementov.
        Behind = 1
        ' V prípade, že je možné oddelovač zadať aj jednoznačne. V takom prípade treba dávať pozor na prázdne elementy s oddelovačom.
        Fill
    End Enum

    ' Enum pre určenie typu atributu ALFA-Zmeny.
    Public Enum enm_AlfanumerictValueChangeTypes As Byte
        ''' <summary>
        ''' Up is the default change type in AlfanumerictValueChange; Down is 2.
        ''' </summary>
        Up = 1
        Down
    End Enum

#End Region

#Region "Úprava formátu hodnoty"

    ''' <summary>Uloží data do buffera. Používa sa väčšinou pre pomoc pri práci s portom.</summary>
    ''' <param name="u_StartIndex">Hodnota v byte-ovom poli, od ktorej sa začne formátovat a vkladať hodnotu do Buffra. Táto hodnota nesmie byt väčšia ako Len(u_Bytes) - Len(u_Value) - u_Count.
    ''' Teda u_Byte.length - return.length - u_Count musí byť väčšie alebo sa rovná u_StartIndex.</param>
    ''' <param name="u_Count">Ak je hodnota parametra 0, tak sa Buffer preplní hodnotami NULL. Ak je zadaná hodnota, tak sa buffer preplní do tej pozície.</param>
    Public Function Convert_String_To_BytesArray(ByVal u_Value As String, ByVal u_Bytes() As Byte, Optional ByVal u_StartIndex As Integer = 0, Optional ByVal u_Count As Integer = 0) As Byte()
        ' Errors inside the loop, such as writing past the end of u_Bytes, are skipped so the loop
        ' keeps going. The first error is raised again through [Throw] at the end, after the bytes
        ' that fit were written.
        On Error Resume Next

        Dim I As Integer = 0

        If u_Value = Nothing Then u_Value = String.Empty

        ' Vyčištenie potencionálnej chyby.
        Err.Clear()

        ' Writes go straight into the array the caller passed, and the same array is returned. Asc
        ' converts each character through the current ANSI code page.
        For I = 0 To u_Value.Length - 1
            Dim lo_Value As String = Mid$(u_Value, I + 1, 1)

            ' Hodnotu zadáme do poľa na poradie a pozíciu (Startindex)
            u_Bytes(I + u_StartIndex) = Asc(lo_Value)
        Next


        ' Ak je u_Count = 0, tak nemeníme hodnotu v poli. Nezaujímajú nás ostatné hodnoty a telegram berie hodnoty 0 ako NULL, ktoré ignoruje. Zostáva v pôvodnom stave, kvôli bezpečnosti.
        ' Ak je u_Count <> 0, tak treba NULLovat hodnoty od "u_StartIndex + Len(u_Value)" po koniec poľa.
        If u_Count <> 0 Then
            ' u_Count acts only as a switch: any nonzero value zeroes from the end of the written
            ' text to the end of the array. Example: writing "AB" at index 2 into 8 bytes sets
            ' bytes 2 and 3 to 65 and 66, then zeroes bytes 4 to 7.
            For I = (u_Value.Length + u_StartIndex) To u_Bytes.Length - 1
                ' Všetko co nebolo nastavené nastavujem na 0, aby sa "vynulovali" znaky.
                u_Bytes(I) = 0
            Next

        End If

        ' Vraciame hodnotu.
        Convert_String_To_BytesArray = u_Bytes

        ' Err.Clear above ensures that only errors raised by this conversion are reported here.
        If Err.Number Then [Throw](Err.Description, Err.Number) : Exit Function

    End Function

    ''' <summary>Z Bytového poľa vráti plain hodnotu textu. Výstupom je text.</summary>
    ''' <remarks>Obsahuje inicializáciu prenosu podľa adresy. (u_Byte-> u_StartIndex)</remarks>
    Public Function Convert_BytesArray_To_String(ByVal u_Byte() As Byte, Optional ByVal u_StartIndex As Integer = 0, Optional ByVal u_Count As Integer = 0) As String
        On Error Resume Next

        Dim I As Integer = 0
        Dim u_EndIndex As Integer

        Dim builder As New System.Text.StringBuilder

        ' With u_Count = 0 the read runs from u_StartIndex to the end of the array. Otherwise it
        ' reads u_Count bytes; for example, start 3 and count 4 read indices 3 to 6.
        If u_Count = 0 Then
            u_EndIndex = u_Byte.Length - 1
        Else
            u_EndIndex = u_StartIndex + u_Count - 1
        End If

        ' Vyčištenie potencionálnej chyby.
        Err.Clear()

        For I = u_StartIndex To u_EndIndex
            builder.Append(Chr(u_Byte(I)))
        Next

        Convert_BytesArray_To_String = builder.ToString

        ' A range that runs past the array still returns the characters read up to that point, and
        ' the error is reported through [Throw].
        If Err.Number Then [Throw](Err.Description, Err.Number) : Exit Function

    End Function

    ''' <summary>Z Bytového poľa vráti plain hodnotu textu, užitočné pre prenos z COM portu. Výstupom je text.</summary>
    ''' <remarks>Obsahuje inicializáciu prenosu podľa adresy. (u_Byte-> u_StartIndex)</remarks>
    Public Function Convert_BytesArray_To_String(ByVal u_Byte() As Byte, ByVal u_StartIndex As Integer, ByVal u_Ending_Char As String) As String
        On Error Resume Next

        Dim I As Integer = 0
        Dim u_EndIndex As Integer

        Dim builder As New System.Text.StringBuilder

        u_EndIndex = u_Byte.Length - 1

        ' Vyčištenie potencionálnej chyby.
        Err.Clear()

        Dim Znak As Byte
        ' Only the first character of u_Ending_Char is used. The terminator byte is not included
        ' in the result, and if it is never found the read continues to the end of the array.
        Znak = Asc(u_Ending_Char)

        For I = u_StartIndex To u_EndIndex
            If u_Byte(I) = Znak Then Exit For
            builder.Append(Chr(u_Byte(I)))
        Next

        Convert_BytesArray_To_String = builder.ToString

        If Err.Number Then [Throw](Err.Description, Err.Number) : Exit Function

    End Function

    ''' <summary>Prevedie sa pole reťazcov na pole Stringov.</summary>
    ''' <param name="u_Value">Reťazec, v ktorom sú prvky oddelené zadaným oddelovačom.</param>
    ''' <param name="u_SeparatorUsingType">Ak je typ Behind, tak sa hodnota prevádza na základe výskytu oddelovača. Ak je typ Fill, potom sa oddelovač berie ako presný.</param>
    ''' <param name="u_Separator">Znak oddelujúci prvky v reťazci.</param>
    ''' <param name="u_ApplyTRIM">Ak je hodnota parametra nastavená na True, potom sa zabezpečí odstránenie bielych znakov zo začiatku a konca každého prvku.</param>
    ''' <returns>Pole prvkov Stringu.</returns>
    ''' <remarks>
    ''' V prípade, že má prevod reťazca na pole reťazcov zachovať aj informáciu o prázdnych prvkoch je dôležité pri definícií hodnoty dbať na zadaný parameter u_SeparatorUsingType.
    ''' Ak je používané Fill, tak je potrebné aby oddelovač končil reťazec. Ak je používané Behind, tak netreba na konci nastavovať oddelovač.
    ''' </remarks>
    Public Function Convert_To_ArrayString(ByVal u_Value As String, Optional ByVal u_SeparatorUsingType As enm_StringSeparator_UsingTypes = enm_StringSeparator_UsingTypes.Behind, Optional ByVal u_Separator As Char = "|"c, Optional ByVal u_ApplyTRIM As Boolean = False) As String()
        On Error Resume Next

        ' Ak je hodnota prázdna, tak sa vráti prázdne pole.
        If u_Value = String.Empty Then Return New String() {}

        ' Pole, ktoré sa vráti nastaví ako výsledné pole.
        Dim lo_Values As String() = Nothing

        Select Case u_SeparatorUsingType
            Case enm_StringSeparator_UsingTypes.Behind
                ' String.Split keeps empty elements, so "a||b" gives {"a","","b"}, and a trailing
                ' separator adds one more empty element at the end.
                lo_Values = u_Value.Split(u_Separator)

            ' Fill mode reads the text enclosed between a pair of separators, and whatever lies
            ' between one pair and the next is ignored. Example: "|a||b|" gives {"a","b"}. The
            ' separator found first marks the start; lo_BeginIndex is its 1-based position, which
            ' equals the 0-based index of the first character of the element.
            Case enm_StringSeparator_UsingTypes.Fill
                Dim lo_ResultArray As String() = Nothing
                Dim lo_BeginIndex As Integer = -1
                Dim I As Integer
                Dim J As Char

                ' Prechádzame každý znak v reťazci.
                For I = 1 To u_Value.Length
                    ' Nastavíme novú hodnotu.
                    J = Mid$(u_Value, I, 1)
                    ' Testujeme, či sa jedná o znak oddelovača.
                    If StrComp(J, u_Separator) = 0 Then
                        ' Ak je tento znak nájdený prvýkrát tak začiatočný index sa nastaví sa na aktuálny index.
                        If lo_BeginIndex = -1 Then
                            lo_BeginIndex = I
                        Else
                            ' Inak sa označujú hodnoty, od začiatočného (ak bol nájdený) po aktuálny, ako nová hodnota poľa.

                            ' Inicializujeme pole.
                            If lo_ResultArray Is Nothing Then lo_ResultArray = New String() {}

                            ' Navýšime pole o jeden.
                            ReDim Preserve lo_ResultArray(lo_ResultArray.Length)

                            ' Nastavíme hodnotu v takto vytvorenom prvku.
                            lo_ResultArray(lo_ResultArray.Length - 1) = u_Value.Substring(lo_BeginIndex, I - lo_BeginIndex - 1)

                            ' Vymažeme štartovaciu pozíciu, aby sme obmedzili chybu.
                            lo_BeginIndex = -1
                        End If
                    End If
                Next

                ' If no complete separator pair was found, lo_ResultArray stays Nothing, so Fill
                ' mode returns Nothing rather than an empty array.
                lo_Values = lo_ResultArray
        End Select

        ' Odstránime od každého poľa prebytočné nepotrebné údaje.
        If Not lo_Values Is Nothing Then
            Dim I As Integer
            Dim J As String

            For I = 0 To lo_Values.Length - 1
                J = lo_Values(I)

                ' Aplikuje metódu Trim() pre každý prvok pola v prípade, že to je požadované.
                If u_ApplyTRIM Then J = Trim(J)

                ' Upravime pole.
                If J = lo_Values(I) Then
                Else
                    ' An element is written back only when trimming changed it, so with
                    ' u_ApplyTRIM one of whitespace only becomes "".
                    lo_Values(I) = J
                End If
            Next
        End If

        ' Vrátime pole.
        Return lo_Values
    End Function

    ''' <summary>Prevedie sa pole reťazcov na pole daného dátového typu.</summary>
    ''' <param name="u_Value">Reťazec, v ktorom sú prvky oddelené zadaným oddelovačom.</param>
    ''' <param name="u_SeparatorUsingType">Ak je typ Behind, tak sa hodnota prevádza na základe výskytu oddelovača. Ak je typ Fill, potom sa oddelovač berie ako presný.</param>
    ''' <param name="u_Separator">Znak oddelujúci prvky v reťazci.</param>
    ''' <returns>Pole prvkov daného typu.</returns>
    ''' <remarks>
    ''' V prípade, že má prevod reťazca na pole reťazcov zachovať aj informáciu o prázdnych prvkoch je dôležité pri definícií hodnoty dbať na zadaný parameter u_SeparatorUsingType.
    ''' Ak je používané Fill, tak je potrebné aby oddelovač končil reťazec. Ak je používané Behind, tak netreba na konci nastavovať oddelovač.
    ''' </remarks>
    Public Function Convert_To_ArrayOf(Of T)(ByVal u_Value As String, Optional ByVal u_SeparatorUsingType As enm_StringSeparator_UsingTypes = enm_StringSeparator_UsingTypes.Behind, Optional ByVal u_Separator As Char = "|"c) As T()
        If CStr(u_Separator) = String.Empty Then Throw New mod_Exceptions.ArgumentNullException("Je potrebné zadať oddelovač.", "u_Separator")
        ' The separator check comes before On Error Resume Next, so its exception reaches the
        ' caller. Errors after this point are swallowed, and a failed Add just leaves that element
        ' out.
        On Error Resume Next

        ' Ak je hodnota prázdna, tak sa vráti prázdne pole.
        If u_Value = String.Empty OrElse Trim(u_Value) = String.Empty Then Return New List(Of T)().ToArray()

        ' Pole, ktoré sa vráti nastaví ako výsledné pole.
        Dim lo_ArrayString As String() = Nothing

        ' Pri zadanom oddelovači pre string.Split() je potrebné nastaviť pole.
        lo_ArrayString = u_Value.Split(u_Separator)

        ' Vykonáme prevod na daný typ hodnoty.
        Dim lo_Values As List(Of T) = New List(Of T)

        Dim lo_Value As String
        Dim lo_Index As Integer = 0
        For Each lo_Value In lo_ArrayString
            ' Inkrementujeme index. Index zabezpečí, že ak existuje chýbajúca hodnota tak bude vložená nová, prázdna.
            lo_Index += 1

            ' Treba vykonať prevod iba v prípade, že je daná hodnota v poli neprázdna.
            ' Alebo je prevod daného typu (T) string. Ak hodnota chýba, tak sa nemá zmeniť na prázdnu hodnotu, ale na hodnotu NOTHING.
            If u_SeparatorUsingType = enm_StringSeparator_UsingTypes.Fill Then
                ' In Fill mode a blank element is kept only at an even 1-based position, which is
                ' the slot between two separators of a pair. Example: "|a||b|" splits into "",
                ' "a", "", "b", "". Positions 2 and 4 are kept, and a blank at an even position
                ' becomes Nothing for a non-String T.
                If (Not String.IsNullOrEmpty(lo_Value) AndAlso lo_Value.Trim().Length <> 0) OrElse (lo_Index Mod 2 = 0) Then
                    ' Pridáme konvertovanú hodnotu.
                    If GetType(T) Is GetType(String) Then
                        lo_Values.Add(CType(CObj(lo_Value), T))
                    Else
                        If String.IsNullOrEmpty(lo_Value) OrElse lo_Value.Trim().Length = 0 Then
                            lo_Values.Add(Nothing)
                        Else
                            lo_Values.Add(CType(CObj(lo_Value), T))
                        End If
                    End If
                End If
            ElseIf GetType(T) Is GetType(String) Then
                lo_Values.Add(CType(CObj(lo_Value), T))
            Else
                If String.IsNullOrEmpty(lo_Value) OrElse lo_Value.Trim().Length = 0 Then
                    lo_Values.Add(Nothing)
                Else
                    lo_Values.Add(CType(CObj(lo_Value), T))
                End If
            End If

        Next

        ' Vrátime pole.
        Return lo_Values.ToArray()
    End Function

    ''' <summary>Prevedie sa pole reťazcov na pole Stringov.</summary>
    ''' <param name="u_Value">Reťazec, v ktorom sú prvky oddelené oddelovačom.</param>
    ''' <param name="u_SeparatorUsingType">Ak je typ Behind, tak sa hodnota prevádza na základe výskytu oddelovača. Ak je typ Fill, potom sa oddelovač berie ako presný.</param>
    ''' <param name="u_Separator">Znak oddelujúci prvky v reťazci.</param>
    ''' <returns>Kolekcia prvkov Stringu.</returns>
    ''' <remarks>
    ''' V prípade, že má prevod reťazca na pole reťazcov zachovať aj informáciu o prázdnych prvkoch je dôležité pri definícií hodnoty dbať na zadaný parameter u_SeparatorUsingType.
    ''' Ak je používané Fill, tak je potrebné aby oddelovač končil reťazec. Ak je používané Behind, tak netreba na konci nastavovať oddelovač.
    ''' </remarks>
    Public Function Convert_To_ArrayList(ByVal u_Value As String, Optional ByVal u_SeparatorUsingType As enm_StringSeparator_UsingTypes = enm_StringSeparator_UsingTypes.Behind, Optional ByVal u_Separator As Char = "|"c) As ArrayList
        On Error Resume Next

        ' Vytvoríme výsledný objekt.
        Dim lo_ArrayList As ArrayList = Nothing

        ' Ak je hodnota prázdna, tak sa vráti prázdne pole.
        If u_Value = Nothing OrElse u_Value = String.Empty Then Return New ArrayList

        ' Získame reťazec vo forme pola.
        Dim lo_ArrayString As String() = Convert_To_ArrayString(u_Value, u_SeparatorUsingType, u_Separator)

        ' Convert_To_ArrayString returns Nothing when Fill mode finds no separator pair. In that
        ' case Nothing is returned here as well, not an empty ArrayList.
        If lo_ArrayString Is Nothing Then Return lo_ArrayList

        ' Pole, ktoré sa vráti nastaví ako výsledné pole.
        lo_ArrayList = New ArrayList(lo_ArrayString)

        ' Vrátime pole.
        Return lo_ArrayList
    End Function

    ' Funkcia, ktorá prevedie bežný text na text vhodný pre ulozenie do FS (resp. HTTP adresy).
    Public Function Convert_To_FileSystemString(ByVal u_Value As String) As String
        On Error Resume Next

        Dim Vysledok As String = ""

        ' Sp and Code must stay aligned position by position: each character found in Sp is
        ' replaced by the Code character at the same position. Trim$ turns the mapped spaces into
        ' nothing, so "." and " " are dropped, while ",", "\", "/", "*", "-" and "&" become "_".
        ' Example: "a b.c/d" gives "abc_d".
        Dim Sp As String = "áÁäčČďĎéÉíÍľĽĺĹňŇóÓôŕŔřŘšŠťŤúÚůŮźžŽŹýÝ., \/*-&"
        Dim Code As String = "aAacCdDeEiIlLlLnNoOorRrRsStTuUuUzzZZyY _ _____"
        Dim wLen As Integer = Len(u_Value)

        For I As Integer = 1 To wLen
            Dim Znak As String = Mid$(u_Value, I, 1)

            Dim pos As Integer = InStr(1, Sp, Znak)
            If pos = 0 Then
                Vysledok = Vysledok & Znak
            Else
                Vysledok = Vysledok & Trim$(Mid$(Code, pos, 1))
            End If

        Next I

        Return Vysledok
    End Function

    ''' <summary>Prevedie dáta z HEX formy do normálnej.</summary>
    ''' <param name="u_Value">Reťazec vo formáte HEX.</param>
    ''' <remarks>
    ''' Reťazec predstavuje zoznam hodnôt reprezentovaných v postupnosti Hex-hodnôt.
    ''' </remarks>
    Public Function Convert_From_HEX(ByVal u_Value As String) As String
        On Error Resume Next

        Dim Value As String = Nothing

        ' An empty input returns Nothing, not "".
        If u_Value = String.Empty Then Return Value

        Dim builder As New System.Text.StringBuilder

        Dim I As Integer
        Dim S As String
        Dim H As Integer

        ' Each pair of characters is read as one hex byte and becomes one character. Example:
        ' "4142" gives "AB". With an odd length, the last single digit is read on its own. A pair
        ' that is not hex gives no character.
        For I = 1 To u_Value.Length Step 2
            S = Mid$(u_Value, I, 2)
            If Not Integer.TryParse(S, System.Globalization.NumberStyles.HexNumber, Nothing, H) Then Continue For
            Value = Chr(H)

            builder.Append(Value)
        Next

        Return builder.ToString
    End Function

    ''' <summary>Prevedie hodnotu uloženú ako string na boolovskú hodnotu.</summary>
    ''' <param name="u_Value">Hodnota, ktorá sa má prevádzať. 1 = True, 0 = False, Áno = True, Nie = False.</param>
    ''' <returns>Boolovská hodnota na základe prevodu.</returns>
    Public Function Convert_To_Boolean(ByVal u_Value As String) As Boolean
        On Error Resume Next

        Dim RetVal As Boolean = False

        If u_Value = Nothing Then Return RetVal

        u_Value = u_Value.Trim

        If u_Value = String.Empty Then Return RetVal

        Select Case u_Value.ToLower
            ' "-1" is accepted because VB represents True as -1. Every other value, including "0"
            ' and "false", gives False.
            Case "1", "-1"
                RetVal = True
                Return RetVal
            Case "áno", "ano", "a", "á"
                RetVal = True
                Return RetVal
            Case "yes", "y"
                RetVal = True
                Return RetVal
            Case "true"
                RetVal = True
        End Select

        Return RetVal
    End Function

#End Region

#Region "Prekonverovanie hodnôt v textoch"

    ''' <summary>Konvertuje textový obsah nakoniec ukonceného znakom NULL na string</summary>
    ''' <param name="u_String">Textový reťazec, v ktorom sa odstráni NULL a následný obsah za ním.</param>
    Public Function ConvertMemoryString_To_String(ByVal u_String As String, Optional ByVal u_EndStringChar As String = vbNullChar) As String
        On Error Resume Next

        Dim Values As String = u_String

        ' Ak sa string nenastavil, ukončujeme metódu.
        If u_String = String.Empty Then Return Values

        ' Zistíme, kolko bajtov sa vrátilo.
        Dim Length As Integer = u_String.IndexOf(u_EndStringChar)
        ' The text is cut at the first terminator. Example: "ab" & vbNullChar & "xy" gives "ab", and
        ' a string that starts with the terminator gives "".
        If Length >= 0 Then
            Dim NewText As String = Mid$(u_String, 1, Length)
            Values = NewText
        End If

        ' Vrátime nový string.
        Return Values

    End Function

    ''' <summary>Táto metóda prevedie text na URL</summary>
    ''' <param name="u_Text">Text, ktorý má byť konvertovaný.</param>
    Public Function Convert_String_EscapeToUrlPath(ByVal u_Text As String) As String
        Try
            Dim URL As String = ""
            ' HttpUtility.UrlEncode encodes a space as "+".
            URL = System.Web.HttpUtility.UrlEncode(u_Text)

            Return URL
        Catch ex As Exception
            [Throw](ex.Message, 0)
            Return ""
        End Try
    End Function

    ''' <summary>Táto metóda prevedie text z URL na text normálny.</summary>
    ''' <param name="u_UrlPart">URL formát, ktorý má byť konvertovaný na text.</param>
    Public Function Convert_String_UnescapeToUrlPath(ByVal u_UrlPart As String) As String
        Try
            Dim lo_Text As String = ""
            ' UrlDecode turns "+" back into a space, so it reverses
            ' Convert_String_EscapeToUrlPath.
            lo_Text = System.Web.HttpUtility.UrlDecode(u_UrlPart)

            Return lo_Text
        Catch ex As Exception
            [Throw](ex.Message, 0)
            Return ""
        End Try
    End Function

    ''' <summary>Prevedie formátovaný text typu HTML na textový formát.</summary>
    Public Function Convert_HTMLText_To_PlainText(ByVal u_HTML_Text As String) As String
        Try
            ' Vykoná sa dekódovanie znakov do bežného textového vyjadrenia.
            Dim lo_Text As String = System.Web.HttpUtility.HtmlDecode(u_HTML_Text)

            ' Všetky tabulátory vymazeme.  
            lo_Text = lo_Text.Replace(vbCr, " ")
            ' Line breaks are flattened to spaces first, because the head, script and style
            ' patterns below use ".*" without Singleline and could not otherwise match across
            ' lines.
            lo_Text = lo_Text.Replace(Chr(10), " ")
            lo_Text = lo_Text.Replace(vbTab, String.Empty)

            ' Odsádzky sú štandardné. Stačia iba tie jednoduché. Medzeru budeme považovať za hlavný oddelovač. 
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "( )+", " ")

            ' Odstránime HEAD nastavenie. 
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "<( )*head([^>])*>", "<head>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Opening and closing tags are first normalized to a bare "<head>" and "</head>" so
            ' that one pattern can remove them. The greedy ".*" removes everything from the first
            ' opening tag to the last closing tag. The same applies to script and style.
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "(<( )*(/)( )*head( )*>)", "</head>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "(<head>).*(</head>)", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Odstránime scripty.
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "<( )*script([^>])*>", "<script>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "(<( )*(/)( )*script( )*>)", "</script>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "(<script>).*(</script>)", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Odstránime všetky v-stylovacie značky. 
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "<( )*style([^>])*>", "<style>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "(<( )*(/)( )*style( )*>)", "</style>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "(<style>).*(</style>)", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Nahradíme štýlovacie tagy (Posunutie Tabu) za nový formátovací znak. 
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "<( )*td([^>])*>", vbTab, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Nahradenie riadkového zlomu. 
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "<( )*br( )*>", vbCr, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Nahradenie značiek HTML.
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "<( )*li( )*>", vbCr, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Block tags are turned into line breaks before the generic "<[^>]*>" step, which
            ' would otherwise delete them without a trace.
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "<( )*div([^>])*>", vbCr + vbCr, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "<( )*tr([^>])*>", vbCr + vbCr, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "<( )*p([^>])*>", vbCr + vbCr, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Odstránime všetky HTML kódy.
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "<[^>]*>", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Prevedieme špeciálne reprezentácie na bežné znaky.
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, " ", " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "&bull;", " * ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "&lsaquo;", "<", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "&rsaquo;", ">", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "&trade;", "(tm)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "&frasl;", "/", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' HtmlDecode has already run, so these entities only remain where the source was
            ' encoded twice, for example "&amp;lt;". Any entity of 2 to 6 characters still left
            ' afterwards is removed.
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "&lt;", "<", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "&gt;", ">", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "&copy;", "(c)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "&reg;", "(r)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Odstránime všetky ostatné netypické znaky.
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "&(.{2,6});", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Prevedieme Chr(10) NEWLINE na CR u Linuxu.
            lo_Text = lo_Text.Replace(Chr(10), vbCr)

            ' Odstránime medzerami medzi novými znakmi.
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "(" & vbCr & ")( )+(" & vbCr & ")", vbCr + vbCr, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "(" & vbTab & ")( )+(" & vbTab & ")", vbTab & vbTab, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "(" & vbTab & ")( )+(" & vbCr & ")", vbTab & vbCr, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "(" & vbCr & ")( )+(" & vbTab & ")", vbCr & vbTab, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Prevedieme prípadne viac ako tri na tri. 
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "(" & vbCr & ")(" & vbTab & ")+(" & vbCr & ")", vbCr & vbCr, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lo_Text = System.Text.RegularExpressions.Regex.Replace(lo_Text, "(" & vbCr & ")(" & vbTab & ")+", vbCr & vbTab, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Ak po prevode nastalo viac ako dva ODRIADKOVANIA, tak prevedieme 3 a viac (Chr13 a Chr13) na dva. 
            Dim lo_CountNL1 As String = vbCr & vbCr & vbCr
            Dim lo_CountNL2 As String = vbTab & vbTab & vbTab & vbTab & vbTab

            ' Each pass collapses runs of three or more CRs to two, and five or more tabs to four.
            ' The search strings also grow by one character per pass. The loop is bounded by the
            ' text length, so it always ends.
            For I As Integer = 0 To lo_Text.Length - 1
                lo_Text = lo_Text.Replace(lo_CountNL1, vbCr & vbCr)
                lo_Text = lo_Text.Replace(lo_CountNL2, vbTab & vbTab & vbTab & vbTab)

                lo_CountNL1 += vbCr
                lo_CountNL2 += vbTab

                If Not lo_Text.Contains(vbCr & vbCr) _
                    And Not lo_Text.Contains(vbTab & vbTab & vbTab & vbTab) Then
                    Exit For
                End If
            Next

            ' Vrátime text.
            Return lo_Text

        Catch ex As Exception
            [Throw](ex.Message, 0)
            ' On any exception the original HTML is returned unchanged, after the message has been
            ' passed to [Throw].
            Return u_HTML_Text
        End Try
    End Function

    ''' <summary>Funkcia, ktorá prevedie text. Z formátu obyčajneho textu sa nastaví na formát aby s nim prevelo pracovat ako s HTML textom.</summary>
    Public Function Convert_PlainText_ToHtml(ByVal u_Text As String) As String
        On Error Resume Next

        If String.IsNullOrEmpty(u_Text) _
                OrElse u_Text.Trim().Length = 0 Then Return String.Empty

        ' Text that already has a '<' followed later by a '>' is treated as HTML and returned
        ' without encoding.
        If IsHTMLText(u_Text) Then Return u_Text

        Dim lo_Text As String = u_Text

        ' Encode text html.
        lo_Text = System.Web.HttpUtility.HtmlEncode(lo_Text)
        ' CR becomes "<br />" and LF is dropped, so a CRLF gives one break. A line break that is
        ' only an LF leaves no break at all.
        lo_Text = Replace(lo_Text, vbCr, "<br />")
        lo_Text = Replace(lo_Text, vbLf, String.Empty)

        Return lo_Text
    End Function

    ''' <summary>Konvertuje zadaný text na formu SEO odkazu</summary>
    ''' <param name="u_Text">Text, ktorý sa má previesť na text</param>
    Public Function Convert_To_SEO_Url(ByVal u_Text As String) As String

        Try
            If String.IsNullOrEmpty(u_Text) Then Return ""

            ' Lowercasing and removing diacritics come first, so accented letters survive the
            ' ASCII filter. Runs of whitespace, quotes, colons, slashes, brackets and hyphens then
            ' become a single "-", and hyphens at either end are trimmed. Example: "Čo je, nové?"
            ' gives "co-je-nove".
            Dim lo_HelpText As String = RemoveDiacriticalsEx(u_Text.ToLower)
            lo_HelpText = System.Text.RegularExpressions.Regex.Replace(lo_HelpText, "[^a-zA-Z0-9\s\'\:\/\[\]-]", "")
            lo_HelpText = System.Text.RegularExpressions.Regex.Replace(lo_HelpText, "[\s\'\:\/\[\]\-]+", "-").Trim(New Char() {"-"c})

            Return lo_HelpText
        Catch ex As Exception
            [Throw](ex.Message, 0)

            Return u_Text
        End Try
    End Function

#End Region

#Region "Validácia textu"

    ' Funkcia, ktorá zistí či reťazec je formátovaný ako HTML alebo nie.
    Public Function IsHTMLText(ByVal u_Test_String As String) As Boolean
        On Error Resume Next

        Dim I As Integer
        Dim wStr As String
        Dim wOutBrackets As Boolean = False

        ' The result is True as soon as a '>' appears after any earlier '<'. "a > b < c" gives
        ' False, and Nothing or "" also give False.
        For I = 1 To Len(u_Test_String)

            wStr = Mid$(u_Test_String, I, 1)
            If wStr = "<" Then
                wOutBrackets = True
            End If
            If wStr = ">" Then
                If wOutBrackets = True Then
                    IsHTMLText = True
                    Exit Function
                End If
            End If
        Next I

    End Function

    ''' <summary>Metóda testuje či sa jedná o platnú URL adresu.</summary>
    ''' <param name="urf_Value">Reťazec, ktorý sa testuje či má určitú štruktúru.</param>
    ''' <param name="u_Autocomplete">Ak sa ponechá hodnota True, tak sa automaticky opraví adresa v prípade, že sa začína "www" textom "http://". </param>
    Public Function IsUrl(ByRef urf_Value As String, Optional ByVal u_Autocomplete As Boolean = True) As Boolean
        On Error Resume Next

        If urf_Value = Nothing Then Return False

        ' The pattern is not anchored, so a URL anywhere in the text is enough for True.
        Dim vzorPlatnostiURL As String = "http(s)?://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?"

        Dim lo_Value As String = urf_Value
        If lo_Value.ToLower.StartsWith("www.") Then
            lo_Value = "http://" & lo_Value
        End If

        Dim lo_Match As System.Text.RegularExpressions.Match = Nothing

        lo_Match = RegEx_Get_Match(lo_Value, New String() {vzorPlatnostiURL})

        ' Test Match.
        If lo_Match Is Nothing OrElse Not lo_Match.Success OrElse lo_Match.Length = 0 Then
            Return False
        Else

            ' Opravenie zadaného odkazu.
            If u_Autocomplete Then
                If urf_Value.ToLower.StartsWith("www.") Then urf_Value = "http://" & urf_Value
            End If

            ' Všetko nakonec overené.
            Return True

        End If
    End Function

#End Region

#Region "Regular expressions"

    ''' <summary>Testuje dve pole reťazcov, či sa rovnajú.</summary>
    ''' <param name="u_Array1">Prvé pole reťazcov.</param>
    ''' <param name="u_Array2">Druhé pole reťazcov.</param>
    ''' <param name="u_IgnoreOrder">Ak je True, tak sa nekontroluje poradie prvkov v poli. Ak je False, poradie je dôležité.</param>
    ''' <returns>True alebo False na základe overenia rovnosti.</returns>
    Public Function IsEqualArrayString(ByVal u_Array1 As String(), ByVal u_Array2 As String(), ByVal u_IgnoreOrder As Boolean) As Boolean
        On Error Resume Next

        ' Pri prázdných poliach (IsNothing, alebo nulovej dĺžke), vrátime True.
        If (u_Array1 Is Nothing OrElse u_Array1.Length = 0) And _
            (u_Array2 Is Nothing OrElse u_Array2.Length = 0) Then Return True

        ' Pri hodnotách Nothing je nerovnosť.
        If u_Array1 Is Nothing And (u_Array2 IsNot Nothing AndAlso u_Array2.Length <> 0) Then Return False
        If u_Array2 Is Nothing And (u_Array1 IsNot Nothing AndAlso u_Array1.Length <> 0) Then Return False

        ' Ak sa nerovná dĺžka polí, ukončujeme funkciu so zápornou hodnotou.
        If u_Array1.Length <> u_Array2.Length Then Return False

        Dim I As Integer, J As Integer
        ' String.Compare is culture-sensitive and case-sensitive, and any nonzero result means the
        ' pair differs.
        If u_IgnoreOrder = False Then
            For I = 0 To u_Array1.Length - 1
                If String.Compare(u_Array1(I), u_Array2(I)) Then
                    Return False
                End If
            Next
        Else
            ' When order is ignored, each element of the first array takes its own exact match out
            ' of a copy of the second, so duplicates count. The lengths were already checked to be
            ' equal.
            Dim lo_Rest As New List(Of String)(u_Array2)
            For J = 0 To u_Array1.Length - 1
                If Not lo_Rest.Remove(u_Array1(J)) Then Return False
            Next
        End If

        ' Všetko nakonec overené.
        Return True
    End Function

    ''' <summary>Metóda vráti match na základe polia regularexpressions</summary>
    ''' <remarks>Táto metóda vracia prvý nájdený match používajúci sa v poradí pre parameter u_RegExList.</remarks>
    Public Function RegEx_Get_Match(ByVal u_Text As String, ByVal u_RegExList As String()) As System.Text.RegularExpressions.Match
        On Error Resume Next

        ' Nothing is returned only for an empty pattern list, blank text, or a list whose patterns
        ' are all blank. Otherwise the last match tried is returned even when it failed, so
        ' callers must check Success.
        If u_RegExList Is Nothing OrElse u_RegExList.Length = 0 Then Return Nothing
        If String.IsNullOrEmpty(u_Text) OrElse u_Text.Trim().Length = 0 Then Return Nothing

        Dim lo_Regex As System.Text.RegularExpressions.Regex = Nothing
        Dim lo_Match As System.Text.RegularExpressions.Match = Nothing

        ' IgnorePatternWhitespace is set, so literal spaces in a pattern are ignored and an
        ' unescaped '#' starts a comment. Any pattern passed here must escape both.
        Dim lo_Option As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
                                                                       System.Text.RegularExpressions.RegexOptions.Multiline Or _
                                                                       System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace

        Dim lo_Value As String
        Dim I As Integer

        ' Test all RGX from list.
        For I = 0 To u_RegExList.Length - 1
            lo_Value = u_RegExList(I)

            ' Testing RGX.
            If String.IsNullOrEmpty(lo_Value) OrElse lo_Value.Trim().Length = 0 Then Continue For

            lo_Regex = New System.Text.RegularExpressions.Regex(lo_Value, lo_Option)
            lo_Match = lo_Regex.Match(u_Text)

            ' Testing Match.
            If lo_Match.Success Then Exit For
        Next

        ' Freee memory.
        lo_Regex = Nothing
        lo_Option = System.Text.RegularExpressions.RegexOptions.None

        ' Vrátime hľadaný match.
        Return lo_Match
    End Function

    Public Function RegEx_Get_SingleMatchValue(ByVal u_Text As String, ByVal u_RegExList As String(), ByVal u_MatchGroupName As String) As String
        On Error Resume Next

        If u_RegExList Is Nothing OrElse u_RegExList.Length = 0 Then Return ""
        If String.IsNullOrEmpty(u_Text) OrElse u_Text.Trim().Length = 0 Then Return ""

        Dim lo_Regex As System.Text.RegularExpressions.Regex = Nothing
        Dim lo_Match As System.Text.RegularExpressions.Match = Nothing

        ' The same options apply as in RegEx_Get_Match, so spaces and '#' in the patterns need
        ' escaping.
        Dim lo_Option As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
                                                                       System.Text.RegularExpressions.RegexOptions.Multiline Or _
                                                                       System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace

        Dim lo_Value As String
        Dim I As Integer

        ' Test all RGX from list.
        For I = 0 To u_RegExList.Length - 1
            lo_Value = u_RegExList(I)

            ' Testing RGX.
            If String.IsNullOrEmpty(lo_Value) OrElse lo_Value.Trim().Length = 0 Then Continue For
            ' The error state is cleared before each pattern, so only an error from this pattern's
            ' construction or match ends the method with "".
            Err.Clear()

            lo_Regex = New System.Text.RegularExpressions.Regex(lo_Value, lo_Option)

            ' Error.
            If Err.Number Then [Throw](Err.Description, Err.Number) : Return ""

            lo_Match = lo_Regex.Match(u_Text)

            ' Error.
            If Err.Number Then [Throw](Err.Description, Err.Number) : Return ""

            ' Testing Match.
            If lo_Match.Success Then Exit For
        Next

        ' Freee memory.
        lo_Regex = Nothing
        lo_Option = System.Text.RegularExpressions.RegexOptions.None

        Dim lo_Result As String = ""
        ' If no pattern matched, lo_Match is the last failed match and its Value is "". An unknown
        ' group name gives an unsuccessful group, whose Value is also "".
        If lo_Match IsNot Nothing Then
            If Not String.IsNullOrEmpty(u_MatchGroupName) Then
                lo_Result = lo_Match.Groups(u_MatchGroupName).Value
            Else
                lo_Result = lo_Match.Value
            End If
        End If

        Return lo_Result
    End Function

#End Region

#Region "Čísla"

    ''' <summary>
    ''' Daný atribút predstavuje atribút, ktorý obsahuje znaky A-Z. Potom v každom takomto attribúte sa bude nachádzať číslo.
    ''' Ak u_ChangeType je hodnota Up, tak treba prvú číselnú hodnotu zhora navýšiť.
    ''' Ak u_ChangeType je hodnota Down, tak treba prvú číselnú hodnotu zhora znížiť.
    ''' </summary>
    ''' <param name="u_Value">Hodnota spracovávaného reťazca.</param>
    ''' <param name="u_ChangeType">Atribút zmeny, ktorý rozhoduje o tom, či treba číslo navýšiť alebo znížiť.</param>
    ''' <returns>Nová hodnota ALFA-Atribútu</returns> 
    ''' <remarks>
    ''' Funkcia sa používa napríklad, ak treba vytvoriť nový reťazec na základe čísla a popisného reťazca.
    ''' </remarks>
    Public Function AlfanumerictValueChange(ByVal u_Value As String, Optional ByVal u_ChangeType As enm_AlfanumerictValueChangeTypes = enm_AlfanumerictValueChangeTypes.Up) As String
        ' Up adds 1 to the trailing number and Down subtracts 1, but Down never goes below 1. The
        ' number keeps its zero-padded width. Examples: "A 005" Up gives "A 006", "A 001" Down
        ' stays "A 001", and "Box" Up gives "Box 1".
        On Error Resume Next

        Dim Value As String = ""
        ' Both Nothing and "" return "".
        If u_Value = Nothing OrElse Len(u_Value) = 0 Then Return Value

        ' Hodnota nie je číselná.
        If (IsNumeric(Right(u_Value, 1)) = False) Then u_Value = u_Value & " 0"

        ' Text without a trailing digit gets " 0" appended first, so the first Up gives 1.
        Dim wInt As Integer = Len(u_Value)
        Dim wChar As String
        Dim wNum As String = ""
        Dim vypocitanaHodnota As String = ""

        Do While wInt >= 1

            ' Použitie na zmenu do stringu.
            wChar = ""

            ' Pôjdeme od konca hľadani číslicu.
            wChar = Mid$(u_Value, wInt, 1)

            ' Ak to je číslica, tak si výraz uložím, alebo nie.
            If IsNumeric(wChar) = True Then
                ' Ak bola posledná hodnota číslo, tak treba uložiť do premeňej, aby sme vedeli koľko ju máme inkrementovať/dekrementovať.
                wNum = wChar & wNum

            Else
                ' wInt stops on the last non-digit character, and Left$ later keeps everything up
                ' to and including it. If the whole string is digits, wInt ends at 0 and no prefix
                ' is kept.
                Exit Do
            End If

            wInt = wInt - 1
        Loop

        ' Získam dĺžku premenej s číslom.
        Dim dlzka As Long = Len(wNum)

        ' Test pre typ konverzie.
        ' Ak je to DOWN, tak hodnotu len Znížime.
        If u_ChangeType = enm_AlfanumerictValueChangeTypes.Down Then
            ' U decrementovania je treba testovať, či nie je v číselnej hodnote jednička.
            If CDbl(wNum) > 1 Then wNum = CDbl(wNum) - 1
        Else
            ' Inak to je UP, ktorú inkrementujem.
            wNum = CDbl(wNum) + 1
        End If
        ' Vytvorim premennu
        Dim poc As String = "" ' toto obsahuje nuly

        ' Zeros are added in front only up to the original digit count; the width grows if it is
        ' exceeded. Example: "A 99" Up gives "A 100".
        For I As Integer = Len(wNum) + 1 To dlzka
            poc = poc & "0"
        Next I

        ' Napríklad pri (A 005) sa k začiatku A pripočíta (006) hodnota.
        vypocitanaHodnota = Left$(u_Value, wInt) & poc & wNum

        Value = vypocitanaHodnota

        ' Vrátime novú hodnotu.
        Return Value
    End Function

    ''' <summary>Metóda vráti hodnotu, ktorá bude mať rovnaký suffix ale číslo bude vyššie, aby nespadla s existujúcimi hodnotami.</summary>
    ''' <param name="u_Value_New">Nová hodnota, ktorá sa bude považovať ako možná.</param>
    ''' <param name="u_Values_Existing">Pole hodnôt, ktoré už existujú. Podľa tohoto poľa sa vyberá.</param>
    ''' <param name="u_Suffix">Reťazec, ktorý treba použiť ako suffix hodnoty.</param>
    ''' <param name="u_Suffix_NumberLength">Dĺžka, akú má číslo mať. V prípade, že je to napríklad 3, tak sa suffix zmení aj s číslami na 000.</param>
    ''' <remarks>Používa sa vo formulároch pri pridávaní možnosti.</remarks>
    Public Function IncrementValue(ByVal u_Value_New As String, ByVal u_Values_Existing() As String, ByVal u_Suffix As String, Optional u_Suffix_NumberLength As Integer = 1) As String
        ' Both checks run before any search, so "" or a Nothing list always raise
        ' ArgumentNullException.
        If u_Value_New = String.Empty Then Throw New System.ArgumentNullException
        If u_Values_Existing Is Nothing Then Throw New System.ArgumentNullException

        ' Vyberieme možnosť zmeny hodnoty.
        Dim I As Integer = Array.IndexOf(u_Values_Existing, u_Value_New)

        ' Hodnota sa ešte nenachádza v poli.
        ' Definujeme ju.
        If I < 0 Then Return u_Value_New

        Dim U As Integer = 1
        Dim lo_Text As String

        ' Začneme suffixovať. Test, kým hodnota nie je v poli. Skončíme vo vetve testu podmienky.
        Do
            ' Candidates are tried from 1 upward, and the first one not in the list is returned.
            ' The match is an exact, case-sensitive Array.IndexOf. Example: "Item" with
            ' {"Item","Item v01"}, suffix "v" and length 2 gives "Item v02". The loop always ends,
            ' because the list is finite.
            lo_Text = u_Value_New & " " & u_Suffix & Format(U, StrDup(u_Suffix_NumberLength, "0"))
            I = Array.IndexOf(u_Values_Existing, lo_Text)

            ' Hodnota sa ešte nenachádza v poli.
            If I < 0 Then Return lo_Text
            U += 1
        Loop
    End Function

    Public Function GetUniqueKey(ByVal KeyLength As Integer) As String
        On Error Resume Next

        Dim sChars As String = "ABCDEFGHJKLMNOPQRSTUVWXYZ234567890"
        Dim arrChars As Char() = sChars.ToCharArray
        Dim bytes(KeyLength - 1) As Byte

        Dim oCrypto As New System.Security.Cryptography.RNGCryptoServiceProvider()

        ' KeyLength sets both the number of random bytes and the length of the key, one character
        ' per byte. KeyLength 0 gives "".
        oCrypto.GetNonZeroBytes(bytes)
        oCrypto.Dispose()

        Dim oBuilder As New System.Text.StringBuilder(KeyLength)

        For Each B As Byte In bytes
            ' Each byte is reduced modulo the length of arrChars, so any character of the set can
            ' be picked.
            oBuilder.Append(arrChars(B Mod arrChars.Length))
        Next

        ' Vráti kód.
        Return oBuilder.ToString
    End Function

#End Region

#Region "Hash"

    ''' <summary>Vráti hash na základe zadaného textu.</summary>
    ''' <param name="u_Value">Hodnota, na základe z ktorej sa získa Hash.</param>
    Public Function GetHashCode(ByVal u_Value As String) As Integer
        On Error Resume Next

        ' Nothing and "" get fixed values: Integer.MinValue and MinValue + 1 (&H80000001).
        If u_Value Is Nothing Then Return Integer.MinValue
        If u_Value = String.Empty Then Return &H80000001

        Dim charr() As Char = u_Value.ToCharArray
        Dim Length As Integer = u_Value.Length
        Dim I As Integer
        Dim retval As Integer = 0

        Do While (I < Length)
            Dim num As Integer = AscW(charr(I))
            ' Mod binds tighter than +, so each character adds ((position + 1) * code) Mod 31.
            ' Example: "AB" gives (1*65 Mod 31 = 3) + (2*66 Mod 31 = 8) = 11.
            retval = (retval + ((I + 1) * num) Mod 31)
            I += 1
        Loop

        ' Protection before empty Hash.
        If retval = Integer.MinValue Or retval = &H80000001 Then
            ' A computed hash equal to one of the two reserved values is shifted by 2, so it can
            ' never be mistaken for the result for Nothing or "".
            Return retval + 2

        Else
            ' Returning value.
            Return retval

        End If

    End Function

#End Region

#Region "VariableSymbols"

    ''' <summary>Získanie kolekcie, ktorá predstavuje zoznam symbolov.</summary>
    Public Function GetVariableSymbolMasks() As List(Of String)
        ' A new list is built on every call, so callers may change it freely. The order of Add is
        ' the order callers receive.
        On Error Resume Next

        ' Zoznam, ktorý sa vráti.
        Dim lo_ResultList As New List(Of String)

        ' Nastavenie masiek variabilného symbolu.
        lo_ResultList.Add("RRRRMMDD")
        lo_ResultList.Add("RRRRMMDD+1")
        lo_ResultList.Add("RRRRMMDD+2")
        lo_ResultList.Add("RRRRMM")
        lo_ResultList.Add("RRMM")
        lo_ResultList.Add("RRRRMM+1")
        lo_ResultList.Add("RRRRMM-1")
        lo_ResultList.Add("MMRRRR")
        lo_ResultList.Add("MMRR")
        lo_ResultList.Add("MM+1RR")
        lo_ResultList.Add("MM-1RRRR")
        lo_ResultList.Add("QRR")
        lo_ResultList.Add("Qrr")
        lo_ResultList.Add("Q+1RR")
        lo_ResultList.Add("Q-1RR")
        lo_ResultList.Add("rrrrmm")
        lo_ResultList.Add("rrrrmm+1")
        lo_ResultList.Add("mmrrrr")
        lo_ResultList.Add("mm+1rrrr")
        lo_ResultList.Add("DDmmrrrr")
        lo_ResultList.Add("DD+1mmrrrr")

        ' Vrátenie výsledku.
        Return lo_ResultList
    End Function

#End Region

#Region "Speciálne funcie spojené s reťazcami"

    ''' <summary>Metóda používaná na čistenie znakov z reťazcov. Vráti text bez diakritiky.</summary>
    ''' <param name="u_Text">Reťazec, ktorý má byť spracovaný.</param>
    ''' <returns>Upravený text.</returns>
    Public Function RemoveDiacriticals(ByVal u_Text As String) As String
        On Error Resume Next

        ' Predpokladaný výsledok je prázdny reťazec.
        Dim lo_Result As String = String.Empty

        ' Ak sa jedná o prázdny reťazec, vraciame prázdny reťazec.
        If u_Text = String.Empty Then Return lo_Result

        Dim builder As New System.Text.StringBuilder
        Dim PC As Char, Code As Char

        ' Prechádzame každé písmeno.
        For I As Integer = 1 To u_Text.Length
            ' Pôvodný znak.
            PC = Mid$(u_Text, I, 1)

            ' Výsledný znak.
            Code = PC

            ' Code &HA0 is turned into a plain space before the table below is applied.
            If Asc(PC) = &HA0 Then Code = " "

            ' Only the characters listed here are replaced; every other character passes through
            ' unchanged.
            Select Case PC
                Case "á"c
                    Code = "a"
                Case "Á"c
                    Code = "A"
                Case "ä"c
                    Code = "a"
                Case "Ä"c
                    Code = "A"
                Case "č"c
                    Code = "c"
                Case "Č"c
                    Code = "C"
                Case "ď"c
                    Code = "d"
                Case "Ď"c
                    Code = "D"
                Case "é"c
                    Code = "e"
                Case "É"c
                    Code = "E"
                Case "í"c
                    Code = "i"
                Case "Í"c
                    Code = "I"
                Case "ĺ"c, "ľ"c
                    Code = "l"
                Case "Ĺ"c, "Ľ"c
                    Code = "L"
                Case "ň"c
                    Code = "n"
                Case "Ň"c
                    Code = "N"
                Case "ó"c, "ô"c
                    Code = "o"
                Case "Ó"c, "Ô"c
                    Code = "O"
                Case "ŕ"c, "ř"c
                    Code = "r"
                Case "Ŕ"c, "Ř"c
                    Code = "R"
                Case "š"c
                    Code = "s"
                Case "Š"c
                    Code = "S"
                Case "ť"c
                    Code = "t"
                Case "Ť"c
                    Code = "T"
                Case "ú"c
                    Code = "u"
                Case "Ú"c
                    Code = "U"
                Case "ž"c
                    Code = "z"
                Case "Ž"c
                    Code = "Z"
                Case "ý"c
                    Code = "y"
                Case "Ý"c
                    Code = "Y"
            End Select

            ' Nastavíme hodnotu.
            builder.Append(Code)
        Next

        Return builder.ToString
    End Function

    ''' <summary>Metóda používaná na čistenie znakov z reťazcov. Vráti text bez diakritiky.</summary>
    ''' <param name="u_Text">Reťazec, ktorý má byť spracovaný.</param>
    ''' <returns>Upravený text.</returns>
    Public Function RemoveDiacriticalsEx(ByVal u_Text As String) As String
        On Error Resume Next

        ' Predpokladaný výsledok je prázdny reťazec.
        Dim lo_Result As String = String.Empty

        ' Ak sa jedná o prázdny reťazec, vraciame prázdny reťazec.
        If u_Text = String.Empty Then Return lo_Result

        ' Normalizácia textu.  
        u_Text = u_Text.Normalize(System.Text.NormalizationForm.FormD)

        Dim builder As New System.Text.StringBuilder
        ' Prechádzame každé písmeno.
        For I As Integer = 0 To u_Text.Length - 1

            ' After FormD decomposition the accent marks are separate NonSpacingMark characters,
            ' and dropping them leaves the base letters. Letters that do not decompose stay as
            ' they are, and the result is not recomposed.
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(u_Text(I)) <> Globalization.UnicodeCategory.NonSpacingMark Then
                builder.Append(u_Text(I))
            End If

        Next

        Return builder.ToString
    End Function

    ''' <summary>Odstráni zo vstupného reťazca všetky znaky, ktoré nie sú číselné.</summary>
    ''' <param name="u_Text">Spracovávaný textový reťazec.</param>
    ''' <returns>Vráti očistený textový reťazec od nepodporovaných znakov.</returns>
    Public Function RemoveNonNumerichChar(ByVal u_Text As String) As String
        On Error Resume Next

        ' Predpokladaný výsledok je prázdny reťazec.
        Dim lo_Result As String = String.Empty

        ' Ak sa jedná o prázdny reťazec, vraciame prázdny reťazec.
        If u_Text = String.Empty Then Return lo_Result

        u_Text = u_Text.Trim()

        Dim builder As New System.Text.StringBuilder

        Dim Code As String

        For I As Integer = 0 To u_Text.Length - 1
            Code = u_Text.Substring(I, 1)

            ' IsNumeric is applied to one character at a time, so only digits are kept. Signs,
            ' separators and spaces are all removed.
            If IsNumeric(Code) Then builder.Append(Code)
        Next

        Return builder.ToString
    End Function

    ''' <summary>Metóda odstráni medzery zo vstupného reťazca.</summary>
    Public Function RemoveWhiteSpaces(ByVal u_Text As String) As String
        On Error Resume Next

        ' Predpokladaný výsledok je prázdny reťazec.
        Dim lo_Result As String = String.Empty

        ' Ak sa jedná o prázdny reťazec, vraciame prázdny reťazec.
        If u_Text = String.Empty Then Return lo_Result
        u_Text = Replace(u_Text, " ", String.Empty)
        ' Only U+0020 spaces are removed. Tabs and line breaks stay.
        lo_Result = Trim$(u_Text)

        ' Vrátime očistenný text.
        Return lo_Result
    End Function

    ''' <summary>Odstránenie kontrolnych znakov zo stringu.</summary>
    ''' <param name="u_Text">Spracovávaný textový reťazec.</param>
    ''' <returns>Vráti očistený textový reťazec od kontrolných znakov.</returns>
    Public Function RemoveControlChars(ByVal u_Text As String) As String
        ' "" and Nothing both return Nothing, not "".
        On Error Resume Next

        ' Ak sa jedná o prázdny reťazec, vraciame prázdny reťazec.
        If u_Text = String.Empty Then Return Nothing

        Dim builder As New System.Text.StringBuilder
        Dim ch As Char
        Dim num As Integer

        For Each ch In u_Text.ToCharArray

            ' Every code below &H20 is removed, including tab, CR and LF. Above &H7E, only
            ' characters for which Char.IsControl is True are removed.
            num = AscW(ch)

            ' remove any control characters
            ' unicode control set
            If (num < &H20) Then
                ' eliminate
            ElseIf (num > &H7E) AndAlso Char.IsControl(ch) Then
                ' also eliminate
            Else
                builder.Append(ch)
            End If

        Next

        Return builder.ToString

    End Function


#End Region

#Region "Odstránenie nechcených znakov"

    Public Function RemoveInvalidChars(ByVal u_String As String, ByVal u_InvalidChar As String()) As String
        On Error Resume Next

        ' Passing Nothing as the replacement list makes ReplaceInvalidChars delete every listed
        ' string.
        Return ReplaceInvalidChars(u_String, u_InvalidChar, Nothing)

    End Function

    Public Function ReplaceInvalidChars(ByVal u_String As String, ByVal u_InvalidChar As String(), ByVal u_ReplaceChar As String()) As String
        On Error Resume Next

        If u_String = Nothing OrElse u_String = String.Empty Then Return String.Empty
        If u_InvalidChar Is Nothing OrElse u_InvalidChar.Length = 0 Then Return u_String

        If u_ReplaceChar IsNot Nothing Then
            If u_InvalidChar.Length <> u_ReplaceChar.Length Then
                ' The two lists must be the same length. On a mismatch, the message goes to
                ' [Throw] and the input is returned unchanged.
                [Throw]("Z reťazca '" & u_String & "' nie je možné odstrániť nepodporované znaky. Chybný počet znakov pre odstránenie a nahradenie.", 0)
                Return u_String
            End If
        End If

        Dim ReplaceString As String = u_String

        Dim I As Integer
        For I = 0 To u_InvalidChar.Length - 1

            If u_ReplaceChar Is Nothing Then
                ' Odstránenie znaku.
                If u_InvalidChar(I) = vbCrLf Then
                    ' A vbCrLf entry removes every CR and every LF, including ones that stand
                    ' alone, not just CRLF pairs.
                    ReplaceString = ReplaceString.Replace(vbLf, String.Empty)
                    ReplaceString = ReplaceString.Replace(vbCr, String.Empty)
                Else
                    ReplaceString = ReplaceString.Replace(u_InvalidChar(I), String.Empty)
                End If

            Else
                ' Nahradenie vadneho znaku správnym.
                If u_InvalidChar(I) = vbCrLf Then
                    ' With replacements, LFs are dropped and each CR is replaced. Example: "a" &
                    ' vbCrLf & "b" with {vbCrLf} → {" "} gives "a b".
                    ReplaceString = ReplaceString.Replace(vbLf, String.Empty)
                    ReplaceString = ReplaceString.Replace(vbCr, u_ReplaceChar(I))
                Else
                    ' Entries are applied one after another to the running result, so a later
                    ' entry can also change text inserted by an earlier one.
                    ReplaceString = ReplaceString.Replace(u_InvalidChar(I), u_ReplaceChar(I))
                End If
            End If

        Next

        Return ReplaceString

    End Function

    Public Function ReplaceByValidChars(ByVal u_String As String, ByVal u_ValidChar As String(), Optional u_ReplaceChar As String = "") As String
        On Error Resume Next

        Dim u_StringOrigin As String = u_String
        Dim NewString As String = ""

        If u_StringOrigin = Nothing OrElse u_StringOrigin = String.Empty Then Return String.Empty
        If u_ValidChar Is Nothing OrElse u_ValidChar.Length = 0 Then Return u_StringOrigin

        Dim listValidChars As New List(Of String)
        listValidChars.InsertRange(0, u_ValidChar)


        Dim I As Integer
        Dim singleChar As String
        For I = 0 To u_StringOrigin.Length - 1
            singleChar = u_StringOrigin.Substring(I, 1)
            ' This is a whitelist: the test is List.Contains, an exact and case-sensitive match.
            ' Example: "a-b!" with {"a","b","-"} and "_" gives "a-b_".
            If listValidChars.Contains(singleChar) Then
                NewString = NewString & singleChar
            Else
                ' An empty or whitespace-only replacement drops rejected characters, so a space
                ' can never be used as the replacement.
                If Not String.IsNullOrWhiteSpace(u_ReplaceChar) Then
                    NewString = NewString & u_ReplaceChar
                End If
            End If
        Next


        Return NewString

    End Function

    Public Function ReplaceByValidChars(ByVal u_String As String, ByVal u_ValidChar As Char(), Optional u_ReplaceChar As String = "") As String
        On Error Resume Next

        If u_ValidChar Is Nothing OrElse u_ValidChar.Length = 0 Then Return u_String

        Dim u_tmp(0 To u_ValidChar.Length - 1) As String

        Dim I As Integer

        For I = 0 To u_ValidChar.Length - 1
            ' Each Char becomes a one-character string so that the String overload can do the
            ' work.
            u_tmp(I) = CStr(u_ValidChar(I))
        Next

        Return ReplaceByValidChars(u_String, u_tmp, u_ReplaceChar)

    End Function

#End Region

#Region "Pridanie medzier za, alebo pred."

    Public Function InsertSpace(ByVal u_String As String, ByVal u_Lenght As Integer, Optional ByVal u_InsertRight As Boolean = True, Optional ByVal u_UseChar As String = " ") As String
        ' Funkcia zarovnáva zadaný text o zadaný počet znakov a to zľava/sprava na zadanú dĺžku.
        On Error Resume Next
        ' Ak je reťazec prázdny, vraciame prázdny reťazec.
        If u_String Is Nothing Then Return String.Empty
        ' Ak je reťazec vkladania nastavený ako prázdny, tak sa nastaví predvolený reťazec.
        If String.IsNullOrEmpty(u_UseChar) OrElse u_UseChar.Length = 0 Then u_UseChar = " "
        ' Only the first character of u_UseChar is used for padding.
        If u_UseChar.Length > 1 Then u_UseChar = u_UseChar.Substring(0, 1)
        ' Ak je text väčší ako požadovaná dĺžka, tak sa vráti substring. začiatok reťazca po požadovanú dĺžku zadávaných znakov.
        If u_String.Length >= u_Lenght Then Return If(u_Lenght > 0, u_String.Substring(0, u_Lenght), "")
        Dim lo_UseSpaceVariable As String
        ' The result is exactly u_Lenght characters: longer text is cut, and a length of zero or
        ' less gives "". Example: "ab", 5, left, "0" gives "000ab".
        Dim J As Integer = u_Lenght - Len(u_String)
        lo_UseSpaceVariable = New String(u_UseChar, J)

        If u_InsertRight Then
            InsertSpace = u_String & lo_UseSpaceVariable
        Else
            InsertSpace = lo_UseSpaceVariable & u_String
        End If

    End Function

#End Region

#Region "Existujúce Texty"

    Public Function GetLongestText(ByVal u_Texts() As String) As String

        ' Text je predpokladaný ako prvý v poradí.
        On Error Resume Next

        Dim lo_Text As String
        Dim lo_Longest As String = Nothing
        For Each lo_Text In u_Texts
            ' An empty entry never replaces a value once lo_Longest is set. Among equal lengths
            ' the first one wins, because the test uses a strict ">". Example: {"", "ab", "xyz",
            ' "abc"} gives "xyz".
            If lo_Text <> String.Empty And lo_Longest <> String.Empty Then
                If lo_Text.Length > lo_Longest.Length Then
                    ' New Value.
                    lo_Longest = lo_Text
                End If
            ElseIf lo_Longest = String.Empty Then
                lo_Longest = lo_Text
            End If
        Next

        Return lo_Longest

    End Function

#End Region

#Region "Zmeny v texte"

    ''' <summary>
    ''' Only the first character is uppercased; the rest is left as it is. Nothing and "" are
    ''' returned unchanged.
    ''' </summary>
    Public Function UpperFirstChar(ByVal u_Text As String) As String
        On Error Resume Next

        ' Predpokladajuci vystupny text.
        Dim lo_Text As String = u_Text

        ' Ak je text inicializovaný, tak začneme upravovať. Ináč vraciame prázdny reťazec.
        If u_Text = String.Empty Then Return lo_Text

        ' Textová premenná.
        Dim lo_Char As Char = CChar(Left$(u_Text, 1))

        ' Text upravený.
        lo_Text = Char.ToUpper(lo_Char) & Right$(u_Text, Len(u_Text) - 1)

        ' Vrátenie výsledku.
        Return lo_Text
    End Function

    ''' <summary>Metóda vloží do vstupného reťazca hodnotu.</summary>
    ''' <param name="u_Value">Pôvodná hodnota, keď sa bude chcieť pridať nová.</param>
    ''' <param name="u_Value_Add">Hodnota, ktorá sa má pridať.</param>
    ''' <param name="u_Separator">Oddelovač, ktorý sa má použiť.</param>
    ''' <param name="u_IgnoreIfExists">V prípade, že je nastavená hodnota na True, tak sa do reťazca nepridá nová hodnota v prípade, že už existuje pôvodná hodnota s touto hodnotou.</param>
    <DebuggerStepThrough()>
    Public Function StringApendValue(ByVal u_Value As String, ByVal u_Value_Add As String, ByVal u_Separator As String, ByVal u_IgnoreIfExists As Boolean) As String
        ' The separator is not added twice when u_Value already ends with it. If u_Value is
        ' exactly the separator, the separator is still added again, because the length test is a
        ' strict ">".
        On Error Resume Next

        Dim value As String = String.Empty

        ' Ak sa jedná o prázdny reťazec, vraciame hodnotu Value_Add.
        If u_Value = String.Empty Then Return u_Value_Add
        ' Ak je prázdna hodnota, vrátime pôvodnú hodnotu.
        If u_Value_Add = String.Empty Then Return u_Value

        ' The existence test is a substring search, so "ab" already blocks adding "b".
        If u_IgnoreIfExists Then
            ' Ak chceme, aby sa hodnota neukladala, len ak už existuje, musíme testovať existenciu.
            If u_Value.IndexOf(u_Value_Add) >= 0 Then Return u_Value
        End If

        ' Zistíme, či je to posledný znak.
        If (u_Value.Length - u_Separator.Length > 0) AndAlso (u_Value.Substring(u_Value.Length - u_Separator.Length) = u_Separator) Then

            ' Overene, ze prave pridavana hodnota je naposledy v string
            value = u_Value & u_Value_Add
        Else
            ' Nie, nie je to posledný znak.
            value = u_Value & u_Separator & u_Value_Add
        End If

        Return value
    End Function

#End Region

#Region "Odstránenie nevhodných znakov a štúpenie textu"

    Public Function RemoveInvalidCharacters_BeforeAndAfterText(ByVal u_Text As String) As String
        On Error Resume Next

        Dim lo_Result As String = ""

        ' Ak je prázdny reťazec, vraciame prázdnu hodnotu.
        If String.IsNullOrEmpty(u_Text) OrElse u_Text.Trim().Length = 0 Then Return String.Empty

        ' RegEx.
        Dim lo_RegEx As System.Text.RegularExpressions.Regex = Nothing
        Dim lo_RegExOption As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
                                                                             System.Text.RegularExpressions.RegexOptions.Multiline Or _
                                                                             System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace

        ' Odstránenie prebytocných pred koncom a zaciatkom riadka.
        lo_RegEx = New System.Text.RegularExpressions.Regex("^(\r\n|\n|\r)", lo_RegExOption)
        ' Multiline makes '^' match at every line start, so each empty line loses its line break.
        ' Example: "a" & vbLf & vbLf & vbLf & "b" gives "a" & vbLf & "b". The whole text is
        ' trimmed afterwards.
        lo_Result = lo_RegEx.Replace(u_Text, "")

        ' Ak je prázdny reťazec, vraciame prázdnu hodnotu.
        If String.IsNullOrEmpty(lo_Result) OrElse lo_Result.Trim().Length = 0 Then Return String.Empty

        ' Odstránime medzery pred a aj po texte.
        lo_Result = lo_Result.Trim

        ' Vyčistenie pomocnych premenných.
        lo_RegEx = Nothing

        ' Vrátíme text.
        Return lo_Result
    End Function

    Public Function WordWrap(u_Text As String, u_RowMaxLenght As Integer, ByVal u_WrapValue As String) As List(Of String)
        On Error Resume Next

        Dim I As Integer
        Dim lo_ResultList As New List(Of String)

        ' Ak je maximálny počet znakov 0, tak neviem prečo by sme mali rozkúskovávať na nulovú dĺžku.
        If u_RowMaxLenght = 0 Then
            [Throw]("Textovú hodnotu nie je možné rozdeliť, nie je zadaný maximálny počet znakov v jednom riadku.", 0)
            Return Nothing
        End If

        ' Textový reťazec, ktorý sa viaže k zadanej hodnote musí byť zadaný.
        If u_WrapValue = String.Empty Then
            [Throw]("Textovú hodnotu nie je možné rozdeliť, nie je zadaný oddeľovač riadkov.", 0)
            Return Nothing
        End If

        ' Ak je hodnota prázdna, tak končíme.
        If u_WrapValue = String.Empty Then Return lo_ResultList

        ' Example: "aaa bbb ccc" with limit 5 and " " gives {"aaa","bbb","ccc"}.
        If u_Text.Length <= u_RowMaxLenght Then
            ' Add the whole message if it is less than the max length.  
            lo_ResultList.Add(u_Text)

        Else

            ' Loop through the entire length of the message to be sent.  
            I = 0
            Do While I < u_Text.Length

                ' Each chunk takes up to the limit plus the length of the wrap string, so a
                ' separator just past the limit can still be found.
                Dim lo_Value As String = u_Text.Substring(I, Math.Min(u_RowMaxLenght + u_WrapValue.Length, u_Text.Length - I))

                Dim endIndex As Integer = 0

                ' If Size of the Chunk > max num of chars or End of the Message  
                ' Get Chunk size minus the white space.  
                If lo_Value.Length > u_RowMaxLenght Then

                    ' The row breaks at the last separator in the chunk. If none is found, or it
                    ' sits at index 0 or 1, a hard cut is made at the limit. Only the first
                    ' character of u_WrapValue is trimmed from both ends of each row.
                    endIndex = lo_Value.LastIndexOf(u_WrapValue)

                    ' Ak sa index nenašiel. Obmedzenie počtom znakov.
                    If endIndex <= 1 Then
                        ' Max Rozmer
                        endIndex = u_RowMaxLenght
                    End If

                Else

                    ' Add Message which length is less than a line.  
                    endIndex = lo_Value.Length

                End If

                ' Toto vypíše ako samostatný riadok do zoznamu.  
                lo_ResultList.Add(u_Text.Substring(I, endIndex).Trim(CChar(u_WrapValue)))

                ' The next I should start after the end of last one.  
                I += endIndex

            Loop

        End If

        ' Vrátime nový zoznam.
        Return lo_ResultList
    End Function

#End Region

#Region "Text vhodný pre WEB, pre adresár"

    ''' <summary>Funkcia, ktorá testuje IP-adresu vo formáte IPv4, prípadne s portom.</summary>
    ''' <param name="u_IPAddress">Adresa, ktorá sa testuje.</param>
    ''' <returns>Predstavuje hodnotu, či sa jedná o adresu v tvare [255.255.255.255].
    ''' Neobmedzuje hodnoty zdola a zhora, kontroluje iba počet číslic a bodky.
    ''' </returns>
    Public Function IsIPAddress(ByVal u_IPAddress As String) As Boolean
        On Error Resume Next

        Dim lo_Value As String = Trim(u_IPAddress)

        ' Only the start of the text is checked, and each part may have zero to three digits.
        ' Anything after the dotted part, with or without a port, does not affect the result.
        Dim lo_RegExList() As String = {"^([\d]{0,3}\.[\d]{0,3}\.[\d]{0,3}\.[\d]{0,3})([:]*[\d]*)"}

        Dim lo_Match As System.Text.RegularExpressions.Match = Nothing
        lo_Match = RegEx_Get_Match(lo_Value, lo_RegExList)

        ' Test Match.
        If lo_Match Is Nothing OrElse Not lo_Match.Success OrElse lo_Match.Length = 0 Then
            Return False
        End If

        ' Všetko OK.
        Return True
    End Function

#End Region

#Region "Emailové adresy"

    ''' <summary>Overenie platnosti emailovej adresy.</summary>
    ''' <remarks>
    ''' Vráti true ak sa jedná o platnú email adresu, false ak sa jedná  
    ''' o neplatnú e-mailovú adresu.
    ''' </remarks>
    Public Function IsEmail(ByVal u_CheckEmail As String) As Boolean
        On Error Resume Next

        Dim wValue As Boolean = True
        Dim W1, W2 As Integer

        ' Prikaz Trim odstrani pripadne nasledne medzery.
        Dim lo_Email As String = Trim(u_CheckEmail)
        W1 = InStr(1, lo_Email, "@")

        ' Pokial sa nenachadza @ , alebo sa nachadza na zaciatku
        ' Alebo za nim v reťazci nie je bodka,  
        ' tak mailová adresa neexistuje.  
        If Not (W1 > 1 And InStrRev(lo_Email, ".") > W1 + 1) Then

            wValue = False
            Return wValue
        End If

        ' Ak sa nalezne nasledny @ (alebo viac ako 1)  
        ' tak ide o neplatnu adresu.  
        W2 = InStr(W1 + 1, lo_Email, "@")

        If W2 > W1 Then

            wValue = False
            Return wValue
        End If

        ' Pokial bodka nasleduje bezprostredne za @ potom adresa neexistuje (chybny format).  
        If Mid$(lo_Email, W1 + 1, 1) = "." Then

            wValue = False
            Return wValue
        End If

        ' Pokial je v poslednych dvoch znakoch mailu bodka,  
        ' potom hovorime ze ide o nepodporovanu poziciu bodky  
        ' takze ide o chybnu adresu.
        If InStr(1, Right$(lo_Email, 2), ".") > 0 Then
            wValue = False

        End If

        ' Navrat vysledku.
        Return wValue
    End Function

#End Region

#Region "Fonty"

    ''' <summary>Test, či je Font nainštalovaný.</summary>
    Public Function IsFontInstalled(ByVal u_FontName As String) As Boolean
        On Error Resume Next

        ' When a family name is unknown, System.Drawing substitutes a fallback font, so the
        ' requested name is compared with the name actually created. The comparison ignores case.
        Using fontvec As New System.Drawing.Font(u_FontName, 8)

            If String.Compare(u_FontName, fontvec.Name, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Return True
            End If

            Return False
        End Using
    End Function

#End Region

End Module
End Namespace
