''' <summary>
''' Partial class for UcSetupVersionsToolbar.xaml, hosted in row 0 of SetupVersionsWindow.
''' </summary>
Public Class UcSetupVersionsToolbar

End Class
