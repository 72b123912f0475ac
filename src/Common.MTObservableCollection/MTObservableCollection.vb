Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Windows.Threading

''' <summary>
''' ObservableCollection that may be changed from a worker thread: each CollectionChanged handler
''' that belongs to a dispatcher (a WPF view, for example) is called on that dispatcher's thread.
''' The collection re-implements INotifyCollectionChanged, so bindings subscribe to this event.
''' </summary>
Public Class MTObservableCollection(Of T)
    Inherits ObservableCollection(Of T)
    Implements INotifyCollectionChanged

    Public Shadows Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged

    Protected Overrides Sub OnCollectionChanged(e As NotifyCollectionChangedEventArgs)
        MyBase.OnCollectionChanged(e)
        Dim handlers = CollectionChangedEvent
        If handlers Is Nothing Then Return
        Using BlockReentrancy()
            For Each handler As NotifyCollectionChangedEventHandler In handlers.GetInvocationList()
                Dim owner = TryCast(handler.Target, DispatcherObject)
                If owner IsNot Nothing AndAlso Not owner.CheckAccess() Then
                    owner.Dispatcher.Invoke(handler, Me, e)
                Else
                    handler(Me, e)
                End If
            Next
        End Using
    End Sub

End Class
