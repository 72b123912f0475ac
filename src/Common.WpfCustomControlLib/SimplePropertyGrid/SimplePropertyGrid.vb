' A WPF lookless control reads the properties of SelectedObject into a PropertyEntryCollection and
' publishes that collection's Groups and FilteredEntries as read-only dependency properties for
' its template to show. Setting SelectedObject disposes the old collection, builds a new one,
' raises PreparePropertyItem per entry and then publishes. Changes to search text, ordering,
' read-only visibility or categorization only update the existing collection and republish.
' Category expansion lives both in each group's IsExpanded flag and in the ExpandedCategories
' list, and the code syncs them both ways, using _suspendGroupSync to ignore the echo of its own
' writes. When PersistenceKey is set, expanded names are saved to a text file on each user toggle
' and read back on Loaded, and a shared event lets one static call refresh localized text in every
' loaded instance.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace SimplePropertyGrid
''' <summary>
''' A lightweight PropertyGrid custom control.
''' Bind SelectedObject to any object. Its properties are displayed as
''' <see cref="PropertyEntry"/> items whose editors are chosen by a
''' <see cref="DataTemplateSelector"/>.
'''
''' Features:
'''   * Categorized or flat display and configurable property ordering.
'''   * Optional hiding of read-only properties.
'''   * Live filtering by a search box (optionally also in the Description).
'''   * Custom editors via <see cref="EditorTemplateSelector"/> or <see cref="EditorTemplates"/>.
'''   * The selected entry is exposed via <see cref="SelectedPropertyItem"/>.
'''   * <see cref="PreparePropertyItem"/> is raised for every property so the host can wire
'''     custom behaviour.
'''   * Expanded categories can be persisted per <see cref="PersistenceKey"/>.
''' </summary>
<TemplatePart(Name:=SimplePropertyGrid.PartItemsControl, Type:=GetType(ItemsControl))>
Public Class SimplePropertyGrid
    Inherits Control

#Region "Template parts"

    ''' <summary>
    ''' Name the template must give its ItemsControl; the TemplatePart attribute advertises it, and
    ''' OnApplyTemplate looks the part up by this name.
    ''' </summary>
    Public Const PartItemsControl As String = "PART_Items"

#End Region

#Region "TemplatePart fields"

    ''' <summary>
    ''' Collection owned by this grid and built from SelectedObject; BuildEntries disposes it before
    ''' replacing it, and while it is Nothing every option-change handler skips its update.
    ''' </summary>
    Private _entries As PropertyEntryCollection
    ''' <summary>
    ''' Set from the applied template in OnApplyTemplate; stays Nothing if the template has no
    ''' matching element.
    ''' </summary>
    Private _itemsControl As ItemsControl

    ''' <summary>
    ''' Fallback selector created once per grid; UpdateEffectiveSelector gives it the
    ''' EditorTemplates dictionary and exposes it whenever no EditorTemplateSelector is supplied.
    ''' </summary>
    Private ReadOnly _defaultSelector As New EditorTemplateSelector

#End Region

    ''' <summary>
    ''' Points the default style key at this type so WPF looks up the theme style and template for
    ''' SimplePropertyGrid rather than the one for Control.
    ''' </summary>
    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(
            GetType(SimplePropertyGrid),
            New FrameworkPropertyMetadata(GetType(SimplePropertyGrid)))
    End Sub

    Public Sub New()
        ' Runs before any property change, so EffectiveEditorTemplateSelector already holds the
        ' internal selector when the template first binds to it.
        UpdateEffectiveSelector()
        ' The binding sits on the control itself, so the command is handled for any element inside
        ' the template that invokes ClearSearchCommand.
        CommandBindings.Add(New CommandBinding(ClearSearchCommand,
            Sub(sender As Object, e As ExecutedRoutedEventArgs)
                ' Assigning the dependency property runs OnSearchTextChanged, which refilters and
                ' republishes.
                SearchText = String.Empty
            End Sub,
            Sub(sender As Object, e As CanExecuteRoutedEventArgs)
                ' Disables the clear command while there is nothing to clear; Nothing and an empty
                ' string both count as empty.
                e.CanExecute = Not String.IsNullOrEmpty(SearchText)
            End Sub))
        ' The localization event is shared, so its delegate would keep this instance reachable;
        ' subscribing on Loaded and removing on Unloaded limits that reference to the time the
        ' control is loaded.
        AddHandler Loaded, AddressOf OnLoadedAttachLocalization
        AddHandler Unloaded, AddressOf OnUnloadedDetachLocalization
    End Sub

    Private Sub OnLoadedAttachLocalization(sender As Object, e As RoutedEventArgs)
        AddHandler _localizationRefreshed, AddressOf OnLocalizationRefreshed
        ' Loaded can fire more than once as the control is re-parented;
        ' LoadPersistedExpandedCategories guards itself so the file is read once per instance
        ' after a key is available.
        LoadPersistedExpandedCategories()
    End Sub

    Private Sub OnUnloadedDetachLocalization(sender As Object, e As RoutedEventArgs)
        RemoveHandler _localizationRefreshed, AddressOf OnLocalizationRefreshed
    End Sub

