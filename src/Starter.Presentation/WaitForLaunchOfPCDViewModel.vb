' Backs the dialog shown while PCD launches. It takes Settings, Localize and the selected PCD
' version from a parent StarterViewModel and exposes title and label text for binding. It never
' touches the window itself: ShowDialog, CloseDialog and WaitCursor broadcast WaitForLaunchWindow
' messages through the default WeakReferenceMessenger, and whatever view registered for those
' message types acts on them. Title and LabelPCDMISIsLaunching raise PropertyChanged when set, so
' the text can change while the dialog is open. Build it with the parent view model before reading
' SelectedPCDVersion, because that property reads through the parent.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Windows
Imports CommunityToolkit.Mvvm.Messaging
Imports Starter.Common
Imports Starter.Presentation.Messages
Imports Starter.PresentationHelper

Public Class WaitForLaunchOfPCDViewModel
    Implements INotifyPropertyChanged

#Region "Public Fields and Properties"

    ''' <summary>
    ''' Parent view model, set at runtime only by the one-argument constructor, or by the
    ''' parameterless one when running inside a designer.
    ''' </summary>
    Private _StarterViewModel As StarterViewModel
    Public ReadOnly Property StarterViewModel As StarterViewModel
        Get
            Return _StarterViewModel
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Parameterless constructor for the XAML designer; outside design mode it leaves
    ''' StarterViewModel, Settings and Localize as Nothing.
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
            ' Errors are shown in a warning box instead of being thrown, so construction completes
            ' even when it fails.
            System.Windows.MessageBox.Show(ex.Message, MyMethodFullName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' The parameter name hides the field, which is why the assignment below needs Me.
    ''' </summary>
    Sub New(ByVal _StarterViewModel As StarterViewModel)
        Dim MyMethodFullName As String = System.String.Format("{0} - Sub New()", "StarterViewModel")
        Try
            'Start 

            Me._StarterViewModel = _StarterViewModel

            ' Reads through the property, so the field must be assigned first; a Nothing argument
            ' throws here and lands in the catch, leaving Settings and Localize unset.
            Settings = StarterViewModel.Settings

            'Localize
            Localize = StarterViewModel.Localize
            'End

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, MyMethodFullName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

#Region "Fields & Properties"
    ''' <summary>
    ''' Settings and Localize are copied once from the parent and raise no PropertyChanged, so
    ''' bindings don't see a later replacement.
    ''' </summary>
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
            ' Not cached: each read returns the parent's current selection, so a parent must have
            ' been supplied.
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
        Dim msg As Messages.WaitForLaunchWindow.CloseDialogMessage
        ' The message carries an empty string; a receiver registered for CloseDialogMessage on the
        ' default messenger decides how to close the window.
        msg = New Messages.WaitForLaunchWindow.CloseDialogMessage("")
        WeakReferenceMessenger.Default.Send(Of Messages.WaitForLaunchWindow.CloseDialogMessage)(msg)
    End Sub

    Public Sub ShowDialog()
        Dim msg As Messages.WaitForLaunchWindow.ShowDialogMessage
        msg = New Messages.WaitForLaunchWindow.ShowDialogMessage("")
        ' Same pattern for opening: the view subscribed to ShowDialogMessage shows the dialog, and
        ' with no recipient registered the send has no effect.
        WeakReferenceMessenger.Default.Send(Of Messages.WaitForLaunchWindow.ShowDialogMessage)(msg)
    End Sub

    Public Sub WaitCursor()
        Dim msg As Messages.WaitForLaunchWindow.SwitchCursorMessage
        ' Asks the view to switch to the WPF wait cursor by sending it in a SwitchCursorMessage.
        msg = New Messages.WaitForLaunchWindow.SwitchCursorMessage(System.Windows.Input.Cursors.Wait)
        WeakReferenceMessenger.Default.Send(Of Messages.WaitForLaunchWindow.SwitchCursorMessage)(msg)
    End Sub

#Region "Commands"

    'Command_Close
    Protected _Command_CloseDialog As RelayCommand
    Public ReadOnly Property Command_CloseDialog() As RelayCommand
        Get
            ' Created on first read and then reused, so every binding shares one command instance.
            If _Command_CloseDialog Is Nothing Then
                _Command_CloseDialog = New RelayCommand(
                    Sub()
                        'Start
                        Dim MyMethodFullName As String = System.String.Format("{0} - {1}", "StarterViewModel", "Command_CloseDialog")
                        Try

                            ' Executing the command only writes its label to the trace output; it
                            ' sends no CloseDialogMessage.
                            Trace.WriteLine(MyMethodFullName)

                        Catch ex As Exception
                            System.Windows.MessageBox.Show(ex.Message, MyMethodFullName, MessageBoxButton.OK, MessageBoxImage.Warning)
                        End Try
                        'End
                    End Sub,
                    Function()
                        ' CanExecute always returns true, so the bound control is never disabled.
                        Return True
                    End Function)
            End If
            Return _Command_CloseDialog
        End Get
    End Property

#End Region

#Region "PropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        ' Setters pass the property name as a string literal, which must match the property's real
        ' name for bindings to refresh.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region 'INotifyPropertyChanged

End Class
