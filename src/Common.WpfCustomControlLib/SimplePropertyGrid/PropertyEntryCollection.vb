' Builds PropertyEntry objects for the browsable properties of one source object and keeps three
' views of them in step: an ordered master list, a flat filtered ObservableCollection and a
' category-grouped ObservableCollection. Rebuild recreates and sorts the entries, then Refilter
' derives the filtered list, and RebuildGroups regroups it. Changing the search or read-only
' settings reruns only Refilter, while changing the order source reruns Rebuild. Visibility
' changes on entries are batched through the dispatcher, and Dispose detaches and disposes every
' entry.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading

Namespace SimplePropertyGrid

    ''' <summary>
    ''' Editor-internal. Wraps a Source object, iterates its public PropertyDescriptors,
    ''' produces a list of PropertyEntry, handles search, filter and sort,
    ''' and groups the filtered result by Category -> FilteredEntries.
    ''' </summary>
    Public NotInheritable Class PropertyEntryCollection
        Implements IDisposable

        ''' <summary>
        ''' Master list in display order. Sort reorders it in place, so it holds declaration order
        ''' only right after Rebuild has read the properties.
        ''' </summary>
        Private ReadOnly _allEntries As New List(Of PropertyEntry)()
        Private ReadOnly _filtered As New ObservableCollection(Of PropertyEntry)()
        Private ReadOnly _groups As New ObservableCollection(Of PropertyCategoryGroup)()

        Private _searchText As String = String.Empty
        Private _searchInDescription As Boolean = False
        Private _showReadOnly As Boolean = True
        Private _orderSource As PropertyOrderSource = PropertyOrderSource.AttributeThenDeclaration
        Private _disposed As Boolean
        ''' <summary>
        ''' True while a Background dispatcher refilter is queued, so further visibility changes
        ''' before it runs do not queue a second one.
        ''' </summary>
        Private _refilterPending As Boolean

        Public Sub New(source As Object)
            MyBase.New()
            _Source = source
            Rebuild()
        End Sub

        ''' <summary>The wrapped object. Read-only - build a new collection if the source changes.</summary>
        Public ReadOnly Property Source As Object

        ''' <summary>Unfiltered list of all entries.</summary>
        Public ReadOnly Property AllEntries As IReadOnlyList(Of PropertyEntry)
            Get
                Return _allEntries
            End Get
        End Property

        ''' <summary>Flat filtered list - used by KeyboardNavigation up/down traversal.</summary>
        Public ReadOnly Property FilteredEntries As ObservableCollection(Of PropertyEntry)
            Get
                Return _filtered
            End Get
        End Property

        ''' <summary>Filtered list grouped by category, sorted alphabetically. Property grid binds here.</summary>
        Public ReadOnly Property Groups As ObservableCollection(Of PropertyCategoryGroup)
            Get
                Return _groups
            End Get
        End Property

        Public Property SearchText As String
            Get
                Return _searchText
            End Get
            Set(value As String)
                ' Null is normalized to String.Empty, so both ways of clearing the search land on
                ' the no-search path in MatchesFilter.
                value = If(value, String.Empty)
                If String.Equals(value, _searchText, StringComparison.Ordinal) Then Return
                _searchText = value
                Refilter()
            End Set
        End Property

        Public Property SearchInDescription As Boolean
            Get
                Return _searchInDescription
            End Get
            Set(value As Boolean)
                If value = _searchInDescription Then Return
                _searchInDescription = value
                Refilter()
            End Set
        End Property

        Public Property ShowReadOnly As Boolean
            Get
                Return _showReadOnly
            End Get
            Set(value As Boolean)
                If value = _showReadOnly Then Return
                _showReadOnly = value
                Refilter()
            End Set
        End Property

        Public Property PropertyOrderSource As PropertyOrderSource
            Get
                Return _orderSource
            End Get
            Set(value As PropertyOrderSource)
                If value = _orderSource Then Return
                _orderSource = value
                ' Rebuild rather than Sort, because Sort reads _allEntries in its current order,
                ' and reversing or attribute-sorting an already reordered list would lose the
                ' declaration order.
                Rebuild()
            End Set
        End Property

        ''' <summary>
        ''' Re-reads the properties from Source, rebuilds all entries and re-filters.
        ''' Call if Source changes.
        ''' </summary>
        Public Sub Rebuild()
            ' Old entries are detached and disposed before the list is cleared, so they stop
            ' triggering refilters for this collection.
            DisposeEntries()
            _allEntries.Clear()

            ' With no source the master list stays empty, but Sort and Refilter still run and
            ' clear the filtered and grouped views.
            If Source IsNot Nothing Then
                Dim lProperties = TypeDescriptor.GetProperties(Source)
                Dim lOrderCounter = 0
                For Each pd As PropertyDescriptor In lProperties
                    If Not pd.IsBrowsable Then
                        Continue For
                    End If

                    Dim lEntry = New PropertyEntry(Source, pd)
                    ' Forward mutation into the existing filter/sort pipeline. PropertyEntry only
                    ' raises IsVisibleChanged for real changes; React on the current dispatcher
                    ' pass so several changes in a row collapse into one filter pass.
                    AddHandler lEntry.IsVisibleChanged, AddressOf OnEntryIsVisibleChanged
                    _allEntries.Add(lEntry)
                    lOrderCounter += 1
                Next
            End If

            ' Sort must precede Refilter, because the filtered list and every group copy the order
            ' of _allEntries.
            Sort()
            Refilter()
        End Sub

        Private Sub OnEntryIsVisibleChanged(sender As Object, e As EventArgs)
            ScheduleRefilter()
        End Sub

        Private Sub ScheduleRefilter()
            ' Dispose sets _disposed, so visibility events that arrive after disposal do nothing.
            If _disposed Then Return
            If _refilterPending Then Return

            _refilterPending = True

            ' Whoever mutates a property flag is on the UI thread in practice - but in case
            ' not, drop pending item and fall back to a synchronous filter on the same thread.
            Dim lDispatcher = System.Windows.Threading.Dispatcher.FromThread(Thread.CurrentThread)
            ' A thread without a WPF dispatcher cannot queue work, so the flag is reset and the
            ' filter runs at once.
            If lDispatcher Is Nothing Then
                _refilterPending = False
                Refilter()
                Return
            End If

            ' Background priority lets the current burst of changes finish first. For example,
            ' three entries hidden in one handler queue one callback and cause one Refilter.
            lDispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Background,
                New Action(Sub()
                               _refilterPending = False
                               ' The flag is cleared before the disposed check so it never stays
                               ' stuck. A callback that runs after Dispose leaves the cleared
                               ' lists alone.
                               If _disposed Then Return
                               Refilter()
                           End Sub))
        End Sub

        Private Sub Sort()
            ' First sort
            Dim lOrdered As IEnumerable(Of PropertyEntry)
            Select Case _orderSource
                Case PropertyOrderSource.Declaration
                    lOrdered = _allEntries
                Case PropertyOrderSource.ReverseDeclaredOrder
                    lOrdered = Enumerable.Reverse(_allEntries)
                Case PropertyOrderSource.Alphabetical
                    lOrdered = _allEntries.OrderBy(Function(e) e.DisplayName, StringComparer.CurrentCultureIgnoreCase)
                Case Else ' AttributeThenDeclaration
                    ' Orders by each entry's Order value and breaks ties by original index. For
                    ' example, A(Order 2), B(1), C(2) gives B, A, C.
                    lOrdered = _allEntries _
                        .Select(Function(e, i) New With {.Entry = e, .Index = i}) _
                        .OrderBy(Function(x) x.Entry.Order) _
                        .ThenBy(Function(x) x.Index) _
                        .Select(Function(x) x.Entry)
            End Select
            ' Materialized before Clear, since lOrdered is a lazy query over _allEntries itself
            ' and would otherwise enumerate an emptied list.
            Dim lOrderedItems = lOrdered.ToList()

            ' Now sort
            _allEntries.Clear()
            _allEntries.AddRange(lOrderedItems)
        End Sub

        Private Sub Refilter()
            ' Clearing and re-adding raises a Reset plus one Add notification per matching entry
            ' on the bound collection.
            _filtered.Clear()
            For Each e In _allEntries
                If MatchesFilter(e) Then
                    _filtered.Add(e)
                End If
            Next
            RebuildGroups()
        End Sub

        Private Function MatchesFilter(entry As PropertyEntry) As Boolean
            ' IsVisible and the read-only rule apply even when no search text is set; the search
            ' only narrows the result further.
            If Not entry.IsVisible Then Return False
            If Not _showReadOnly AndAlso entry.IsReadOnly Then Return False

            If String.IsNullOrEmpty(_searchText) Then Return True

            Dim lComparison = StringComparison.CurrentCultureIgnoreCase
            ' Case-insensitive substring match in the current culture. The search text "font"
            ' matches display name FontSize or category Font; the description counts only when
            ' SearchInDescription is on.
            If entry.DisplayName.IndexOf(_searchText, lComparison) >= 0 Then Return True
            If entry.Category.IndexOf(_searchText, lComparison) >= 0 Then Return True
            If _searchInDescription Then
                Return entry.Description.IndexOf(_searchText, lComparison) >= 0
            End If

            Return False
        End Function

        Private Sub RebuildGroups()
            _groups.Clear()
            ' Categories that differ only in case merge into one group keyed by the first spelling
            ' met. Groups sort alphabetically, while entries inside a group keep the filtered
            ' order.
            Dim lGrouped = _filtered _
                .GroupBy(Function(e) e.Category, StringComparer.CurrentCultureIgnoreCase) _
                .OrderBy(Function(g) g.Key, StringComparer.CurrentCultureIgnoreCase)

            For Each lGroup In lGrouped
                ' New group objects are created on every refilter, so references held to earlier
                ' groups go stale.
                Dim lCategoryGroup = New PropertyCategoryGroup(lGroup.Key)

                For Each it In lGroup
                    lCategoryGroup.Items.Add(it)
                Next

                _groups.Add(lCategoryGroup)
            Next
        End Sub

        Private Sub DisposeEntries()
            For Each lEntry In _allEntries
                Try
                    ' Each step swallows its own exception, so one failing entry does not stop the
                    ' rest from being detached and disposed.
                    RemoveHandler lEntry.IsVisibleChanged, AddressOf OnEntryIsVisibleChanged
                Catch ex As Exception
                End Try
                Try
                    lEntry.Dispose()
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Called when CultureInfo changes at runtime - forwards to all entries.
        ''' </summary>
        Public Sub RefreshLocalization()
            For Each lEntry In _allEntries
                lEntry.RefreshLocalization()
            Next
            ' Refilter follows because searching and grouping read display names, categories and
            ' descriptions, which relocalization may have changed.
            Refilter()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Repeated calls return here. The flag also turns pending dispatcher refilters and
            ' later visibility events into no-ops.
            If _disposed Then
                Return
            End If
            _disposed = True
            DisposeEntries()
            _allEntries.Clear()
            _filtered.Clear()
            _groups.Clear()
        End Sub
    End Class
End Namespace