#Region "ClearSearchCommand"

    ''' <summary>
    ''' Routed command for the built-in search-clear button.
    ''' </summary>
    Public Shared ReadOnly ClearSearchCommand As New RoutedUICommand(
        "Clear search", "ClearSearch", GetType(SimplePropertyGrid))

#End Region

#Region "Events"

    ''' <summary>
    ''' Bubbling routed event, so a handler on any ancestor element can customize the entries of
    ''' every grid below it.
    ''' </summary>
    Public Shared ReadOnly PreparePropertyItemEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent(
            "PreparePropertyItem", RoutingStrategy.Bubble,
            GetType(PropertyItemEventHandler), GetType(SimplePropertyGrid))

    ''' <summary>
    ''' Raised for each property entry before it is displayed.
    ''' The host can inspect <see cref="PropertyItemEventArgs.Entry"/> to customize it.
    ''' </summary>
    Public Custom Event PreparePropertyItem As PropertyItemEventHandler
        AddHandler(value As PropertyItemEventHandler)
            MyBase.AddHandler(PreparePropertyItemEvent, [value])
        End AddHandler
        RemoveHandler(value As PropertyItemEventHandler)
            MyBase.RemoveHandler(PreparePropertyItemEvent, [value])
        End RemoveHandler
        RaiseEvent(sender As Object, e As PropertyItemEventArgs)
            ' Only the args are routed; the sender parameter is ignored, and handlers see the
            ' source that was passed to the PropertyItemEventArgs constructor.
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event

#End Region

#Region "Data / Display"

    ''' <summary>
    ''' Every change, including assigning Nothing, rebuilds the entry collection from the new value.
    ''' </summary>
    Public Shared ReadOnly SelectedObjectProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(SelectedObject), GetType(Object), GetType(SimplePropertyGrid),
            New PropertyMetadata(Nothing, AddressOf OnSelectedObjectChanged))

    Public Property SelectedObject As Object
        Get
            Return GetValue(SelectedObjectProperty)
        End Get
        Set(value As Object)
            SetValue(SelectedObjectProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Shares OnDisplayOptionChanged with ordering and read-only visibility; this flag itself is
    ''' not passed to the entry collection, and republishing both Groups and Entries leaves the
    ''' template to show the matching view.
    ''' </summary>
    Public Shared ReadOnly IsCategorizedProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(IsCategorized), GetType(Boolean), GetType(SimplePropertyGrid),
            New PropertyMetadata(True, AddressOf OnDisplayOptionChanged))

    Public Property IsCategorized As Boolean
        Get
            Return GetValue(IsCategorizedProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsCategorizedProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Two-way by default, so a width changed inside the template flows back to a bound host
    ''' property.
    ''' </summary>
    Public Shared ReadOnly NameColumnWidthProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(NameColumnWidth), GetType(GridLength), GetType(SimplePropertyGrid),
            New FrameworkPropertyMetadata(New GridLength(140),
                                         FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

    Public Property NameColumnWidth As GridLength
        Get
            Return GetValue(NameColumnWidthProperty)
        End Get
        Set(value As GridLength)
            SetValue(NameColumnWidthProperty, value)
        End Set
    End Property

    Public Shared ReadOnly MinNameColumnWidthProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(MinNameColumnWidth), GetType(Double), GetType(SimplePropertyGrid),
            New PropertyMetadata(40.0))

    ''' <summary>
    ''' Only stored for the template; the control itself just holds the value.
    ''' </summary>
    Public Property MinNameColumnWidth As Double
        Get
            Return GetValue(MinNameColumnWidthProperty)
        End Get
        Set(value As Double)
            SetValue(MinNameColumnWidthProperty, value)
        End Set
    End Property

    Public Shared ReadOnly IsColumnResizableProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(IsColumnResizable), GetType(Boolean), GetType(SimplePropertyGrid),
            New PropertyMetadata(True))

    Public Property IsColumnResizable As Boolean
        Get
            Return GetValue(IsColumnResizableProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsColumnResizableProperty, value)
        End Set
    End Property

    Public Shared ReadOnly PropertyOrderSourceProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(PropertyOrderSource), GetType(PropertyOrderSource), GetType(SimplePropertyGrid),
            New PropertyMetadata(PropertyOrderSource.AttributeThenDeclaration,
                                 AddressOf OnDisplayOptionChanged))

    ''' <summary>
    ''' Forwarded to the existing entry collection by OnDisplayOptionChanged, so reordering does not
    ''' rebuild the entries or raise PreparePropertyItem again.
    ''' </summary>
    Public Property PropertyOrderSource As PropertyOrderSource
        Get
            Return GetValue(PropertyOrderSourceProperty)
        End Get
        Set(value As PropertyOrderSource)
            SetValue(PropertyOrderSourceProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' When False the entry collection is told to leave read-only properties out; like ordering, it
    ''' takes effect without a rebuild.
    ''' </summary>
    Public Shared ReadOnly ShowReadOnlyProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(ShowReadOnly), GetType(Boolean), GetType(SimplePropertyGrid),
            New PropertyMetadata(True, AddressOf OnDisplayOptionChanged))

    Public Property ShowReadOnly As Boolean
        Get
            Return GetValue(ShowReadOnlyProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowReadOnlyProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The tooltip and placeholder texts are plain dependency properties with English defaults, so
    ''' a host can bind them to localized strings.
    ''' </summary>
    Public Shared ReadOnly CategorizedToolTipProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(CategorizedToolTip), GetType(String), GetType(SimplePropertyGrid),
            New PropertyMetadata("Group by category"))

    Public Property CategorizedToolTip As String
        Get
            Return GetValue(CategorizedToolTipProperty)
        End Get
        Set(value As String)
            SetValue(CategorizedToolTipProperty, value)
        End Set
    End Property

    Public Shared ReadOnly AlphabeticalToolTipProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(AlphabeticalToolTip), GetType(String), GetType(SimplePropertyGrid),
            New PropertyMetadata("Sort alphabetically"))

    Public Property AlphabeticalToolTip As String
        Get
            Return GetValue(AlphabeticalToolTipProperty)
        End Get
        Set(value As String)
            SetValue(AlphabeticalToolTipProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ClearSearchToolTipProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(ClearSearchToolTip), GetType(String), GetType(SimplePropertyGrid),
            New PropertyMetadata("Clear search"))

    Public Property ClearSearchToolTip As String
        Get
            Return GetValue(ClearSearchToolTipProperty)
        End Get
        Set(value As String)
            SetValue(ClearSearchToolTipProperty, value)
        End Set
    End Property

