' Packs a WPF Cursor into a message object. The constructor stores it in a settable property.
Imports System.Windows.Input

Namespace Messages.StarterWindow

    Public Class SwitchCursorMessage

        Public Property Cursor As Cursor

        Public Sub New(_Cursor As Cursor)
            Me.Cursor = _Cursor
        End Sub

    End Class

End Namespace
