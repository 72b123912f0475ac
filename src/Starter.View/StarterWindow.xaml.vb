Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports Starter.Presentation

Public Class StarterWindow

  ''' <summary>
  ''' Holds the constructor's instance; once the DataContext is replaced this field may no longer
  ''' match CurrentViewModel, which the handlers use instead.
  ''' </summary>
  Dim viewModel As StarterViewModel

  Public Sub New(starterViewModel As StarterViewModel)
    InitializeComponent()
    Me.viewModel = starterViewModel
    ' The XAML binds against this view model; a language switch replaces the DataContext.
    Me.DataContext = viewModel
  End Sub

  ' The window's events reach the commands of the current DataContext.
  Private ReadOnly Property CurrentViewModel As StarterViewModel
    Get
      ' TryCast yields Nothing when the DataContext is not a StarterViewModel, so each handler
      ' below then does nothing instead of throwing.
      Return TryCast(DataContext, StarterViewModel)
    End Get
  End Property

  Private Sub StarterWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    CurrentViewModel?.Command_WindowLoaded.Execute(e)
  End Sub

  Private Sub StarterWindow_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
    CurrentViewModel?.Command_WindowSizeChanged.Execute(e)
  End Sub

  Private Sub StarterWindow_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
    ' ContentRendered comes after Loaded, once the content has first been drawn.
    CurrentViewModel?.CommandWindowContentRendered.Execute(e)
  End Sub

  Private Sub StarterWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
    ' The CancelEventArgs goes to the command, so it can set Cancel to keep the window open.
    CurrentViewModel?.CommandWindowClosing.Execute(e)
  End Sub

End Class
