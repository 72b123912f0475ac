' Holds one string given to the constructor. Nothing here reads or checks it.
Namespace Messages.WaitForLaunchWindow

    Public Class ShowDialogMessage

        Public Property SomeText As String

        Public Sub New(_someText As String)
            Me.SomeText = _someText
        End Sub

    End Class

End Namespace
