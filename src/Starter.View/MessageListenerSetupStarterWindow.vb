' Applies messenger messages to the open SetupVersionsWindow: it closes the window, sets its
' cursor, and takes it out of the maximized state when its size changes. The handlers are
' registered in the constructor. Each one looks the window up afresh. DoEvents then flushes the
' dispatcher so that cursor and size changes show at once.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Threading
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Messaging
Imports Starter.Presentation.Messages.SetupStarterWindow
Imports System.Linq

Public Class MessageListenerSetupStarterWindow
Inherits ObservableRecipient
Private ArbeitsBereich As Rect = SystemParameters.WorkArea

Private Const ConstClassName As String = "MessageListenerSetupStarterWindow"

Public Sub New()
    InitMessenger()
End Sub

Private Sub InitMessenger()
    Messenger.Register(Of CloseDialogMessage)(
    Me,
    Sub()
        ' SingleOrDefault yields Nothing when no such window is open, which makes the message a
        ' no-op, but it throws if two are open.
        Dim SetupVersionsWindow = Application.Current.Windows.OfType(Of SetupVersionsWindow).SingleOrDefault()
        SetupVersionsWindow?.Close()
       End Sub)

    Messenger.Register(Of ChangeCursorMessage)(
    Me,
    Sub(r, msg)
        Dim SetupVersionsWindow = Application.Current.Windows.OfType(Of SetupVersionsWindow).SingleOrDefault()
        If SetupVersionsWindow IsNot Nothing Then
            SetupVersionsWindow.Cursor = msg.Cursor
            DoEvents() ' ohne DoEvents geht es nicht, erstaunlich! 
        End If
       End Sub)

    Messenger.Register(Of SizeChangedMessage)(
       Me,
       Sub(r, msg)
           Dim NewArbeitsBereich As Rect = SystemParameters.WorkArea
           Dim SetupVersionsWindow = Application.Current.Windows.OfType(Of SetupVersionsWindow).SingleOrDefault()
           If SetupVersionsWindow IsNot Nothing Then
               ' A maximized window is restored to Normal, with its left edge and width taken from
               ' the current work area. For example, a work area at Left 0 and 1920 wide gives
               ' Left 0 and Width 1920.
               If SetupVersionsWindow.WindowState = WindowState.Maximized Then
                   SetupVersionsWindow.Left = NewArbeitsBereich.Left
                   SetupVersionsWindow.Width = NewArbeitsBereich.Width
                   SetupVersionsWindow.WindowState = WindowState.Normal
               End If
               DoEvents() ' ohne DoEvents geht es nicht, erstaunlich! 
           End If
       End Sub)
End Sub

Public ReadOnly Property BindableProperty() As Boolean
    Get
        Return True
    End Get
End Property

Public Shared Sub DoEvents()
    Dim frame = New DispatcherFrame()
    ' Queues a Background-priority callback that ends the nested frame. PushFrame runs the
    ' dispatcher loop until that callback fires, so all pending work of higher priority, such as
    ' layout and rendering, is processed before DoEvents returns.
    Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, New DispatcherOperationCallback(Function(f As Object)
                                                                                                              CType(f, DispatcherFrame).Continue = False
                                                                                                              Return Nothing
                                                                                                          End Function), frame)
    Dispatcher.PushFrame(frame)
End Sub

End Class
