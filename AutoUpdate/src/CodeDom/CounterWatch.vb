' Tracks the outcome of a batch run: elapsed time, counters for errors, warnings, informations,
' successes, ignored records and progress, plus a list of described entries that can be rendered
' as plain text or HTML. Callers usually set TotalRecords, call Start, report each record through
' the Add and Increase methods, then call Stop and read TimeToString, ProgressPercento and the
' Get*Description methods. Counters and the entry list are separate state: every Add call changes
' a counter, but an entry is stored only when a non-empty description is given. IncreaseAll merges
' another instance into this one. Most methods run under On Error Resume Next, so a failing
' statement is skipped and the method carries on.
Option Explicit On
Option Infer Off
Namespace CodeDom
''' <summary>
''' Stopwatch for progression, errors, ... measure
''' </summary>
Public Class CounterWatch : Implements IDisposable
    ''' <summary>
    ''' Live timer between Start and Stop; Stop sets it back to Nothing, so TimeToString reads it
    ''' only while a measurement is running.
    ''' </summary>
    Private lc_Stopwatch As System.Diagnostics.Stopwatch
    ''' <summary>
    ''' Elapsed milliseconds captured by Stop; Start resets it to zero, and TimeToString treats zero
    ''' as "still running, read the live stopwatch".
    ''' </summary>
    Private lc_Stopwatch_ElapsedMilliseconds As Long
    ''' <summary>
    ''' Ordered entries in insertion order; every Get*Description method walks this list from first
    ''' to last and filters by entry type.
    ''' </summary>
    Private prp_CounterWatchItemList As Collections.Generic.List(Of cls_CounterWatchItem)
    ''' <summary>
    ''' Expected record count, used only as the denominator of ProgressPercento and as a target that
    ''' IncreaseAll can raise.
    ''' </summary>
    Private prp_TotalRecords As Long
    ''' <summary>
    ''' Counters kept apart from the entry list: adding an entry with an empty description still
    ''' moves the matching counter, so a counter can be larger than the number of stored entries of
    ''' that type.
    ''' </summary>
    Private prp_Informations, prp_Errors, prp_Warnings, prp_Ignore, prp_Successfully, prp_Progress As Long
    ''' <summary>
    ''' Set by Dispose(Boolean) so the list is cleared and released only on the first call.
    ''' </summary>
    Private disposedValue As Boolean
    ''' <summary>
    ''' Returns the live list, not a copy, so callers that add or remove items change what the
    ''' description methods later render.
    ''' </summary>
    Public ReadOnly Property CounterWatchItemList() As Collections.Generic.List(Of cls_CounterWatchItem)
        Get
            Return Me.prp_CounterWatchItemList
        End Get
    End Property
    ''' <summary>
    ''' Assigning a total starts a new run: progress is reset to zero, so set this before calling
    ''' IncreaseProgress, or earlier progress is lost.
    ''' </summary>
    Public Property TotalRecords() As Long
        Get
            Return Me.prp_TotalRecords
        End Get
        Set(ByVal value As Long)
            Me.prp_TotalRecords = value
            Me.prp_Progress = 0
        End Set
    End Property
    Public ReadOnly Property Informations() As Long
        Get
            Return prp_Informations
        End Get
    End Property
    Public ReadOnly Property Errors() As Long
        Get
            Return prp_Errors
        End Get
    End Property
    Public ReadOnly Property Warnings() As Long
        Get
            Return prp_Warnings
        End Get
    End Property
    ''' <summary>
    ''' Sum computed on each read; it is not stored and cannot get out of step with the two
    ''' counters.
    ''' </summary>
    Public ReadOnly Property ErrorsAndWarnings() As Long
        Get
            Return prp_Errors + prp_Warnings
        End Get
    End Property
    Public ReadOnly Property Ignore() As Long
        Get
            Return prp_Ignore
        End Get
    End Property
    Public ReadOnly Property Successfully() As Long
        Get
            Return prp_Successfully
        End Get
    End Property
    Public ReadOnly Property Progress() As Long
        Get
            Return prp_Progress
        End Get
    End Property
    ''' <summary>
    ''' Percentage of Progress over TotalRecords, rounded to two decimals and capped at 100. For
    ''' example, Progress 3 of 8 gives 37.5, Progress 1 of 3 gives 33.33, and Progress 12 of 10
    ''' gives 100.
    ''' </summary>
    Public ReadOnly Property ProgressPercento() As Decimal
        Get
            On Error Resume Next
            ' A zero total returns 0 before the division, so no division by zero can happen below.
            If Me.TotalRecords = 0 Then Return 0
            If Me.Progress = 0 Then Return 0
            ' Progress may run past the total, because IncreaseProgress has no upper bound; the
            ' result is capped at 100 here rather than returning a larger figure.
            If Me.Progress > Me.TotalRecords Then Return 100
            ' VB "/" divides in floating point, so the ratio keeps its fraction before CDec and
            ' Math.Round trim it to two decimal places.
            Return Math.Round(CDec(Me.Progress / Me.TotalRecords * 100), 2)
        End Get
    End Property
    ''' <summary>
    ''' Creates the entry list at once so the Add methods can append without a null check; the timer
    ''' is not started here and needs an explicit Start.
    ''' </summary>
    Public Sub New()
        Me.prp_CounterWatchItemList = Nothing
        Me.prp_CounterWatchItemList = New Collections.Generic.List(Of cls_CounterWatchItem)
    End Sub
    ''' <summary>
    ''' Start time measure
    ''' </summary>
    Public Sub Start()
        ' Restarts timing from zero: any running stopwatch is stopped and dropped, and the saved
        ' elapsed value is cleared so TimeToString reads the new live stopwatch.
        On Error Resume Next
        If Me.lc_Stopwatch IsNot Nothing Then
            Me.lc_Stopwatch.Stop()
            Me.lc_Stopwatch = Nothing
        End If
        Me.lc_Stopwatch_ElapsedMilliseconds = 0
        Me.lc_Stopwatch = New System.Diagnostics.Stopwatch
        Me.lc_Stopwatch.Start()
    End Sub
    ''' <summary>
    ''' Freezes the measurement: the elapsed time is read before stopping, then kept in
    ''' lc_Stopwatch_ElapsedMilliseconds for later TimeToString calls.
    ''' </summary>
    Public Sub [Stop]()
        On Error Resume Next
        If Me.lc_Stopwatch IsNot Nothing Then
            Me.lc_Stopwatch_ElapsedMilliseconds = Me.lc_Stopwatch.ElapsedMilliseconds
            Me.lc_Stopwatch.Stop()
            Me.lc_Stopwatch = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Formats elapsed time in one of four ranges, picked by the size of the millisecond value:
    ''' plain milliseconds, whole seconds, minutes:seconds, or hours:minutes:seconds.
    ''' </summary>
    Public Function TimeToString() As String
        On Error Resume Next
        Dim _Milliseconds As Long
        ' A saved value of zero means Stop has not run since Start, so the running stopwatch
        ' supplies the current elapsed time instead.
        If Me.lc_Stopwatch_ElapsedMilliseconds = 0 Then
            _Milliseconds = Me.lc_Stopwatch.ElapsedMilliseconds
        Else
            _Milliseconds = Me.lc_Stopwatch_ElapsedMilliseconds
        End If
        '8.42 » 8ms
        If _Milliseconds < 1000 Then
            TimeToString = CStr(_Milliseconds) & " ms"
            Exit Function
        End If
        '1.42 » 1s
        If _Milliseconds < 60000 Then
            ' Int drops the fraction, so 8420 ms gives "8 s" and 59999 ms gives "59 s".
            TimeToString = CStr(Int(_Milliseconds / 1000)) & " s"
            Exit Function
        End If
        '10:40
        Dim _Date As Date
        ' Below one hour the value is added to the default Date (midnight of the base date) and
        ' only minutes and seconds are printed; 640000 ms becomes "10:40".
        If _Milliseconds < 3600000 Then
            _Date = _Date.AddMilliseconds(_Milliseconds)
            TimeToString = _Date.ToString("mm:ss")
            Exit Function
        End If
        'h10:40:00
        Dim _DateNH As Date
        ' From one hour up, the 24-hour clock part of the date is printed, so 5400000 ms gives
        ' "01:30:00"; only the time of day is formatted, so 90000000 ms (25 hours) also gives
        ' "01:00:00".
        _DateNH = _DateNH.AddMilliseconds(_Milliseconds)
        TimeToString = _DateNH.ToString("HH:mm:ss")
    End Function
    ''' <summary>
    ''' Counts one error and, when the text is not empty, stores it as an Error entry with its
    ''' number and level. With u_IgnoreIfExists the call does nothing at all, neither counting nor
    ''' storing, if any entry of any type already has the same description and error number.
    ''' </summary>
    Public Sub AddError(ByVal u_ErrorDescription As String, Optional ByVal u_ErrorNumber As Long = Nothing, Optional ByVal u_IgnoreIfExists As Boolean = Nothing, Optional ByVal u_ImportantLevel As Integer = Nothing)
        On Error Resume Next
        ' The duplicate scan is linear over the whole list and compares description and number
        ' only, so a matching warning or information entry also blocks the error.
        If u_IgnoreIfExists Then
            For _Index As Integer = 0 To Me.CounterWatchItemList.Count - 1
                If Me.CounterWatchItemList.Item(_Index).Description = u_ErrorDescription And Me.CounterWatchItemList.Item(_Index).ErrorNumber = u_ErrorNumber Then Exit Sub
            Next
        End If
        ' The counter moves even when the description is empty; only the entry is skipped below.
        Me.prp_Errors += 1
        If u_ErrorDescription <> String.Empty Then
            Dim _CounterWatchItem As New cls_CounterWatchItem
            _CounterWatchItem.ErrorNumber = u_ErrorNumber
            _CounterWatchItem.Type = cls_CounterWatchItem.enm_CounterWatchItemType.Error
            _CounterWatchItem.Description = u_ErrorDescription
            _CounterWatchItem.ImportantLevel = u_ImportantLevel
            Me.CounterWatchItemList.Add(_CounterWatchItem)
        End If
    End Sub
    ''' <summary>
    ''' HTML form of AddError: always counts one error and stores the HTML text as an entry when it
    ''' is present and has a non-zero Length. It has no duplicate check.
    ''' </summary>
    Public Sub AddError(ByVal u_ErrorHtmlDescription As strings.HTMLText, Optional ByVal u_ErrorNumber As Long = Nothing, Optional ByVal u_ImportantLevel As Integer = Nothing)
        On Error Resume Next
        Me.prp_Errors += 1
        ' AndAlso stops before Length is read on a Nothing argument; a non-zero Length converts to
        ' True.
        If u_ErrorHtmlDescription IsNot Nothing AndAlso u_ErrorHtmlDescription.Length Then
            Dim _CounterWatchItem As New cls_CounterWatchItem
            _CounterWatchItem.ErrorNumber = u_ErrorNumber
            _CounterWatchItem.Type = cls_CounterWatchItem.enm_CounterWatchItemType.Error
            _CounterWatchItem.HtmlDescription = u_ErrorHtmlDescription
            _CounterWatchItem.ImportantLevel = u_ImportantLevel
            Me.CounterWatchItemList.Add(_CounterWatchItem)
        End If
    End Sub
    ''' <summary>
    ''' Add one or more errors in one call
    ''' with html and plain text version.
    ''' </summary>
    ''' <param name="u_ErrorsCount">
    ''' Count of errors.
    ''' </param>
    ''' <param name="u_ErrorsHtmlDescription">
    ''' Html version of errors.
    ''' </param>
    ''' <param name="u_ErrorsDescription">
    ''' Flat text version of errors.
    ''' </param>
    ''' <param name="u_ImportantLevel">
    ''' Zero is normal.
    ''' </param>
    Public Sub AddErrors(ByVal u_ErrorsCount As Long, ByVal u_ErrorsHtmlDescription As strings.HTMLText, Optional ByVal u_ErrorsDescription As String = Nothing, Optional ByVal u_ImportantLevel As Integer = Nothing)
        On Error Resume Next
        ' The counter grows by the given count, which may be more than one, while at most one
        ' entry is stored for the whole group.
        Me.prp_Errors += u_ErrorsCount
        ' AndAlso binds tighter than Or, so an entry is stored when the HTML text is present and
        ' non-empty, or when the plain text is non-empty; the entry then carries both versions as
        ' given.
        If u_ErrorsHtmlDescription IsNot Nothing AndAlso u_ErrorsHtmlDescription.Length Or u_ErrorsDescription <> String.Empty Then
            Dim _CounterWatchItem As New cls_CounterWatchItem
            _CounterWatchItem.Type = cls_CounterWatchItem.enm_CounterWatchItemType.Error
            _CounterWatchItem.HtmlDescription = u_ErrorsHtmlDescription
            _CounterWatchItem.Description = u_ErrorsDescription
            _CounterWatchItem.ImportantLevel = u_ImportantLevel
            Me.CounterWatchItemList.Add(_CounterWatchItem)
        End If
    End Sub
    ''' <summary>
    ''' Add one or more errors in one call with text version
    ''' </summary>
    ''' <param name="u_ErrorsCount">Total errors</param>
    ''' <param name="u_ErrorsDescription">Text explanation of these errors</param>
    ''' <param name="u_ErrorNumber">Error number, if any</param>
    ''' <param name="u_IgnoreIfExists">Ignore if already added</param>
    ''' <param name="u_ImportantLevel">Zero is normal</param>
    Public Sub AddErrors(ByVal u_ErrorsCount As Long, ByVal u_ErrorsDescription As String, Optional ByVal u_ErrorNumber As Long = Nothing, Optional ByVal u_IgnoreIfExists As Boolean = Nothing, Optional ByVal u_ImportantLevel As Integer = Nothing)
        On Error Resume Next
        ' Same duplicate rule as AddError: a match on description and error number, against
        ' entries of any type, skips both the counter and the entry.
        If u_IgnoreIfExists Then
            For _Index As Integer = 0 To Me.CounterWatchItemList.Count - 1
                If Me.CounterWatchItemList.Item(_Index).Description = u_ErrorsDescription And Me.CounterWatchItemList.Item(_Index).ErrorNumber = u_ErrorNumber Then Exit Sub
            Next
        End If
        ' Adds the full count even though only one entry is stored, so ErrorsAndWarnings can
        ' exceed the number of listed lines.
        Me.prp_Errors += u_ErrorsCount
        If u_ErrorsDescription <> String.Empty Then
            Dim _CounterWatchItem As New cls_CounterWatchItem
            _CounterWatchItem.ErrorNumber = u_ErrorNumber
            _CounterWatchItem.ImportantLevel = u_ImportantLevel
            _CounterWatchItem.Type = cls_CounterWatchItem.enm_CounterWatchItemType.Error
            _CounterWatchItem.Description = u_ErrorsDescription
            Me.CounterWatchItemList.Add(_CounterWatchItem)
        End If
    End Sub

    ''' <summary>
    ''' Warning form of the single AddError: counts one warning, applies the same optional duplicate
    ''' check, and stores a Warning entry only for a non-empty description.
    ''' </summary>
    Public Sub AddWarning(ByVal u_WarningDescription As String, Optional ByVal u_ErrorNumber As Long = Nothing, Optional ByVal u_IgnoreIfExists As Boolean = Nothing, Optional ByVal u_ImportantLevel As Integer = Nothing)
        On Error Resume Next
        If u_IgnoreIfExists Then
            For _Index As Integer = 0 To Me.CounterWatchItemList.Count - 1
                If Me.CounterWatchItemList.Item(_Index).Description = u_WarningDescription And Me.CounterWatchItemList.Item(_Index).ErrorNumber = u_ErrorNumber Then Exit Sub
            Next
        End If
        Me.prp_Warnings += 1
        If u_WarningDescription <> String.Empty Then
            Dim _CounterWatchItem As New cls_CounterWatchItem
            _CounterWatchItem.ErrorNumber = u_ErrorNumber
            _CounterWatchItem.Type = cls_CounterWatchItem.enm_CounterWatchItemType.Warning
            _CounterWatchItem.Description = u_WarningDescription
            _CounterWatchItem.ImportantLevel = u_ImportantLevel
            Me.CounterWatchItemList.Add(_CounterWatchItem)
        End If
    End Sub
    ''' <summary>
    ''' HTML warning: counts one and stores the HTML entry when it has content, without a duplicate
    ''' check.
    ''' </summary>
    Public Sub AddWarning(ByVal u_WarningHtmlDescription As strings.HTMLText, Optional ByVal u_ErrorNumber As Long = Nothing, Optional ByVal u_ImportantLevel As Integer = Nothing)
        On Error Resume Next
        Me.prp_Warnings += 1
        If u_WarningHtmlDescription IsNot Nothing AndAlso u_WarningHtmlDescription.Length Then
            Dim _CounterWatchItem As New cls_CounterWatchItem
            _CounterWatchItem.ErrorNumber = u_ErrorNumber
            _CounterWatchItem.Type = cls_CounterWatchItem.enm_CounterWatchItemType.Warning
            _CounterWatchItem.HtmlDescription = u_WarningHtmlDescription
            _CounterWatchItem.ImportantLevel = u_ImportantLevel
            Me.CounterWatchItemList.Add(_CounterWatchItem)
        End If
    End Sub
    ''' <summary>
    ''' Add one or more warnings in one call
    ''' with html and plain text version.
    ''' </summary>
    ''' <param name="u_WarningsCount">
    ''' Count of warnings.
    ''' </param>
    ''' <param name="u_WarningsHtmlDescription">
    ''' Html version of warnings.
    ''' </param>
    ''' <param name="u_WarningsDescription">
    ''' Flat text version of warnings.
    ''' </param>
    ''' <param name="u_ImportantLevel">
    ''' Zero is normal.
    ''' </param>
    Public Sub AddWarnings(ByVal u_WarningsCount As Long, ByVal u_WarningsHtmlDescription As strings.HTMLText, Optional ByVal u_WarningsDescription As String = Nothing, Optional ByVal u_ImportantLevel As Integer = Nothing)
        On Error Resume Next
        ' Adds the whole group count; a single Warning entry holding both text forms is stored
        ' when either form has content.
        Me.prp_Warnings += u_WarningsCount
        If u_WarningsHtmlDescription IsNot Nothing AndAlso u_WarningsHtmlDescription.Length Or u_WarningsDescription <> String.Empty Then
            Dim _CounterWatchItem As New cls_CounterWatchItem
            _CounterWatchItem.Type = cls_CounterWatchItem.enm_CounterWatchItemType.Warning
            _CounterWatchItem.HtmlDescription = u_WarningsHtmlDescription
            _CounterWatchItem.Description = u_WarningsDescription
            _CounterWatchItem.ImportantLevel = u_ImportantLevel
            Me.CounterWatchItemList.Add(_CounterWatchItem)
        End If
    End Sub
    ''' <summary>
    ''' Counts one information and stores a plain-text Information entry only when the text is not
    ''' Nothing and not empty. Entries added here get no error number or level.
    ''' </summary>
    Public Sub AddInformation(ByVal u_InfoText As String)
        On Error Resume Next
        Me.prp_Informations += 1
        If u_InfoText IsNot Nothing AndAlso u_InfoText.Length Then
            Dim _CounterWatchItem As New cls_CounterWatchItem
            _CounterWatchItem.Type = cls_CounterWatchItem.enm_CounterWatchItemType.Information
            _CounterWatchItem.Description = u_InfoText
            Me.CounterWatchItemList.Add(_CounterWatchItem)
        End If
    End Sub
    ''' <summary>
    ''' HTML variant of AddInformation with the same rule: always count, store only non-empty
    ''' content.
    ''' </summary>
    Public Sub AddInformation(ByVal u_InfoHtmlDescription As strings.HTMLText)
        On Error Resume Next
        Me.prp_Informations += 1
        If u_InfoHtmlDescription IsNot Nothing AndAlso u_InfoHtmlDescription.Length Then
            Dim _CounterWatchItem As New cls_CounterWatchItem
            _CounterWatchItem.Type = cls_CounterWatchItem.enm_CounterWatchItemType.Information
            _CounterWatchItem.HtmlDescription = u_InfoHtmlDescription
            Me.CounterWatchItemList.Add(_CounterWatchItem)
        End If
    End Sub
    ''' <summary>
    ''' Add one or more Informations in one call
    ''' with html and plain text version.
    ''' </summary>
    ''' <param name="u_InformationsCount">
    ''' Count of Informations.
    ''' </param>
    ''' <param name="u_InformationsHtmlDescription">
    ''' Html version of Informations.
    ''' </param>
    ''' <param name="u_InformationsDescription">
    ''' Flat text version of Informations.
    ''' </param>
    Public Sub AddInformations(ByVal u_InformationsCount As Long, ByVal u_InformationsHtmlDescription As strings.HTMLText, Optional ByVal u_InformationsDescription As String = Nothing)
        On Error Resume Next
        ' The group count is added first; the combined entry below is stored under the same
        ' either-form-non-empty rule as AddErrors.
        Me.prp_Informations += u_InformationsCount
        If u_InformationsHtmlDescription IsNot Nothing AndAlso u_InformationsHtmlDescription.Length Or u_InformationsDescription <> String.Empty Then
            Dim _CounterWatchItem As New cls_CounterWatchItem
            _CounterWatchItem.Type = cls_CounterWatchItem.enm_CounterWatchItemType.Information
            _CounterWatchItem.HtmlDescription = u_InformationsHtmlDescription
            _CounterWatchItem.Description = u_InformationsDescription
            Me.CounterWatchItemList.Add(_CounterWatchItem)
        End If
    End Sub
    ''' <summary>
    ''' Nothing for a Long is 0, so both an omitted argument and an explicit 0 add one; any other
    ''' value, negative included, is added as given. IncreaseSuccessfully(5) adds 5 and
    ''' IncreaseSuccessfully(0) adds 1.
    ''' </summary>
    Public Sub IncreaseSuccessfully(Optional ByVal u_Count As Long = Nothing)
        On Error Resume Next
        If u_Count = Nothing Then
            Me.prp_Successfully += 1
            Exit Sub
        End If
        Me.prp_Successfully += u_Count
    End Sub
    ''' <summary>
    ''' Same rule as IncreaseSuccessfully: an omitted or zero count adds one ignored record, any
    ''' other value is added unchanged.
    ''' </summary>
    Public Sub IncreaseIgnore(Optional ByVal u_Count As Long = Nothing)
        On Error Resume Next
        If u_Count = Nothing Then
            Me.prp_Ignore += 1
            Exit Sub
        End If
        Me.prp_Ignore += u_Count
    End Sub
    ''' <summary>
    ''' Same zero-means-one rule for progress, which ProgressPercento divides by TotalRecords.
    ''' </summary>
    Public Sub IncreaseProgress(Optional ByVal u_Count As Integer = Nothing)
        On Error Resume Next
        If u_Count = Nothing Then
            Me.prp_Progress += 1
            Exit Sub
        End If
        Me.prp_Progress += u_Count
    End Sub
    ''' <summary>
    ''' Merges another instance into this one: its counters are added, and its errors, warnings and
    ''' informations arrive as at most one combined entry per type, holding both the HTML and
    ''' plain-text renderings. Its timer is not merged.
    ''' </summary>
    Public Sub IncreaseAll(ByVal u_CounterWatch As CounterWatch, Optional ByVal u_IncreaseTotalRecords As Long = Nothing)
        On Error Resume Next
        ' A Nothing source is ignored, so callers may pass a possibly missing child result.
        If u_CounterWatch Is Nothing Then Exit Sub
        ' Passing the source's full error count with one grouped entry keeps Errors equal to the
        ' sum of both instances, while the list gains at most one line block. Level 0 is the
        ' normal level.
        Me.AddErrors(u_CounterWatch.Errors, u_CounterWatch.GetErrorsHtmlDescription(False), u_CounterWatch.GetErrorsDescription(False), 0)
        Me.AddWarnings(u_CounterWatch.Warnings, u_CounterWatch.GetWarningHtmlDescription(False), u_CounterWatch.GetWarningsDescription(False), 0)
        Me.AddInformations(u_CounterWatch.Informations, u_CounterWatch.GetInformationsHtmlDescription(False), u_CounterWatch.GetInformationsDescription(False))
        ' The private field is read directly, which is allowed because both objects are of the
        ' same class.
        Me.prp_Progress += u_CounterWatch.prp_Progress
        Me.prp_Successfully += u_CounterWatch.Successfully
        Me.prp_Ignore += u_CounterWatch.Ignore
        ' The total grows by the caller's argument, not by the source's TotalRecords; the property
        ' setter is bypassed, so progress is not reset here.
        Me.prp_TotalRecords += u_IncreaseTotalRecords
    End Sub
    ''' <summary>
    ''' Builds plain text from Error entries in insertion order, one line per plain description,
    ''' followed by the HTML description converted to plain text when present. An entry holding both
    ''' forms yields two lines.
    ''' </summary>
    Public Function GetErrorsDescription(Optional ByVal u_SortByImportant As Boolean = Nothing) As String
        On Error Resume Next
        Dim _StringBuilder As New System.Text.StringBuilder
        Dim _SortedItems As Collections.Generic.List(Of cls_CounterWatchItem) = Nothing
        ' The list itself is referenced, not copied or sorted, so output order is always insertion
        ' order.
        _SortedItems = Me.CounterWatchItemList
        For _Index As Integer = 0 To _SortedItems.Count - 1
            If _SortedItems.Item(_Index).Type = cls_CounterWatchItem.enm_CounterWatchItemType.Error Then
                If _SortedItems.Item(_Index).Description <> String.Empty Then _StringBuilder.AppendLine(_SortedItems.Item(_Index).Description)
                If _SortedItems.Item(_Index).HtmlDescription IsNot Nothing AndAlso _SortedItems.Item(_Index).HtmlDescription.Length Then _StringBuilder.AppendLine(Strings.Convert_HTMLText_To_PlainText(_SortedItems.Item(_Index).HtmlDescription.ToString))
            End If
        Next
        Return _StringBuilder.ToString
    End Function

    ''' <summary>
    ''' Same construction as GetErrorsDescription, restricted to Warning entries.
    ''' </summary>
    Public Function GetWarningsDescription(Optional ByVal u_SortByImportant As Boolean = Nothing) As String
        On Error Resume Next
        Dim _StringBuilder As New System.Text.StringBuilder
        Dim _SortedItems As Collections.Generic.List(Of cls_CounterWatchItem) = Nothing
        _SortedItems = Me.CounterWatchItemList
        For _Index As Integer = 0 To _SortedItems.Count - 1
            If _SortedItems.Item(_Index).Type = cls_CounterWatchItem.enm_CounterWatchItemType.Warning Then
                If _SortedItems.Item(_Index).Description <> String.Empty Then _StringBuilder.AppendLine(_SortedItems.Item(_Index).Description)
                If _SortedItems.Item(_Index).HtmlDescription IsNot Nothing AndAlso _SortedItems.Item(_Index).HtmlDescription.Length Then _StringBuilder.AppendLine(Strings.Convert_HTMLText_To_PlainText(_SortedItems.Item(_Index).HtmlDescription.ToString))
            End If
        Next
        Return _StringBuilder.ToString
    End Function
    ''' <summary>
    ''' Plain-text report of Error and Warning entries together, kept in their original interleaved
    ''' order rather than grouped by type.
    ''' </summary>
    Public Function GetErrorsAndWarningsDescription(Optional ByVal u_SortByImportant As Boolean = Nothing) As String
        On Error Resume Next
        Dim _StringBuilder As New System.Text.StringBuilder
        Dim _SortedItems As Collections.Generic.List(Of cls_CounterWatchItem) = Nothing
        _SortedItems = Me.CounterWatchItemList
        For _Index As Integer = 0 To _SortedItems.Count - 1
            If _SortedItems.Item(_Index).Type = cls_CounterWatchItem.enm_CounterWatchItemType.Error OrElse _SortedItems.Item(_Index).Type = cls_CounterWatchItem.enm_CounterWatchItemType.Warning Then
                If _SortedItems.Item(_Index).Description <> String.Empty Then _StringBuilder.AppendLine(_SortedItems.Item(_Index).Description)
                If _SortedItems.Item(_Index).HtmlDescription IsNot Nothing AndAlso _SortedItems.Item(_Index).HtmlDescription.Length Then _StringBuilder.AppendLine(Strings.Convert_HTMLText_To_PlainText(_SortedItems.Item(_Index).HtmlDescription.ToString))
            End If
        Next
        Return _StringBuilder.ToString
    End Function
    ''' <summary>
    ''' Plain-text report of every entry regardless of type, in insertion order, with HTML entries
    ''' converted to plain text.
    ''' </summary>
    Public Function GetDescription(Optional ByVal u_SortByImportant As Boolean = Nothing) As String
        On Error Resume Next
        Dim _StringBuilder As New System.Text.StringBuilder
        Dim _SortedItems As Collections.Generic.List(Of cls_CounterWatchItem) = Nothing
        _SortedItems = Me.CounterWatchItemList
        For _Index As Integer = 0 To _SortedItems.Count - 1
            If _SortedItems.Item(_Index).Description <> String.Empty Then _StringBuilder.AppendLine(_SortedItems.Item(_Index).Description)
            If _SortedItems.Item(_Index).HtmlDescription IsNot Nothing AndAlso _SortedItems.Item(_Index).HtmlDescription.Length Then _StringBuilder.AppendLine(Strings.Convert_HTMLText_To_PlainText(_SortedItems.Item(_Index).HtmlDescription.ToString))
        Next
        Return _StringBuilder.ToString
    End Function
    ''' <summary>
    ''' HTML counterpart of GetErrorsAndWarningsDescription: plain descriptions become HTML lines
    ''' and HTML descriptions are inserted as they are, each followed by a line break.
    ''' </summary>
    Public Function GetErrorsAndWarningsHtmlDescription(Optional ByVal u_SortByImportant As Boolean = Nothing) As strings.HTMLText
        On Error Resume Next
        ' Every HTML report starts from a fresh monospaced HTMLText, so each call returns a new
        ' object that callers can change without touching the stored entries.
        Dim _HtmlText As New strings.HTMLText(strings.HTMLText.cls_Font.enm_FontTypes.Monospaced, False)
        Dim _SortedItems As Collections.Generic.List(Of cls_CounterWatchItem) = Nothing
        _SortedItems = Me.CounterWatchItemList
        For _Index As Integer = 0 To _SortedItems.Count - 1
            If _SortedItems.Item(_Index).Type = cls_CounterWatchItem.enm_CounterWatchItemType.Error OrElse _SortedItems.Item(_Index).Type = cls_CounterWatchItem.enm_CounterWatchItemType.Warning Then
                If _SortedItems.Item(_Index).Description <> String.Empty Then _HtmlText.AppendLine(_SortedItems.Item(_Index).Description)
                If _SortedItems.Item(_Index).HtmlDescription IsNot Nothing AndAlso _SortedItems.Item(_Index).HtmlDescription.Length Then
                    ' Stored HTML is appended unchanged rather than converted, keeping its own
                    ' formatting inside the monospaced report.
                    _HtmlText.Append_HTML(_SortedItems.Item(_Index).HtmlDescription)
                    _HtmlText.Append_NewLine()
                End If
            End If
        Next
        Return _HtmlText
    End Function

    ''' <summary>
    ''' HTML report of Error entries only; IncreaseAll uses it with GetErrorsDescription to copy
    ''' errors between instances.
    ''' </summary>
    Public Function GetErrorsHtmlDescription(Optional ByVal u_SortByImportant As Boolean = Nothing) As strings.HTMLText
        On Error Resume Next
        Dim _HtmlText As New strings.HTMLText(strings.HTMLText.cls_Font.enm_FontTypes.Monospaced, False)
        Dim _SortedItems As Collections.Generic.List(Of cls_CounterWatchItem) = Nothing
        _SortedItems = Me.CounterWatchItemList
        For _Index As Integer = 0 To _SortedItems.Count - 1
            If _SortedItems.Item(_Index).Type = cls_CounterWatchItem.enm_CounterWatchItemType.Error Then
                If _SortedItems.Item(_Index).Description <> String.Empty Then _HtmlText.AppendLine(_SortedItems.Item(_Index).Description)
                If _SortedItems.Item(_Index).HtmlDescription IsNot Nothing AndAlso _SortedItems.Item(_Index).HtmlDescription.Length Then
                    _HtmlText.Append_HTML(_SortedItems.Item(_Index).HtmlDescription)
                    _HtmlText.Append_NewLine()
                End If
            End If
        Next
        Return _HtmlText
    End Function

    ''' <summary>
    ''' HTML report of Warning entries only, built like GetErrorsHtmlDescription.
    ''' </summary>
    Public Function GetWarningHtmlDescription(Optional ByVal u_SortByImportant As Boolean = Nothing) As strings.HTMLText
        On Error Resume Next
        Dim _HtmlText As New strings.HTMLText(strings.HTMLText.cls_Font.enm_FontTypes.Monospaced, False)
        Dim _SortedItems As Collections.Generic.List(Of cls_CounterWatchItem) = Nothing
        _SortedItems = Me.CounterWatchItemList
        For _Index As Integer = 0 To _SortedItems.Count - 1
            If _SortedItems.Item(_Index).Type = cls_CounterWatchItem.enm_CounterWatchItemType.Warning Then
                If _SortedItems.Item(_Index).Description <> String.Empty Then _HtmlText.AppendLine(_SortedItems.Item(_Index).Description)
                If _SortedItems.Item(_Index).HtmlDescription IsNot Nothing AndAlso _SortedItems.Item(_Index).HtmlDescription.Length Then
                    _HtmlText.Append_HTML(_SortedItems.Item(_Index).HtmlDescription)
                    _HtmlText.Append_NewLine()
                End If
            End If
        Next
        Return _HtmlText
    End Function
    ''' <summary>
    ''' Retrieve only informations desctiption as formatted html text code
    ''' </summary>
    ''' <param name="u_SortByImportant">Sort by Important level ( return always zero )</param>
    ''' <returns>TYPE: HTMLText</returns>
    Public Function GetInformationsHtmlDescription(Optional ByVal u_SortByImportant As Boolean = Nothing) As strings.HTMLText
        On Error Resume Next
        ' Collects Information entries only, plain ones as HTML lines and HTML ones inserted
        ' unchanged, each followed by a line break.
        Dim _HtmlText As New strings.HTMLText(strings.HTMLText.cls_Font.enm_FontTypes.Monospaced, False)
        Dim _SortedItems As Collections.Generic.List(Of cls_CounterWatchItem) = Nothing
        _SortedItems = Me.CounterWatchItemList
        For _Index As Integer = 0 To _SortedItems.Count - 1
            If _SortedItems.Item(_Index).Type = cls_CounterWatchItem.enm_CounterWatchItemType.Information Then
                If _SortedItems.Item(_Index).Description <> String.Empty Then _HtmlText.AppendLine(_SortedItems.Item(_Index).Description)
                If _SortedItems.Item(_Index).HtmlDescription IsNot Nothing AndAlso _SortedItems.Item(_Index).HtmlDescription.Length Then
                    _HtmlText.Append_HTML(_SortedItems.Item(_Index).HtmlDescription)
                    _HtmlText.Append_NewLine()
                End If
            End If
        Next
        Return _HtmlText
    End Function
    ''' <summary>
    ''' Retrieve informations description as formatted plain text code
    ''' </summary>
    ''' <param name="u_SortByImportant">Sort by Important level ( return always zero )</param>
    ''' <returns>TYPE: String</returns>
    Public Function GetInformationsDescription(Optional ByVal u_SortByImportant As Boolean = Nothing) As String
        On Error Resume Next
        Dim _StringBuilder As New System.Text.StringBuilder
        Dim _SortedItems As Collections.Generic.List(Of cls_CounterWatchItem) = Nothing
        _SortedItems = Me.CounterWatchItemList
        ' Keeps only Information entries; HTML descriptions are flattened to plain text by the
        ' same converter as the other plain-text reports.
        For _Index As Integer = 0 To _SortedItems.Count - 1
            If _SortedItems.Item(_Index).Type = cls_CounterWatchItem.enm_CounterWatchItemType.Information Then
                If _SortedItems.Item(_Index).Description <> String.Empty Then _StringBuilder.AppendLine(_SortedItems.Item(_Index).Description)
                If _SortedItems.Item(_Index).HtmlDescription IsNot Nothing AndAlso _SortedItems.Item(_Index).HtmlDescription.Length Then _StringBuilder.AppendLine(Strings.Convert_HTMLText_To_PlainText(_SortedItems.Item(_Index).HtmlDescription.ToString))
            End If
        Next
        Return _StringBuilder.ToString
    End Function
    ''' <summary>
    ''' Retrieve all descriptions as formatted html text code
    ''' </summary>
    ''' <param name="u_SortByImportant">Sort by Important level ( return always zero )</param>
    ''' <returns>TYPE: HTMLText</returns>
    Public Function GetHtmlDescription(Optional ByVal u_Colored As Boolean = Nothing, Optional ByVal u_SortByImportant As Boolean = Nothing) As strings.HTMLText
        On Error Resume Next
        Dim _HtmlText As New strings.HTMLText(strings.HTMLText.cls_Font.enm_FontTypes.Monospaced, False)
        Dim _SortedItems As Collections.Generic.List(Of cls_CounterWatchItem) = Nothing
        _SortedItems = Me.CounterWatchItemList
        For _Index As Integer = 0 To _SortedItems.Count - 1
            ' The color is reset for each entry so that one entry's color never carries over to
            ' the next.
            Dim _Color As System.Drawing.Color = System.Drawing.Color.Black
            ' With coloring on, errors are red, warnings blue-violet, and informations stay black.
            If u_Colored = True Then
                Select Case _SortedItems.Item(_Index).Type
                    Case cls_CounterWatchItem.enm_CounterWatchItemType.Warning : _Color = System.Drawing.Color.BlueViolet
                    Case cls_CounterWatchItem.enm_CounterWatchItemType.Error : _Color = System.Drawing.Color.Red
                End Select
            Else
                _Color = System.Drawing.Color.Black
            End If
            ' The color applies only to plain-text descriptions; HTML descriptions below keep
            ' whatever formatting they carry.
            If _SortedItems.Item(_Index).Description <> String.Empty Then _HtmlText.AppendLine(_SortedItems.Item(_Index).Description, _Color)
            If _SortedItems.Item(_Index).HtmlDescription IsNot Nothing AndAlso _SortedItems.Item(_Index).HtmlDescription.Length Then
                ' Each HTML fragment is followed by a line break so the next entry starts on its
                ' own line.
                _HtmlText.Append_HTML(_SortedItems.Item(_Index).HtmlDescription)
                _HtmlText.Append_NewLine()
            End If
        Next
        Return _HtmlText
    End Function
    ''' <summary>
    ''' Resets the counters, total and entry list so the instance can be reused. Assigning Nothing
    ''' to a Long sets it to 0.
    ''' </summary>
    Public Sub Clear()
        On Error Resume Next
        Me.prp_CounterWatchItemList.Clear()
        Me.prp_Errors = Nothing
        Me.prp_Ignore = Nothing
        Me.prp_Progress = Nothing
        Me.prp_Successfully = Nothing
        Me.prp_TotalRecords = Nothing
        Me.prp_Warnings = Nothing
        Me.prp_Informations = Nothing
        ' The stopwatch is only stopped, not discarded, and the saved elapsed value is kept, so a
        ' later Start is the way to begin timing again.
        If Me.lc_Stopwatch IsNot Nothing Then Me.lc_Stopwatch.Stop()
    End Sub
    ''' <summary>
    ''' One stored report entry: a type, an optional plain and/or HTML description, an error number
    ''' and an importance level. Description methods read either form, so one entry may hold both.
    ''' </summary>
    Public Class cls_CounterWatchItem
        ''' <summary>
        ''' Stored as a Byte; the Add methods set every value here, and the color and filter logic
        ''' picks by it.
        ''' </summary>
        Public Enum enm_CounterWatchItemType As Byte
            Information = 0
            Warning = 1
            [Error] = 2
        End Enum
        ''' <summary>
        ''' Plain text form; the duplicate checks in AddError, AddErrors and AddWarning compare
        ''' against this together with ErrorNumber.
        ''' </summary>
        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property
        Public Property HtmlDescription() As strings.HTMLText
            Get
                Return _HtmlDescription
            End Get
            Set(ByVal value As strings.HTMLText)
                _HtmlDescription = value
            End Set
        End Property
        Public Property ErrorNumber() As Long
            Get
                Return _ErrorNumber
            End Get
            Set(ByVal value As Long)
                _ErrorNumber = value
            End Set
        End Property
        Public Property ImportantLevel() As Integer
            Get
                Return _ImportantLevel
            End Get
            Set(ByVal value As Integer)
                _ImportantLevel = value
            End Set
        End Property
        Public Property [Type]() As enm_CounterWatchItemType
            Get
                Return _Type
            End Get
            Set(ByVal value As enm_CounterWatchItemType)
                _Type = value
            End Set
        End Property
        ''' <summary>
        ''' Backing fields start at their type defaults, so an entry created by an HTML-only method
        ''' has a Nothing Description and a zero ErrorNumber and level.
        ''' </summary>
        Dim _Description As String
        Dim _HtmlDescription As strings.HTMLText
        Dim _ErrorNumber As Long
        Dim _ImportantLevel As Integer
        Dim _Type As enm_CounterWatchItemType
    End Class
#Region "IDisposable Support"
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes a second Dispose a no-op, so the list is not touched after it has been
        ' released.
        If Not Me.disposedValue Then
            On Error Resume Next
            Me.prp_CounterWatchItemList.Clear()
            ' After disposal the list is Nothing, and the instance is not meant to receive further
            ' Add calls.
            Me.prp_CounterWatchItemList = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared in this class, so suppressing finalization only skips any
        ' finalizer from a base or derived type.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
