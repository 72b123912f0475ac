' Sets up a central listener that reacts to application-wide messages sent through the
' CommunityToolkit messenger. It also defines the two message types it handles. A sender creates a
' SwitchCursor or UpdateHauptaktivität and sends it; the listener then changes the main window
' cursor or writes text into the given text box view model. The listener registers its handlers as
' soon as it is constructed, so it must exist before the first message is sent. Handlers run on
' the sender's thread and touch WPF objects, so messages must be sent from the UI thread.
Imports System.Windows
Imports System.Windows.Input
Imports CommunityToolkit.Mvvm.Messaging.Messages
Imports CommunityToolkit.Mvvm.Messaging
Imports Common.Presentation.StatusBarViewModel
Imports Common.Presentation.Messages
Imports System.Windows.Threading

''' <summary>
''' Uses the ObservableRecipient base only for its Messenger, which with the parameterless base
''' constructor is the toolkit's default weak-reference messenger.
''' </summary>
Public Class ClsMessageListener
    Inherits CommunityToolkit.Mvvm.ComponentModel.ObservableRecipient

    '=========================================================================================
    '============================== Properties & Variables ===================================

#Region "Properties & Variables"

#Region "Constants"

    Private Const ConstClassName As String = NameOf(ClsMessageListener)

#End Region

#Region "local Variables"

#End Region

#End Region

    '=========================================================================================
    '================================== Constructors =========================================

#Region "Constructors"

    ''' <summary>
    ''' Registration happens here rather than in OnActivated, so the handlers work without setting
    ''' IsActive.
    ''' </summary>
    Public Sub New()
        InitMessenger()
    End Sub

#End Region

    '=========================================================================================
    '===================================== Properties=========================================

#Region "Properties"

    ''' <summary>
    ''' A fixed True value that never changes, so no change notification is raised for it.
    ''' </summary>
    Public ReadOnly Property BindableProperty As Boolean
        Get
            Return True
        End Get
    End Property

#End Region

    '=========================================================================================
    '================================ Shared Methods =========================================

#Region "Shared Methods"

    Public Shared Sub DoEvents()
        ' Queues an empty action at Render priority and waits for it. This makes pending
        ' dispatcher work at Render priority or higher run first, letting the UI redraw during a
        ' long-running operation. Application.Current must not be Nothing.
        Application.Current.Dispatcher.Invoke(DispatcherPriority.Render, New Action(Sub() Return))
    End Sub

#End Region

    '=========================================================================================
    '================================ Classe Methods =========================================

#Region "Class Methods"

    Private Sub InitMessenger()
        ' Application.Current.MainWindow must already be set when a SwitchCursor arrives,
        ' otherwise the handler throws inside the sender's Send call.
        Messenger.Register(Of SwitchCursor)(Me, Sub(r, m) Application.Current.MainWindow.Cursor = m.Cursor)
        ' The message names its own target, so one listener can update any text box view model; a
        ' message with a Nothing TextboxPresenter throws in the handler.
        Messenger.Register(Of UpdateHauptaktivität)(Me, Sub(r, m) m.TextboxPresenter.Text = m.Message)
    End Sub

#End Region

End Class

#Region "Message Classes"

Namespace Messages
''' <summary>
''' Message carrying the cursor that the listener assigns to the main window.
''' </summary>
Public Class SwitchCursor

    '=========================================================================================
    '============================ Properties & Variables =====================================

#Region "Properties & Variables"

#Region "Constants"

#End Region

#Region "local Variables"

    Private _Cursor As Cursor

#End Region

#End Region

    '=========================================================================================
    '================================== Constructors =========================================

#Region "Constructors"

    Public Sub New(
        _Cursor As Cursor
    )
        Const ConstProcedureName As String = "Sub New()"
        Dim ProcedureName As String = $"{NameOf(SwitchCursor)} - {ConstProcedureName}"
        Try

            ' The assignment goes through the plain property setter, so the catch only reports
            ' unexpected errors.
            Me.Cursor = _Cursor

        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

#End Region

    '=========================================================================================
    '===================================== Properties=========================================

#Region "Properties"

    Public Property Cursor As Cursor
        Get
            Return _Cursor
        End Get
        Set(value As Cursor)
            _Cursor = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Message carrying both the text box view model to update and the text to write into it.
''' </summary>
Public Class UpdateHauptaktivität

    '=========================================================================================
    '=============================Properties & Variables======================================

#Region "Properties & Variables"

#Region "Constants"

#End Region

#Region "local Variables"

    Private _TextboxPresenter As ViewModel_TextBox
    Private _Message As String

#End Region

#End Region

    '=========================================================================================
    '=================================Constructors============================================

#Region "Constructors"

    Public Sub New(
        _TextboxPresenter As ViewModel_TextBox,
        _Message As String
    )

        Const ConstProcedureName As String = "Sub New()"
        Dim ProcedureName As String = $"{NameOf(UpdateHauptaktivität)} - {ConstProcedureName}"
        Try

            ' Both values are stored as given; Nothing is not rejected here and only fails when
            ' the listener handles the message.
            Me.TextboxPresenter = _TextboxPresenter
            Me.Message = _Message

        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

#End Region

    '=========================================================================================
    '=====================================Properties==========================================

#Region "Properties"

    Public Property TextboxPresenter As ViewModel_TextBox
        Get
            Return _TextboxPresenter
        End Get
        Set(value As ViewModel_TextBox)
            _TextboxPresenter = value
        End Set
    End Property

    Public Property Message As String
        Get
            Return _Message
        End Get
        Set(value As String)
            _Message = value
        End Set
    End Property

#End Region

End Class
End Namespace

#End Region