#End Region

#Region "Editor templates"

    ''' <summary>
    ''' A host-supplied selector here takes precedence over EditorTemplates; setting it back to
    ''' Nothing falls back to the internal selector.
    ''' </summary>
    Public Shared ReadOnly EditorTemplateSelectorProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(EditorTemplateSelector), GetType(DataTemplateSelector), GetType(SimplePropertyGrid),
            New PropertyMetadata(Nothing, AddressOf OnEditorTemplateSelectorChanged))

    Public Property EditorTemplateSelector As DataTemplateSelector
        Get
            Return GetValue(EditorTemplateSelectorProperty)
        End Get
        Set(value As DataTemplateSelector)
            SetValue(EditorTemplateSelectorProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Dictionary handed to the internal selector; it decides the editors only while
    ''' EditorTemplateSelector is Nothing.
    ''' </summary>
    Public Shared ReadOnly EditorTemplatesProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(EditorTemplates), GetType(ResourceDictionary), GetType(SimplePropertyGrid),
            New PropertyMetadata(Nothing, AddressOf OnEditorTemplatesChanged))

    Public Property EditorTemplates As ResourceDictionary
        Get
            Return GetValue(EditorTemplatesProperty)
        End Get
        Set(value As ResourceDictionary)
            SetValue(EditorTemplatesProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Read-only key: UpdateEffectiveSelector is its only writer, so callers cannot bypass the
    ''' choice between host and internal selector.
    ''' </summary>
    Private Shared ReadOnly EffectiveEditorTemplateSelectorPropertyKey As DependencyPropertyKey =
        DependencyProperty.RegisterReadOnly(
            NameOf(EffectiveEditorTemplateSelector), GetType(DataTemplateSelector), GetType(SimplePropertyGrid),
            New PropertyMetadata(Nothing))

    Public Shared ReadOnly EffectiveEditorTemplateSelectorProperty As DependencyProperty =
        EffectiveEditorTemplateSelectorPropertyKey.DependencyProperty

    ''' <summary>
    ''' The <see cref="DataTemplateSelector"/> actually used for the editors.
    ''' Returns the user-supplied <see cref="EditorTemplateSelector"/> when set,
    ''' otherwise an internal <see cref="EditorTemplateSelector"/> instance that uses
    ''' <see cref="EditorTemplates"/> as its resource dictionary.
    ''' </summary>
    Public ReadOnly Property EffectiveEditorTemplateSelector As DataTemplateSelector
        Get
            Return GetValue(EffectiveEditorTemplateSelectorProperty)
        End Get
    End Property

#End Region

#Region "Category grouping"

    ''' <summary>
    ''' The collection of categories that should be expanded (supports
    ''' two-way binding so the host can read and set the expansion state).
    ''' When it is Nothing, <see cref="IsCollapsedByDefault"/> decides.
    ''' </summary>
    Public Shared ReadOnly ExpandedCategoriesProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(ExpandedCategories), GetType(IList(Of String)),
            GetType(SimplePropertyGrid),
            New FrameworkPropertyMetadata(Nothing,
                                         FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                         AddressOf OnExpandedCategoriesChanged))

    ''' <summary>
    ''' A non-Nothing list expands exactly the names it holds, so an empty list collapses every
    ''' group; in-place edits are tracked only when the list implements INotifyCollectionChanged.
    ''' </summary>
    Public Property ExpandedCategories As IList(Of String)
        Get
            Return GetValue(ExpandedCategoriesProperty)
        End Get
        Set(value As IList(Of String))
            SetValue(ExpandedCategoriesProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Consulted only while ExpandedCategories is Nothing; a change re-applies expansion to the
    ''' current groups at once.
    ''' </summary>
    Public Shared ReadOnly IsCollapsedByDefaultProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(IsCollapsedByDefault), GetType(Boolean),
            GetType(SimplePropertyGrid),
            New PropertyMetadata(False, AddressOf OnIsCollapsedByDefaultChanged))

    ''' <summary>
    ''' When True and <see cref="ExpandedCategories"/> is Nothing,
    ''' all categories are collapsed; otherwise they are expanded.
    ''' </summary>
    Public Property IsCollapsedByDefault As Boolean
        Get
            Return GetValue(IsCollapsedByDefaultProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsCollapsedByDefaultProperty, value)
        End Set
    End Property

    Private Shared Sub OnExpandedCategoriesChanged(
            d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' Runs both for host assignments and for the control's own ones in OnGroupPropertyChanged
        ' and LoadPersistedExpandedCategories.
        Dim grid = DirectCast(d, SimplePropertyGrid)
        ' Re-bind to CollectionChanged when the list itself is swapped out.
        Dim old = TryCast(e.OldValue, INotifyCollectionChanged)
        If old IsNot Nothing Then
            ' Detaching from the replaced list stops it from still driving this grid and from
            ' holding a reference to it.
            RemoveHandler old.CollectionChanged, AddressOf grid.OnExpandedCategoriesCollectionChanged
        End If
        Dim [new] = TryCast(e.NewValue, INotifyCollectionChanged)
        If [new] IsNot Nothing Then
            AddHandler [new].CollectionChanged, AddressOf grid.OnExpandedCategoriesCollectionChanged
        End If
        ' Whatever the list type, the groups are brought in line with the new value immediately.
        grid.ApplyExpandedCategoriesToGroups()
    End Sub

    Private Shared Sub OnIsCollapsedByDefaultChanged(
            d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, SimplePropertyGrid).ApplyExpandedCategoriesToGroups()
    End Sub

    Private Sub OnExpandedCategoriesCollectionChanged(
            sender As Object, e As NotifyCollectionChangedEventArgs)
        ' In-place host edits on an observable list, such as adding a name, reach the groups right
        ' away.
        ApplyExpandedCategoriesToGroups()
    End Sub

    ''' <summary>
    ''' Suppresses the group-to-list sync while the list is pushed into the groups.
    ''' </summary>
    Private _suspendGroupSync As Boolean = False

    ''' <summary>
    ''' Pushes the current value of <see cref="ExpandedCategories"/> (and
    ''' <see cref="IsCollapsedByDefault"/>) into <see cref="Groups"/>.
    ''' </summary>
    Private Sub ApplyExpandedCategoriesToGroups()
        ' Nothing to apply before an object is shown; RepublishEntries calls this again once
        ' Groups exists, so a list set earlier still takes effect.
        If Groups Is Nothing Then Return
        ' Writing IsExpanded raises each group's PropertyChanged; the flag makes
        ' OnGroupPropertyChanged ignore those echoes, so applying the list never edits the list or
        ' rewrites the persisted file.
        _suspendGroupSync = True
        Try
            Dim list = ExpandedCategories
            Dim expandedByDefault = Not IsCollapsedByDefault

            For Each g As PropertyCategoryGroup In Groups
                If list Is Nothing Then
                    g.IsExpanded = expandedByDefault
                Else
                    ' Example: list {"Layout", "Misc"} with groups Layout, Appearance and Misc
                    ' expands Layout and Misc and collapses Appearance; matching uses the list's
                    ' own Contains.
                    g.IsExpanded = list.Contains(g.Name)
                End If
            Next
        Finally
            ' Finally makes sure a throwing setter cannot leave user toggles ignored from then on.
            _suspendGroupSync = False
        End Try
    End Sub

    ''' <summary>Wires up the per-group IsExpanded property change handler once
    ''' after Groups has been populated.</summary>
    Private Sub SubscribeGroupExpansionChanges()
        ' No groups means nothing to watch; this runs again on every republish.
        If Groups Is Nothing Then Return
        For Each g As PropertyCategoryGroup In Groups
            ' Removing before adding leaves exactly one handler per group when the same group
            ' instances are republished, so one toggle is not handled twice.
            RemoveHandler g.PropertyChanged, AddressOf OnGroupPropertyChanged
            AddHandler g.PropertyChanged, AddressOf OnGroupPropertyChanged
        Next
    End Sub

    ''' <summary>
    ''' When the user clicks the expander header, it toggles IsExpanded.
    ''' Push that change into ExpandedCategories so that the two remain
    ''' in lock-step.
    ''' </summary>
    Private Sub OnGroupPropertyChanged(
            sender As Object, e As PropertyChangedEventArgs)
        ' Skips changes caused by ApplyExpandedCategoriesToGroups or by the assignment below, and
        ' any property other than IsExpanded.
        If _suspendGroupSync OrElse e Is Nothing Then Return
        If Not String.Equals(e.PropertyName, NameOf(PropertyCategoryGroup.IsExpanded),
                             StringComparison.Ordinal) Then
            Return
        End If

        Dim g As PropertyCategoryGroup = TryCast(sender, PropertyCategoryGroup)
        If g Is Nothing Then Return

        ' Auto-create ExpandedCategories collection if the host hasn't.
        Dim list = ExpandedCategories
        ' With no list, the expansion state so far lived only in the groups, so the list is
        ' rebuilt from them before the toggle is recorded.
        If list Is Nothing Then
            Dim created = New ObservableCollection(Of String)()
            ' Example: A and B expanded, C collapsed, user collapses B. A adds "A"; B is the
            ' toggled group, now False, so its prior state True adds "B"; C adds nothing. The step
            ' below then removes "B", giving {"A"}.
            For Each vc As PropertyCategoryGroup In Groups
                ' For the toggled group, take its state before the toggle.
                Dim wasExpanded = If(vc Is g, Not g.IsExpanded, vc.IsExpanded)
                If wasExpanded AndAlso Not created.Contains(vc.Name) Then
                    created.Add(vc.Name)
                End If
            Next
            ' Then apply the toggled group's current state.
            If g.IsExpanded Then
                ' Covers the expanding case: in the same example, opening C instead gives {"A",
                ' "B", "C"}.
                If Not created.Contains(g.Name) Then created.Add(g.Name)
            Else
                If created.Contains(g.Name) Then created.Remove(g.Name)
            End If
            ' The assignment runs OnExpandedCategoriesChanged, which re-applies the new list to
            ' groups that already match it; the flag keeps those writes from being handled as user
            ' toggles.
            _suspendGroupSync = True
            Try
                ' Goes through the dependency property, so a two-way binding hands the newly
                ' created list to the host.
                ExpandedCategories = created
            Finally
                _suspendGroupSync = False
            End Try
            ' Each user toggle is written at once; the save does nothing when PersistenceKey is
            ' empty.
            SavePersistedExpandedCategories()
            Return
        End If

        ' With an existing list the change is made in place; an observable list then raises
        ' CollectionChanged, which re-applies the list to the groups with no net change.
        If g.IsExpanded Then
            ' The Contains checks keep each name at most once, even if the same state is reported
            ' twice.
            If Not list.Contains(g.Name) Then list.Add(g.Name)
        Else
            If list.Contains(g.Name) Then list.Remove(g.Name)
        End If
        SavePersistedExpandedCategories()
    End Sub

#End Region

#Region "Search / Filter"

    Public Shared ReadOnly IsSearchVisibleProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(IsSearchVisible), GetType(Boolean), GetType(SimplePropertyGrid),
            New PropertyMetadata(True))

    Public Property IsSearchVisible As Boolean
        Get
            Return GetValue(IsSearchVisibleProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsSearchVisibleProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Two-way by default; each change is forwarded to the entry collection and republished, and
    ''' the clear command resets it to an empty string.
    ''' </summary>
    Public Shared ReadOnly SearchTextProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(SearchText), GetType(String), GetType(SimplePropertyGrid),
            New FrameworkPropertyMetadata(String.Empty,
                                         FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                         AddressOf OnSearchTextChanged))

    Public Property SearchText As String
        Get
            Return GetValue(SearchTextProperty)
        End Get
        Set(value As String)
            SetValue(SearchTextProperty, value)
        End Set
    End Property

    Public Shared ReadOnly SearchPlaceholderProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(SearchPlaceholder), GetType(String), GetType(SimplePropertyGrid),
            New PropertyMetadata("Search"))

    Public Property SearchPlaceholder As String
        Get
            Return GetValue(SearchPlaceholderProperty)
        End Get
        Set(value As String)
            SetValue(SearchPlaceholderProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Forwarded like SearchText; the matching itself happens inside the entry collection.
    ''' </summary>
    Public Shared ReadOnly SearchInDescriptionProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(SearchInDescription), GetType(Boolean), GetType(SimplePropertyGrid),
            New PropertyMetadata(False, AddressOf OnSearchInDescriptionChanged))

    Public Property SearchInDescription As Boolean
        Get
            Return GetValue(SearchInDescriptionProperty)
        End Get
        Set(value As Boolean)
            SetValue(SearchInDescriptionProperty, value)
        End Set
    End Property

#End Region

#Region "Description (summary pane)"

    Public Shared ReadOnly IsSummaryVisibleProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(IsSummaryVisible), GetType(Boolean), GetType(SimplePropertyGrid),
            New PropertyMetadata(True))

    Public Property IsSummaryVisible As Boolean
        Get
            Return GetValue(IsSummaryVisibleProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsSummaryVisibleProperty, value)
        End Set
    End Property

    Public Shared ReadOnly SummaryHeightProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(SummaryHeight), GetType(GridLength), GetType(SimplePropertyGrid),
            New PropertyMetadata(New GridLength(70)))

    Public Property SummaryHeight As GridLength
        Get
            Return GetValue(SummaryHeightProperty)
        End Get
        Set(value As GridLength)
            SetValue(SummaryHeightProperty, value)
        End Set
    End Property

