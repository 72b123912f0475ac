Option Strict On
Option Explicit On

Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Threading
Imports System.Windows
Imports System.Windows.Threading

Namespace SearchBox

  ''' <summary>
  ''' Basisklasse für Feature-Suchanbieter. Kapselt Cache-Verwaltung, Generations-Abbruch,
  ''' Filter-Auswertung und Marshalling von <see cref="PropertyChanged"/> auf den Dispatcher.
  ''' Abgeleitete Klassen liefern nur noch einen <see cref="BuildSnapshot"/>.
  ''' </summary>
  Public MustInherit Class SearchProviderBase(Of TFeature As {Class, ISearchableFeature})
    Implements AutoCompleteTextBox.Editors.ISuggestionProvider, INotifyPropertyChanged

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Datenelemente (Private)"

    ''' <summary>
    ''' Incremented by every GetSuggestions call. A running filter loop compares against it and
    ''' gives up once a newer call has started.
    ''' </summary>
    Private _generation As Integer
    Private _currentFilter As String = String.Empty
    Private _cachedFeatures As List(Of TFeature)
    Private _cachedSource As Object
    ''' <summary>
    ''' GetSuggestions and the source's change handler can run on different threads. Both touch
    ''' _cachedFeatures and _cachedSource only under this lock.
    ''' </summary>
    Private ReadOnly _cacheLock As New Object
    Private _MinimumFilterLength As Integer = 2
    Private _SearchOnComments As Boolean = True

#End Region

#Region "Properties (Public)"

    ''' <summary>
    ''' Mindestanzahl Zeichen, bevor die Suche ergebnisse liefert
    ''' </summary>
    Public Property MinimumFilterLength() As Integer
      Get
        Return _MinimumFilterLength
      End Get
      Set(Value As Integer)
        _MinimumFilterLength = Value
      End Set
    End Property

    ''' <summary>
    ''' True, wenn bei der Suche zusätzlich auf die Comment-Felder gefiltert werden soll
    ''' </summary>
    Public Property SearchOnComments() As Boolean
      Get
        Return _SearchOnComments
      End Get
      Set(Value As Boolean)
        _SearchOnComments = Value
      End Set
    End Property

    ''' <summary>
    ''' Aktuell übers Eingabefeld vorgegebener Filter (ID, T1, T2, T3 - je nach SearchOnConmments)
    ''' </summary>
    Public ReadOnly Property CurrentFilter() As String
      Get
        Return _currentFilter
      End Get
    End Property

#End Region

