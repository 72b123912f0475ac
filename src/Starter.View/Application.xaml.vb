Imports System.Windows
Imports Starter.DataAccessXMLFile
Imports Starter.Presentation

''' <summary>
''' Starts the Starter: the three message listeners (kept for the program's life, because the
''' messenger holds them weakly), then the readers, the view model and the main window.
''' </summary>
Public Class Application

    Private ReadOnly _listeners As Object() = {New MessageListener, New MessageListenerSetupStarterWindow, New MessageListenerWaitForLaunch}

    Protected Overrides Sub OnStartup(e As StartupEventArgs)
        MyBase.OnStartup(e)
        Dim settingsReader As New XMLSettingsReader
        Dim versionReader As New XMLVersionReader(settingsReader)
        MainWindow = New StarterWindow(New StarterViewModel(versionReader))
        MainWindow.Show()
    End Sub

End Class
