' Acts as the bindable view model of the main window, exposing its title, cursor and status bar.
' The constructor creates the status bar presenter, and the window's scale transform is read
' through that presenter. All property changes are reported through the ObservableObject base, so
' WPF bindings refresh.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports CommunityToolkit.Mvvm.ComponentModel
Imports Common.Presentation.StatusBarViewModel

Namespace MainWindowViewModel
''' <summary>
''' Presentation logic for the MainWindow.
''' </summary>
Public Class MainWindowPresenter
    Inherits ObservableObject

    '=========================================================================================
    '============================== Properties & Variables ===================================

#Region "Properties & Variables"

#Region "Constants"

    ''' <summary>
    ''' Used only to build the caption of the error box in the constructor.
    ''' </summary>
    Private Const ConstClassName As String = NameOf(MainWindowPresenter)

#End Region

#Region "local Variables"

    Private _Title As String
    Private _Cursor As Cursor
    Private _StatusBarPresenter As ClsStatusBarPresenter

#End Region

#End Region

    '=========================================================================================
    '================================== Constructors =========================================

#Region "Constructors"

    Public Sub New()

        Const ConstProcedureName As String = "Sub New()"
        Dim ProcedureName As String = $"{ConstClassName}- {ConstProcedureName}"
        Try

            ' If construction of the status bar presenter throws, the error is shown and
            ' StatusBarPresenter stays Nothing, so reading ScaleTransform later raises a
            ' NullReferenceException.
            Me.StatusBarPresenter = New ClsStatusBarPresenter()

        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

#End Region

    '=========================================================================================
    '===================================== Properties=========================================

#Region "Properties"

    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
            ' Raised on every set, including when the same title is assigned again.
            OnPropertyChanged(NameOf(Title))
        End Set
    End Property

    Public Property Cursor() As Cursor
        Get
            Return _Cursor
        End Get
        Set(value As Cursor)
            _Cursor = value
            ' Bindings to Cursor update the window pointer; assigning Nothing lets WPF fall back
            ' to the default cursor.
            OnPropertyChanged(NameOf(Cursor))
        End Set
    End Property

    ''' <summary>
    ''' Not stored here: each read goes through the current StatusBarPresenter, so the value follows
    ''' whichever presenter is assigned.
    ''' </summary>
    Public ReadOnly Property ScaleTransform As ScaleTransform
        Get
            Return StatusBarPresenter.ScaleTransform
        End Get
    End Property

    Public Property StatusBarPresenter As ClsStatusBarPresenter
        Get
            Return _StatusBarPresenter
        End Get
        Set(value As ClsStatusBarPresenter)
            _StatusBarPresenter = value
            ' Notifies bindings to StatusBarPresenter itself, but not bindings to ScaleTransform.
            OnPropertyChanged(NameOf(StatusBarPresenter))
        End Set
    End Property

#End Region

End Class
End Namespace
