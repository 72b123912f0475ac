' Packs a WPF Cursor into a message object. This is a separate type from the StarterWindow class
' of the same name.
Imports System.Windows.Input


Namespace Messages.WaitForLaunchWindow

    Public Class SwitchCursorMessage

        Public Property Cursor As Cursor

        Public Sub New(_Cursor As Cursor)
            Me.Cursor = _Cursor
        End Sub

    End Class

End Namespace
