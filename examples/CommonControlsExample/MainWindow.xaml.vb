Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Threading
Imports CommunityToolkit.Mvvm.Messaging
Imports Common.Presentation
Imports Common.Presentation.MainWindowViewModel
Imports Common.Presentation.Messages

Class MainWindow

    ' The messenger holds its recipients weakly, so the window keeps the listener.
    Private ReadOnly _listener As New ClsMessageListener
    Private ReadOnly _presenter As New MainWindowPresenter With {.Title = "Common controls"}

    Public Sub New()
        InitializeComponent()
        DataContext = _presenter
    End Sub

    ''' <summary>
    ''' Shows the picked feature as the main activity, with a wait cursor while the message is
    ''' handled; both go through the messages that ClsMessageListener handles.
    ''' </summary>
    Private Sub SearchButton_Click(sender As Object, e As RoutedEventArgs)
        Dim picked = TryCast(Search.SelectedItem, ExampleFeature)
        WeakReferenceMessenger.Default.Send(New SwitchCursor(Cursors.Wait))
        WeakReferenceMessenger.Default.Send(New UpdateHauptaktivität(_presenter.StatusBarPresenter.Hauptaktivität, If(picked?.T1, "Nichts ausgewählt")))
        Dispatcher.BeginInvoke(Sub() WeakReferenceMessenger.Default.Send(New SwitchCursor(Cursors.Arrow)), DispatcherPriority.Background)
    End Sub

End Class
