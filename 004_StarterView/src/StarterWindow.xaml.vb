Imports System.Windows
Imports System.Windows.Controls
Imports Starter.Presentation

Public Class StarterWindow

  Dim viewModel As StarterViewModel

  Public Sub New(starterViewModel As StarterViewModel)
    InitializeComponent()
    Me.viewModel = starterViewModel
    ' CurrTrefferzahl, DownloadErlaubt and ActionString in the XAML bind against this view model.
    Me.DataContext = viewModel
  End Sub

End Class