#End Region

#Region "SelectedPropertyItem (read-only, set internally)"

    ''' <summary>
    ''' Written only through SetSelectedPropertyItem, which is Friend so code in the same assembly
    ''' can report selection while the public property stays read-only.
    ''' </summary>
    Private Shared ReadOnly SelectedPropertyItemPropertyKey As DependencyPropertyKey =
        DependencyProperty.RegisterReadOnly(
            NameOf(SelectedPropertyItem), GetType(PropertyEntry),
            GetType(SimplePropertyGrid), New PropertyMetadata(Nothing))

    Public Shared ReadOnly SelectedPropertyItemProperty As DependencyProperty = SelectedPropertyItemPropertyKey.DependencyProperty

    Public ReadOnly Property SelectedPropertyItem As PropertyEntry
        Get
            Return GetValue(SelectedPropertyItemProperty)
        End Get
    End Property

    Friend Sub SetSelectedPropertyItem(entry As PropertyEntry)
        ' Reference comparison skips the write, and its change notification, when the same entry
        ' is reported again.
        If entry IsNot SelectedPropertyItem Then
            SetValue(SelectedPropertyItemPropertyKey, entry)
        End If
    End Sub

#End Region

#Region "Public read-only (display-filtered) bindings"

    ''' <summary>
    ''' Holds the same ObservableCollection instance the entry collection exposes, so in-place
    ''' changes to it reach bindings without a new SetValue.
    ''' </summary>
    Private Shared ReadOnly GroupsPropertyKey As DependencyPropertyKey =
        DependencyProperty.RegisterReadOnly(
            NameOf(Groups), GetType(ObservableCollection(Of PropertyCategoryGroup)),
            GetType(SimplePropertyGrid), New PropertyMetadata(Nothing))

    Public Shared ReadOnly GroupsProperty As DependencyProperty = GroupsPropertyKey.DependencyProperty

    ''' <summary>
    ''' The categorized, filtered groups that should be presented in the items host.
    ''' </summary>
    Public ReadOnly Property Groups As ObservableCollection(Of PropertyCategoryGroup)
        Get
            Return GetValue(GroupsProperty)
        End Get
    End Property

    ''' <summary>
    ''' Set from the entry collection's FilteredEntries, so it follows the current search and
    ''' read-only settings; Nothing while no object is shown.
    ''' </summary>
    Private Shared ReadOnly EntriesPropertyKey As DependencyPropertyKey =
        DependencyProperty.RegisterReadOnly(
            NameOf(Entries), GetType(ObservableCollection(Of PropertyEntry)),
            GetType(SimplePropertyGrid), New PropertyMetadata(Nothing))

    Public Shared ReadOnly EntriesProperty As DependencyProperty = EntriesPropertyKey.DependencyProperty

    ''' <summary>
    ''' Flat, filtered list of <see cref="PropertyEntry"/> entries.
    ''' </summary>
    Public ReadOnly Property Entries As ObservableCollection(Of PropertyEntry)
        Get
            Return GetValue(EntriesProperty)
        End Get
    End Property

