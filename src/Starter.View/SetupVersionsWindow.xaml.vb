' Forwards the window's Closing and SizeChanged events, with their event args, to StarterViewModel
' commands. If the DataContext is not a StarterViewModel, the events are ignored.
Imports System.ComponentModel
Imports System.Windows
Imports Starter.Presentation

Public Class SetupVersionsWindow

    ' The window's events reach the commands of its DataContext, the StarterViewModel.
    Private Sub SetupVersionsWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        TryCast(DataContext, StarterViewModel)?.ClosingSetupVersionsWindowCommand.Execute(e)
    End Sub

    Private Sub SetupVersionsWindow_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        TryCast(DataContext, StarterViewModel)?.CommandSetupVersionsWindowSizeChanged.Execute(e)
    End Sub

End Class
