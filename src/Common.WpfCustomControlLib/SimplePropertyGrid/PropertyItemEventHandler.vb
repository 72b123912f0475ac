' Declares the handler signature for events that pass a PropertyItemEventArgs payload.
Namespace SimplePropertyGrid
Public Delegate Sub PropertyItemEventHandler(sender As Object, e As PropertyItemEventArgs)
End Namespace