#End Region

#Region "Localization refresh (called from the host when the language changes)"

    ''' <summary>
    ''' Refreshes the shared string source, then notifies every instance that is subscribed, which
    ''' is each one between its Loaded and Unloaded.
    ''' </summary>
    Public Shared Sub RefreshAllLocalization()
        Try
            ' A failure in the string refresh is swallowed so the instances are still notified.
            SpgStrings.Instance.Refresh()
        Catch
        End Try
        ' Sender is Nothing because the event is raised from a shared method.
        RaiseEvent _localizationRefreshed(Nothing, EventArgs.Empty)
    End Sub

    Private Shared Event _localizationRefreshed As EventHandler

    Private Sub OnLocalizationRefreshed(sender As Object, e As EventArgs)
        ' Errors are swallowed per instance, so one grid failing does not stop the shared event
        ' from reaching the subscribers after it.
        Try : RefreshLocalization() : Catch : End Try
    End Sub

    ''' <summary>
    ''' Updates localized texts in the existing entries, then republishes so expansion is re-applied
    ''' to the groups; does nothing while no object is shown.
    ''' </summary>
    Public Sub RefreshLocalization()
        If _entries IsNot Nothing Then
            _entries.RefreshLocalization()
            RepublishEntries()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds from scratch, so PreparePropertyItem is raised again for every entry and state held
    ''' by the old entries is dropped.
    ''' </summary>
    Public Sub Refresh()
        BuildEntries(SelectedObject)
    End Sub

