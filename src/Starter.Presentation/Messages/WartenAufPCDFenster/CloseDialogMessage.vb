' Holds one string given to the constructor. This is a separate type from the WaitForLaunchWindow
' class of the same name.
Namespace Messages.WartenAufPCDFenster

    Public Class CloseDialogMessage

        Public Property SomeText As String

        Public Sub New(_someText As String)
            Me.SomeText = _someText
        End Sub

    End Class

End Namespace