#Region "Methods (Abstract)"

    ''' <summary>
    ''' Liefert einen übergebbaren <see cref="List(Of TFeature)"/> ohne die Liste selbst zu ändern
    ''' </summary>
    Protected MustOverride Function BuildSnapshot(ByRef changeNotifier As INotifyCollectionChanged) As List(Of TFeature)

#End Region

#Region "Methods (Public)"

    ''' <summary>
    ''' Methode zur Lieferung der Vorschlagswerte, die der SearchProvider
    ''' liefern soll.
    ''' </summary>
    ''' <param name="filter">Filter, der das/die richtige Feature(s) ergeben soll</param>
    ''' <returns>IEnumerable, der die Suchergebnisse enthält</returns>
    Public Function GetSuggestions(ByVal filter As String) As System.Collections.IEnumerable Implements AutoCompleteTextBox.Editors.ISuggestionProvider.GetSuggestions
      ' The generation is taken before anything else, so even a call that returns early (short
      ' filter) cancels an older call that is still filtering.
      Dim myGeneration As Integer = System.Threading.Interlocked.Increment(_generation)
      Try
        ' Below MinimumFilterLength (default 2) there are no suggestions and CurrentFilter is
        ' cleared. With the default, "a" yields Nothing.
        If String.IsNullOrEmpty(filter) OrElse filter.Length < MinimumFilterLength Then
          SetCurrentFilter(String.Empty)
          Return Nothing
        End If
        SetCurrentFilter(filter)

        ' The snapshot is reused across keystrokes until the source collection changes or
        ' InvalidateCache is called.
        Dim cache = GetOrBuildCache()
        If cache Is Nothing OrElse cache.Count = 0 Then
          Return Nothing
        End If

        Dim result As New List(Of TFeature)
        For Each feat As TFeature In cache
          ' Checked per item so a superseded search stops quickly. It returns Nothing rather than
          ' a partial list.
          If System.Threading.Volatile.Read(_generation) <> myGeneration Then
            Trace.WriteLine(String.Format("{0}.{1} - abgebrochen (veraltete Generation {2})", Me.GetType.Name, "GetSuggestions", myGeneration))
            Return Nothing
          End If
          If feat IsNot Nothing AndAlso
              FeatureFilterHelper.Matches(feat.ID, feat.T1, feat.T2, feat.T3, filter, SearchOnComments) Then
            result.Add(feat)
          End If
        Next

        Trace.WriteLine(String.Format("{0}.{1} - filter='{2}', cache={3}, treffer={4}",
                                      Me.GetType.Name, "GetSuggestions", filter, cache.Count, result.Count))

        Return result
      Catch ex As Exception
        Trace.WriteLine(String.Format("{0}.{1} - {2}", Me.GetType.Name, "GetSuggestions", ex.GetBaseException.Message))
        Return Nothing
      End Try
    End Function

    ''' <summary>
    ''' Verwirft den gecachten Snapshot und meldet sich bei der aktuell bekannten Quelle ab.
    ''' </summary>
    Public Sub InvalidateCache()
      SyncLock _cacheLock
        DetachSource(_cachedSource)
        _cachedSource = Nothing
        _cachedFeatures = Nothing
      End SyncLock
    End Sub

    ''' <summary>
    ''' Liefert den gecachten Snapshot der übergebenen Liste.
    ''' Der Snapshot wird neu gebaut, wenn die Collection geändert oder invalidiert wurde.
    ''' </summary>
    Private Function GetOrBuildCache() As List(Of TFeature)
      SyncLock _cacheLock
        If _cachedFeatures IsNot Nothing Then
          Return _cachedFeatures
        End If

        Dim newSource As INotifyCollectionChanged = Nothing
        ' BuildSnapshot reports through the ByRef argument which collection to watch. If it stays
        ' Nothing, nothing is watched and the snapshot lives until InvalidateCache.
        Dim snapshot = BuildSnapshot(newSource)

        ' The old source is unsubscribed before the new one is subscribed, so a source that stays
        ' the same is never hooked twice.
        DetachSource(_cachedSource)
        _cachedSource = newSource
        AttachSource(newSource)
        _cachedFeatures = snapshot

        Return _cachedFeatures
      End SyncLock
    End Function

    Private Sub AttachSource(ByVal source As INotifyCollectionChanged)
      If source IsNot Nothing Then
        AddHandler source.CollectionChanged, AddressOf OnSourceCollectionChanged
      End If
    End Sub

    Private Sub DetachSource(ByVal source As Object)
      Dim notifier = TryCast(source, INotifyCollectionChanged)
      If notifier IsNot Nothing Then
        RemoveHandler notifier.CollectionChanged, AddressOf OnSourceCollectionChanged
      End If
    End Sub

    Private Sub OnSourceCollectionChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
      SyncLock _cacheLock
        ' Only drops the snapshot; the subscription stays. The next GetSuggestions call rebuilds
        ' the snapshot.
        _cachedFeatures = Nothing
      End SyncLock
    End Sub

#End Region

#Region "Methods (Private|Protected)"

    Private Sub SetCurrentFilter(ByVal value As String)
      Dim newFilter = If(value, String.Empty)
      ' Ordinal comparison. An unchanged filter raises no PropertyChanged.
      If String.Equals(_currentFilter, newFilter, StringComparison.Ordinal) Then
        Return
      End If
      _currentFilter = newFilter

      Dim app = Application.Current
      Dim raiseAction As Action = Sub()
                                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("CurrentFilter"))
                                  End Sub
      ' Off the UI thread the event is posted to the dispatcher asynchronously. Without an
      ' application, or on the UI thread, it is raised directly.
      If app IsNot Nothing AndAlso app.Dispatcher IsNot Nothing AndAlso Not app.Dispatcher.CheckAccess() Then
        app.Dispatcher.BeginInvoke(raiseAction)
      Else
        raiseAction()
      End If
    End Sub

#End Region

  End Class

End Namespace