#End Region

#Region "Method overrides / Building"

    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()
        ' TryCast leaves the field Nothing instead of throwing when the template lacks the part or
        ' it is not an ItemsControl.
        _itemsControl = TryCast(GetTemplateChild(PartItemsControl), ItemsControl)
    End Sub

    Private Shared Sub OnSelectedObjectChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, SimplePropertyGrid).BuildEntries(e.NewValue)
    End Sub

    ''' <summary>
    ''' Handles IsCategorized, PropertyOrderSource and ShowReadOnly alike: both options are copied
    ''' whichever changed, and with no entry collection nothing happens, since BuildEntries copies
    ''' them when the next object is set.
    ''' </summary>
    Private Shared Sub OnDisplayOptionChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim spg = CType(d, SimplePropertyGrid)
        If spg._entries IsNot Nothing Then
            spg._entries.PropertyOrderSource = spg.PropertyOrderSource
            spg._entries.ShowReadOnly = spg.ShowReadOnly
            spg.RepublishEntries()
        End If
    End Sub

    Private Shared Sub OnEditorTemplateSelectorChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, SimplePropertyGrid).UpdateEffectiveSelector()
    End Sub

    Private Shared Sub OnEditorTemplatesChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim spg = CType(d, SimplePropertyGrid)
        ' The internal selector gets the new dictionary even while a host selector is active, so
        ' it is current if that selector is later cleared.
        spg._defaultSelector.EditorTemplates = CType(e.NewValue, ResourceDictionary)
        spg.UpdateEffectiveSelector()
    End Sub

    ''' <summary>
    ''' Called whenever <see cref="EditorTemplateSelector"/> or
    ''' <see cref="EditorTemplates"/> changes. Exposes the first non-null selector
    ''' (user's first, then the internal default) through
    ''' <see cref="EffectiveEditorTemplateSelector"/>.
    ''' </summary>
    Private Sub UpdateEffectiveSelector()
        ' Example: EditorTemplateSelector is Nothing and EditorTemplates holds a dictionary, so
        ' the internal selector takes that dictionary and becomes effective; setting a host
        ' selector later makes that one effective instead.
        Dim selector = [EditorTemplateSelector]
        If selector Is Nothing Then
            _defaultSelector.EditorTemplates = [EditorTemplates]
            selector = _defaultSelector
        End If
        SetValue(EffectiveEditorTemplateSelectorPropertyKey, selector)
    End Sub

    ''' <summary>
    ''' Order matters: the old collection is disposed first, the new one gets every display and
    ''' search option before PreparePropertyItem is raised, and only then are Groups and Entries
    ''' published.
    ''' </summary>
    Private Sub BuildEntries(source As Object)
        If _entries IsNot Nothing Then
            ' The grid owns the collection, so it is disposed before any replacement, including a
            ' switch to Nothing.
            _entries.Dispose()
            _entries = Nothing
        End If
        ' A Nothing object clears both published collections, leaving the template nothing to
        ' show.
        If source Is Nothing Then
            SetValue(GroupsPropertyKey, Nothing)
            SetValue(EntriesPropertyKey, Nothing)
            Return
        End If
        _entries = New PropertyEntryCollection(source) With {
            .PropertyOrderSource = Me.PropertyOrderSource,
            .ShowReadOnly = Me.ShowReadOnly,
            .SearchText = Me.SearchText,
            .SearchInDescription = Me.SearchInDescription
        }
        ' Runs over AllEntries rather than the filtered list, so handlers see each property once
        ' per build, including ones the current search hides.
        RaisePreparePropertyItemForAll()
        RepublishEntries()
    End Sub

    Private Sub RaisePreparePropertyItemForAll()
        If _entries Is Nothing Then Return

        For Each entry As PropertyEntry In _entries.AllEntries
            RaiseEvent_PreparePropertyItem(entry)
        Next
    End Sub

    Private Sub RaiseEvent_PreparePropertyItem(entry As PropertyEntry)
        ' Nothing entries are skipped, so handlers always receive an entry.
        If entry IsNot Nothing Then
            Dim e As New PropertyItemEventArgs(PreparePropertyItemEvent, Me, entry)
            RaiseEvent PreparePropertyItem(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' Called after every option change; setting the same instance again raises no change
    ''' notification, but the handler wiring and expansion are still re-applied to the current
    ''' groups.
    ''' </summary>
    Private Sub RepublishEntries()
        If _entries Is Nothing Then
            SetValue(GroupsPropertyKey, Nothing)
            SetValue(EntriesPropertyKey, Nothing)
            Return
        End If
        SetValue(GroupsPropertyKey, _entries.Groups)
        SetValue(EntriesPropertyKey, _entries.FilteredEntries)

        ' Subscribe the expansion-change watcher AFTER the groups
        ' have been populated so the two sides are kept in sync.
        SubscribeGroupExpansionChanges()
        ' Brings new or rebuilt groups in line with ExpandedCategories or IsCollapsedByDefault,
        ' since a fresh group carries no knowledge of that state.
        ApplyExpandedCategoriesToGroups()
    End Sub

    Private Shared Sub OnSearchTextChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim spg = CType(d, SimplePropertyGrid)
        If spg._entries IsNot Nothing Then
            ' Refilters the existing collection instead of rebuilding it, so typing does not raise
            ' PreparePropertyItem again.
            spg._entries.SearchText = CType(e.NewValue, String)
            spg.RepublishEntries()
        End If
    End Sub

    Private Shared Sub OnSearchInDescriptionChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim spg = CType(d, SimplePropertyGrid)
        If spg._entries IsNot Nothing Then
            ' Same path as the search text: update the existing collection, then republish.
            spg._entries.SearchInDescription = CType(e.NewValue, Boolean)
            spg.RepublishEntries()
        End If
    End Sub

#End Region

#Region "Expansion state persistence"

    ''' <summary>
    ''' Without a key nothing is saved or loaded; the key picks the file, so grids with the same key
    ''' share one expansion state.
    ''' </summary>
    Public Shared ReadOnly PersistenceKeyProperty As DependencyProperty =
        DependencyProperty.Register(
            NameOf(PersistenceKey), GetType(String), GetType(SimplePropertyGrid),
            New PropertyMetadata(Nothing))

    Public Property PersistenceKey As String
        Get
            Return GetValue(PersistenceKeyProperty)
        End Get
        Set(value As String)
            SetValue(PersistenceKeyProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Written as the only line when no category is expanded, because a file with no usable names
    ''' is read back as leaving the state unchanged.
    ''' </summary>
    Private Const PersistenceMarkerCollapsed As String = "__ALL_COLLAPSED__"

    ''' <summary>
    ''' Set only once a file path exists, so a key assigned after the first Loaded still lets a
    ''' later Loaded read the file.
    ''' </summary>
    Private _persistenceLoaded As Boolean = False

    Private Function GetPersistenceFilePath() As String
        Dim key = PersistenceKey
        If String.IsNullOrWhiteSpace(key) Then Return Nothing
        ' Each character other than a letter, digit, '_', '-' or '.' becomes '_', so path
        ' separators never reach the file name; "My Grid/1" becomes "My_Grid_1.txt".
        Dim safe = New System.Text.StringBuilder(key.Length)
        For Each c As Char In key
            safe.Append(If(Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "-"c OrElse c = "."c, c, "_"c))
        Next
        ' Stored per user under the local application data folder, in a fixed subfolder for this
        ' control.
        Dim dir = System.IO.Path.Combine(
            System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData),
            "Common.WpfCustomControlLib", "SimplePropertyGrid")
        Return System.IO.Path.Combine(dir, safe.ToString() & ".txt")
    End Function

    Private Sub LoadPersistedExpandedCategories()
        If _persistenceLoaded Then Return
        Dim file = GetPersistenceFilePath()
        If String.IsNullOrEmpty(file) Then Return
        ' Marked before reading, so a missing, unreadable or malformed file is not retried on
        ' later Loaded events.
        _persistenceLoaded = True
        Try
            If Not System.IO.File.Exists(file) Then Return
            Dim lines = System.IO.File.ReadAllLines(file)
            If lines Is Nothing Then Return

            ' Only a file whose single line is the marker means all collapsed; a marker among
            ' other lines is read as a category name.
            If lines.Length = 1 AndAlso
               String.Equals(lines(0).Trim(), PersistenceMarkerCollapsed, StringComparison.Ordinal) Then
                ' Persisted state "all collapsed": collapse by default
                ' and set an empty list of expanded categories.
                Dim list = New ObservableCollection(Of String)()
                ' Kept so IsCollapsedByDefault can be put back if either assignment below throws.
                Dim savedUnderlyingState = IsCollapsedByDefault
                Try
                    ' Both are set: the empty list collapses every group, and IsCollapsedByDefault
                    ' keeps them collapsed if the list is later set to Nothing.
                    IsCollapsedByDefault = True
                    ExpandedCategories = list
                Catch
                    ' Restore the original state on failure.
                    IsCollapsedByDefault = savedUnderlyingState
                End Try
                Return
            End If

            ' Persisted list of expanded categories, one per line.
            Dim loaded = New ObservableCollection(Of String)()
            ' Lines are trimmed, blanks skipped and duplicates dropped; lines "Layout", " Layout "
            ' and "" give {"Layout"}.
            For Each line As String In lines
                If line Is Nothing Then Continue For
                Dim trimmed = line.Trim()
                If trimmed.Length = 0 Then Continue For
                If Not loaded.Contains(trimmed) Then
                    loaded.Add(trimmed)
                End If
            Next
            ' A file with no usable names leaves the current expansion state untouched.
            If loaded.Count = 0 Then Return

            ' Replace the collection with persisted categories.
            ExpandedCategories = loaded
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The file is built from the groups in Groups at save time. Names in ExpandedCategories that
    ''' have no group in Groups at that moment (hidden by the search) are written too.
    ''' </summary>
    Private Sub SavePersistedExpandedCategories()
        Dim file = GetPersistenceFilePath()
        If String.IsNullOrEmpty(file) Then Return
        Try
            Dim dir = System.IO.Path.GetDirectoryName(file)
            ' Creates the folder on the first save.
            If Not String.IsNullOrEmpty(dir) AndAlso Not System.IO.Directory.Exists(dir) Then
                System.IO.Directory.CreateDirectory(dir)
            End If

            ' Collect the names of the currently expanded categories.
            Dim expanded As New List(Of String)()
            ' Becomes True only if Groups has at least one item, so an empty Groups collection is
            ' treated as not yet populated and nothing is written.
            Dim hasGroups = False
            If Groups IsNot Nothing Then
                For Each g As PropertyCategoryGroup In Groups
                    hasGroups = True
                    ' Expanded groups are recorded in display order, each name once; Nothing
                    ' groups and empty names are skipped.
                    If g IsNot Nothing AndAlso g.IsExpanded AndAlso
                       Not String.IsNullOrEmpty(g.Name) AndAlso
                       Not expanded.Contains(g.Name) Then
                        expanded.Add(g.Name)
                    End If
                Next
            End If

            ' If Groups is not yet populated, skip the save — writing an empty
            ' marker would wipe out valid state and cause the next load to
            ' collapse everything.
            If Not hasGroups Then Return
            ' Adds listed names that have no group right now; a name whose group is shown but
            ' collapsed is not added. Example: groups Layout (expanded) and Misc (collapsed) with
            ' list {"Layout", "Misc", "Data"} write Layout and Data.
            If ExpandedCategories IsNot Nothing Then
                For Each name As String In ExpandedCategories
                    If Not String.IsNullOrEmpty(name) AndAlso Not expanded.Contains(name) AndAlso
                       Not Groups.Any(Function(g) g IsNot Nothing AndAlso g.Name = name) Then
                        expanded.Add(name)
                    End If
                Next
            End If

            ' Example: the only shown group is collapsed and the list holds nothing else, so the
            ' file becomes the single marker line, which loading turns back into all collapsed.
            If expanded.Count = 0 Then
                ' Persist "all collapsed" as a single marker line.
                System.IO.File.WriteAllLines(file, New String() {PersistenceMarkerCollapsed})
            Else
                System.IO.File.WriteAllLines(file, expanded.ToArray())
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
End Namespace
