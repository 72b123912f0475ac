''' <summary>
''' Partial class for ucsetupversionstoolbar.xaml, hosted in row 0 of SetupVersionsWindow.
''' </summary>
Public Class UcSetupVersionsToolbar

End Class
