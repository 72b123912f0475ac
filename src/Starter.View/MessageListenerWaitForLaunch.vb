' Routes messenger messages to the waiting windows: cursor switches, closing and showing. Each
' message kind comes in two namespaces, WaitForLaunchWindow and WartenAufPCDFenster. Each handler
' in a pair targets the matching window type, WaitForLaunchOfPCDWindow or WartenAufPCDFenster.
' Registration happens in the constructor. Every handler finds its window through
' Application.Current.Windows and does nothing when none is open.
Imports System
Imports System.Windows
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Messaging
Imports Starter.Presentation.Messages.WaitForLaunchWindow
Imports System.Linq

Public Class MessageListenerWaitForLaunch
Inherits ObservableRecipient

Private Const ConstClassName As String = "MessageListenerWaitForLaunch"

Public Sub New()
    InitMessenger()
End Sub

Private Sub InitMessenger()

    'Register a message in some module
    Messenger.Register(Of SwitchCursorMessage)(
    Me,
    Sub(r, msg)
        ' The cursor goes to the main window as well as to the waiting window, so the pointer
        ' shows the same state over both.
        Dim MainWindow = Application.Current.MainWindow
        If MainWindow IsNot Nothing Then
            MainWindow.Cursor = msg.Cursor
        End If
        Dim waitWindow = Application.Current.Windows.OfType(Of WaitForLaunchOfPCDWindow).SingleOrDefault()
        If waitWindow IsNot Nothing Then
            waitWindow.Cursor = msg.Cursor
        End If
       End Sub)

    Messenger.Register(Of Starter.Presentation.Messages.WartenAufPCDFenster.SwitchCursorMessage)(
    Me,
    Sub(r, msg)
        Dim MainWindow = Application.Current.MainWindow
        If MainWindow IsNot Nothing Then
            MainWindow.Cursor = msg.Cursor
        End If
        Dim waitWindow = Application.Current.Windows.OfType(Of WartenAufPCDFenster).SingleOrDefault()
        If waitWindow IsNot Nothing Then
            waitWindow.Cursor = msg.Cursor
        End If
       End Sub)

    Messenger.Register(Of CloseDialogMessage)(
    Me,
    Sub()
        Dim WaitForLaunchOfPCDWindow = Application.Current.Windows.OfType(Of WaitForLaunchOfPCDWindow).SingleOrDefault()
        WaitForLaunchOfPCDWindow?.Close()
       End Sub)

    Messenger.Register(Of Starter.Presentation.Messages.WartenAufPCDFenster.CloseDialogMessage)(
    Me,
    Sub()
        Dim WartenAufPCDFenster = Application.Current.Windows.OfType(Of WartenAufPCDFenster).SingleOrDefault()
        WartenAufPCDFenster?.Close()
       End Sub)

    Messenger.Register(Of ShowDialogMessage)(
    Me,
    Sub()
        ' Show only makes an existing window visible. SingleOrDefault finds nothing unless an
        ' instance was already constructed, and it throws if two instances exist.
        Dim WaitForLaunchOfPCDWindow = Application.Current.Windows.OfType(Of WaitForLaunchOfPCDWindow).SingleOrDefault()
        WaitForLaunchOfPCDWindow?.Show()
       End Sub)

    Messenger.Register(Of Starter.Presentation.Messages.WartenAufPCDFenster.ShowDialogMessage)(
    Me,
    Sub()
        Dim WartenAufPCDFenster = Application.Current.Windows.OfType(Of WartenAufPCDFenster).SingleOrDefault()
        WartenAufPCDFenster?.Show()
       End Sub)

End Sub

Public ReadOnly Property BindableProperty() As Boolean
    Get
        Return True
    End Get
End Property

End Class
