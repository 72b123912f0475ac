Imports System.Windows
Imports Starter.Presentation.SetupStarterViewModel

''' <summary>
''' Listeners find this window by type and expect at most one instance to be open.
''' </summary>
Public Class SetupVersionsWindow

End Class
