' Routed event arguments that carry the PropertyEntry an event concerns, alongside the routed
' event and its source.
Imports System.Windows

Namespace SimplePropertyGrid

    Public NotInheritable Class PropertyItemEventArgs
        Inherits RoutedEventArgs

        Public Sub New(routedEvent As RoutedEvent, source As Object, item As PropertyEntry)
            MyBase.New(routedEvent, source)
            _Item = item
        End Sub

        Public ReadOnly Property Item As PropertyEntry
    End Class
End Namespace
