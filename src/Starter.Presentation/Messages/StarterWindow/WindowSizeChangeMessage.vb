' Wraps the SizeChangedEventArgs of a WPF size change so they can be passed on as a single object.
Imports System.Windows


Namespace Messages.StarterWindow

    Public Class WindowSizeChangeMessage

        Property e As SizeChangedEventArgs

        Public Sub New(_e As SizeChangedEventArgs)

            Me.e = _e

        End Sub

    End Class
End Namespace
