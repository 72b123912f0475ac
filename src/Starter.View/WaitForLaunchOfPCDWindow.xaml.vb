Imports System.Windows
Imports Starter.Presentation

Public Class WaitForLaunchOfPCDWindow

  Public Sub New(StarterViewModel As StarterViewModel)

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    Const ConstClassName As String = "WaitForLaunchOfPCDWindow"
    Dim CurrentMethod As String = String.Format("{0} - Sub New()", ConstClassName)

    Try
      ' If StarterViewModel is Nothing, the error shows as a warning and the window stays without
      ' a DataContext.
      Me.DataContext = StarterViewModel.WaitForLaunchOfPCDViewModel
    Catch ex As Exception
      MessageBox.Show(ex.Message, CurrentMethod, MessageBoxButton.OK, MessageBoxImage.Warning)
    End Try

  End Sub

End Class
