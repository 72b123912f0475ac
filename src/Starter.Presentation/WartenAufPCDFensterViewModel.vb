' Backs a waiting window shown while PCD starts, holding text properties for binding and reading
' Settings, Localize and the selected PCD version from a parent StarterViewModel. Opening, closing
' and the wait cursor are requested by sending WartenAufPCDFenster messages through the default
' WeakReferenceMessenger, so the view registered for them does the actual window work. Title and
' LabelPCDMISIsLaunching notify bindings when set; the other properties do not. Create it with the
' parent view model, because SelectedPCDVersion reads through that parent.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Windows
Imports CommunityToolkit.Mvvm.Messaging
Imports Starter.Common
Imports Starter.Presentation.Messages

Public Class WartenAufPCDFensterViewModel
    Implements INotifyPropertyChanged

#Region "Public Fields and Properties"

    Private _StarterViewModel As StarterViewModel
    Public ReadOnly Property StarterViewModel As StarterViewModel
        Get
            Return _StarterViewModel
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Fills StarterViewModel only when running in a designer; at runtime this constructor leaves
    ''' the parent and the properties taken from it as Nothing.
    ''' </summary>
    Sub New()
        Dim MyMethodFullName As String = System.String.Format("{0} - Sub New()", "StarterViewModel")
        Try
            'Start 

            If System.ComponentModel.DesignerProperties.GetIsInDesignMode(New System.Windows.DependencyObject) Then
                'Designtime
                _StarterViewModel = New StarterViewModel()
            End If

            'End

        Catch ex As Exception
            ' Exceptions become a warning box, so a failed construction still returns an instance.
            System.Windows.MessageBox.Show(ex.Message, MyMethodFullName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Me is required below because the parameter name hides the field.
    ''' </summary>
    Sub New(ByVal _StarterViewModel As StarterViewModel)
        Dim MyMethodFullName As String = System.String.Format("{0} - Sub New()", "StarterViewModel")
        Try
            'Start 

            Me._StarterViewModel = _StarterViewModel

            ' Depends on the field set on the line before; a Nothing parent throws here, the catch
            ' shows a warning box, and Settings and Localize stay unset.
            Settings = StarterViewModel.Settings

            'Localize
            Localize = StarterViewModel.Localize
            'End

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, MyMethodFullName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

#Region "Fields & Properties"
    Private _Settings As Settings
    Public Property Settings() As Settings
        Get
            Return _Settings
        End Get
        Set(value As Settings)
            _Settings = value
        End Set
    End Property

    Private _Localize As Starter.Localization.Localize
    Public Property Localize() As Starter.Localization.Localize
        Get
            Return _Localize
        End Get
        Set(value As Starter.Localization.Localize)
            _Localize = value
        End Set
    End Property

    Public ReadOnly Property SelectedPCDVersion() As PCDVersion
        Get
            ' Forwarded on every read, so it always matches the parent's current selection.
            Return StarterViewModel.SelectedPCDVersion
        End Get
    End Property

    Private _LabelPCDMISIsLaunching As String
    Public Property LabelPCDMISIsLaunching() As String
        Get
            Return _LabelPCDMISIsLaunching
        End Get
        Set(value As String)
            _LabelPCDMISIsLaunching = value
            OnPropertyChanged("LabelPCDMISIsLaunching")
        End Set
    End Property

    Private _Title As String
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
            Me.OnPropertyChanged("Title")
        End Set
    End Property

#End Region

    Public Sub CloseDialog()
        Dim msg As Messages.WartenAufPCDFenster.CloseDialogMessage
        ' Empty payload; the window registered for this message type on the default messenger
        ' performs the close.
        msg = New Messages.WartenAufPCDFenster.CloseDialogMessage("")
        WeakReferenceMessenger.Default.Send(Of Messages.WartenAufPCDFenster.CloseDialogMessage)(msg)
    End Sub

    Public Sub ShowDialog()
        Dim msg As Messages.WartenAufPCDFenster.ShowDialogMessage
        msg = New Messages.WartenAufPCDFenster.ShowDialogMessage("")
        ' Opening works the same way; if nothing is registered for ShowDialogMessage, nothing
        ' appears.
        WeakReferenceMessenger.Default.Send(Of Messages.WartenAufPCDFenster.ShowDialogMessage)(msg)
    End Sub

    Public Sub WaitCursor()
        Dim msg As Messages.WartenAufPCDFenster.SwitchCursorMessage
        msg = New Messages.WartenAufPCDFenster.SwitchCursorMessage(System.Windows.Input.Cursors.Wait)
        ' The message carries the WPF wait cursor for the view to apply.
        WeakReferenceMessenger.Default.Send(Of Messages.WartenAufPCDFenster.SwitchCursorMessage)(msg)
    End Sub

#Region "PropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        ' Setters pass names as string literals, which must match the property names for bindings
        ' to refresh.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region 'INotifyPropertyChanged

End Class
