' Carries a StarterViewModel reference as a message. The constructor stores the given instance
' unchecked, so it may be Nothing.
Namespace Messages.WaitForLaunchWindow

    Public Class CreateWindowInstance

        Public Property StarterViewModel As StarterViewModel

        Public Sub New(_StarterViewModel As StarterViewModel)
            Me.StarterViewModel = _StarterViewModel
        End Sub

    End Class

End Namespace
