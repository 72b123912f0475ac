' Holds the state a WPF status bar binds to: a main activity line, timer and progress text, two
' progress bars, visibility flags for four items and a slider, a zoom scale, two tooltips, and the
' cancellation source behind an abort button. On construction the instance places itself in the
' application resources under AppStatusBar, when that key already exists, and resets the text and
' bars to an idle look. Callers then push updates through UpdateHauptaktivität,
' UpdateProgressBarOne and UpdateProgressBarTwo. Before a cancellable operation they hand over a
' CancellationTokenSource, which makes Command_Abbruch executable. Every setter raises
' PropertyChanged, and failures in the constructors and update methods are shown in a message box
' instead of being thrown.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Media
Imports Common.BasisKlassen


Namespace StatusBarViewModel
    Public Class ClsStatusBarPresenter
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Prefix for the message box captions in InitializeView and the update methods; the
        ''' constructors build their captions from their own constant instead.
        ''' </summary>
        Private Const ConstClassName As String = "ClsStatusBarPresenter"

        Private _PCDConnectPresenter As PCDConnect.ViewModel.ViewModel_PCDConnect

        ''' <summary>
        ''' Leaves PCDConnectPresenter empty. An exception from InitializeView is shown to the user
        ''' and not rethrown, so construction always completes.
        ''' </summary>
        Public Sub New()
            Const ConstFunctionName As String = "Sub New()"
            Const ConstControlName As String = "StatusBarViewModel"
            Dim ConstErrorMSG As String = $"{ConstControlName}- {ConstFunctionName}"
            Try
                InitializeView()
            Catch ex As Exception
                MessageBox.Show(ex.Message, ConstErrorMSG, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub
        ''' <summary>
        ''' Assigns the presenter through the property before InitializeView, so the field is
        ''' already set when the instance is published as the AppStatusBar resource.
        ''' </summary>
        Public Sub New(_PCDConnectPresenter As PCDConnect.ViewModel.ViewModel_PCDConnect)
            Const ConstFunctionName As String = "Sub New(1)"
            Const ConstControlName As String = "StatusBarViewModel"
            Dim ConstErrorMSG As String = $"{ConstControlName}- {ConstFunctionName}"
            Try
                Me.PCDConnectPresenter = _PCDConnectPresenter
                InitializeView()
            Catch ex As Exception
                MessageBox.Show(ex.Message, ConstErrorMSG, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub


        Public Property PCDConnectPresenter As PCDConnect.ViewModel.ViewModel_PCDConnect
            Get
                Return _PCDConnectPresenter
            End Get
            Set(value As PCDConnect.ViewModel.ViewModel_PCDConnect)
                _PCDConnectPresenter = value
                OnPropertyChanged("PCDConnectPresenter")
            End Set
        End Property
#Region "---StatusBar-Debug-Logging------------------------------------------------------------------------------------"
        ''' <summary>
        ''' Fixed at False; nothing is read to decide it.
        ''' </summary>
        Public Shared ReadOnly Property IsInDebugConfiguration As Boolean
            Get
                Return False
            End Get
        End Property
#End Region


        ''' <summary>
        ''' Each sub-model is created here, so the matching properties are never Nothing unless a
        ''' caller assigns Nothing.
        ''' </summary>
        Protected _Hauptaktivität As New ViewModel_TextBox

        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Timer As New ViewModel_TextBox

        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Progress As New ViewModel_TextBox

        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _ProgressBar As New ClsProgressBarPresenter

        ''' <summary>
        ''' Written together with _CancellationTokenSource by the CancellationTokenSource setter,
        ''' while both getters read _CancellationTokenSource.
        ''' </summary>
        Private _Cts As CancellationTokenSource

        Private _CancellationTokenSource As CancellationTokenSource
        Public Property Hauptaktivität As ViewModel_TextBox
            Get
                Return _Hauptaktivität
            End Get
            Set(value As ViewModel_TextBox)
                _Hauptaktivität = value
                OnPropertyChanged("Hauptaktivität")
            End Set
        End Property
        Public Property Timer As ViewModel_TextBox
            Get
                Return _Timer
            End Get
            Set(value As ViewModel_TextBox)
                _Timer = value
                OnPropertyChanged("Timer")
            End Set
        End Property
        Public Property Progress As ViewModel_TextBox
            Get
                Return _Progress
            End Get
            Set(value As ViewModel_TextBox)
                _Progress = value
                OnPropertyChanged("Progress")
            End Set
        End Property
        Public Property ProgressBar As ClsProgressBarPresenter
            Get
                Return _ProgressBar
            End Get
            Set(value As ClsProgressBarPresenter)
                _ProgressBar = value
                OnPropertyChanged("ProgressBar")
            End Set
        End Property
        ''' <summary>
        ''' Alias of CancellationTokenSource: it reads the same field and writes through that
        ''' setter, so either name raises the notifications for both names and for
        ''' CanCancelOperation.
        ''' </summary>
        Public Property Cts As CancellationTokenSource
            Get
                Return _CancellationTokenSource
            End Get
            Set(value As CancellationTokenSource)
                CancellationTokenSource = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning a source enables the abort command and assigning Nothing disables it. Cts and
        ''' CanCancelOperation are raised too, because their values come from this field.
        ''' </summary>
        Public Property CancellationTokenSource As CancellationTokenSource
            Get
                Return _CancellationTokenSource
            End Get
            Set(value As CancellationTokenSource)
                _CancellationTokenSource = value
                _Cts = value
                OnPropertyChanged("CancellationTokenSource")
                OnPropertyChanged("Cts")
                OnPropertyChanged("CanCancelOperation")
            End Set
        End Property

        ''' <summary>
        ''' True only when a source is set and not yet cancelled. Cancelling a source raises no
        ''' notification by itself, so Command_Abbruch raises this name after calling Cancel.
        ''' </summary>
        Public ReadOnly Property CanCancelOperation As Boolean
            Get
                Return _CancellationTokenSource IsNot Nothing AndAlso Not _CancellationTokenSource.IsCancellationRequested
            End Get
        End Property


        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _ProgressBarTwo As New ClsProgressBarPresenter

        <Browsable(False)> Protected _TooltipPCDConnect As String
        <Browsable(False)> Protected _TooltipPPConnect As String

        ''' <summary>
        ''' All four items and the slider start Visible, and hiding one is up to the caller.
        ''' </summary>
        Private _StatusBarItem0Visibility As Visibility = System.Windows.Visibility.Visible
        Private _StatusBarItem1Visibility As Visibility = System.Windows.Visibility.Visible
        Private _StatusBarItem2Visibility As Visibility = System.Windows.Visibility.Visible
        Private _StatusBarItem3Visibility As Visibility = System.Windows.Visibility.Visible
        Private _SliderVisibility As Visibility = System.Windows.Visibility.Visible
        ''' <summary>
        ''' 100 means no zoom, matching the default scale of 1 of the new ScaleTransform.
        ''' </summary>
        Protected _SliderValue As Double = 100
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _ScaleTransform As New ScaleTransform()

        Public Property ProgressBarTwo As ClsProgressBarPresenter
            Get
                Return _ProgressBarTwo
            End Get
            Set(value As ClsProgressBarPresenter)
                _ProgressBarTwo = value
                OnPropertyChanged("ProgressBarTwo")
            End Set
        End Property
        Public Property TooltipPCDConnect As String
            Get
                Return _TooltipPCDConnect
            End Get
            Set(value As String)
                _TooltipPCDConnect = value
                OnPropertyChanged("TooltipPCDConnect")
            End Set
        End Property
        Public Property TooltipPPConnect As String
            Get
                Return _TooltipPPConnect
            End Get
            Set(value As String)
                _TooltipPPConnect = value
                OnPropertyChanged("TooltipPPConnect")
            End Set
        End Property
        Public Property StatusBarItem0Visibility As Visibility
            Get
                Return _StatusBarItem0Visibility
            End Get
            Set(value As Visibility)
                _StatusBarItem0Visibility = value
                OnPropertyChanged("StatusBarItem0Visibility")
            End Set
        End Property
        Public Property StatusBarItem1Visibility As Visibility
            Get
                Return _StatusBarItem1Visibility
            End Get
            Set(value As Visibility)
                _StatusBarItem1Visibility = value
                OnPropertyChanged("StatusBarItem1Visibility")
            End Set
        End Property
        Public Property StatusBarItem2Visibility As Visibility
            Get
                Return _StatusBarItem2Visibility
            End Get
            Set(value As Visibility)
                _StatusBarItem2Visibility = value
                OnPropertyChanged("StatusBarItem2Visibility")
            End Set
        End Property
        Public Property StatusBarItem3Visibility As Visibility
            Get
                Return _StatusBarItem3Visibility
            End Get
            Set(value As Visibility)
                _StatusBarItem3Visibility = value
                OnPropertyChanged("StatusBarItem3Visibility")
            End Set
        End Property
        Public Property SliderVisibility As Visibility
            Get
                Return _SliderVisibility
            End Get
            Set(value As Visibility)
                _SliderVisibility = value
                OnPropertyChanged("SliderVisibility")
            End Set
        End Property
        Public Property SliderValue As Double
            Get
                Return _SliderValue
            End Get
            Set(value As Double)
                ' Values outside 75 to 200 inclusive are dropped without a notification. Example:
                ' 150 sets ScaleX and ScaleY to 1.5, while 250 leaves the previous value and scale
                ' in place.
                If value >= 75 AndAlso value <= 200 Then
                    _SliderValue = value
                    ' The exposed ScaleTransform object is changed in place, so elements holding
                    ' this instance pick up the new scale.
                    ScaleTransform.ScaleX = value / 100
                    ScaleTransform.ScaleY = value / 100
                    ' The application-wide transform is replaced only when a ScaleTransform is
                    ' already registered under that key. A new instance is stored rather than
                    ' changing the old one, because replacing the dictionary entry is what
                    ' notifies DynamicResource references, and a resource from XAML may be frozen.
                    If TypeOf Application.Current.TryFindResource("AppScaleTransform") Is ScaleTransform Then
                        Application.Current.Resources("AppScaleTransform") = New ScaleTransform(ScaleTransform.ScaleX, ScaleTransform.ScaleY)
                    End If
                    OnPropertyChanged("SliderValue")
                    OnPropertyChanged("ScaleTransform")
                End If
            End Set
        End Property
        Public Property ScaleTransform As ScaleTransform
            Get
                Return _ScaleTransform
            End Get
            Set(value As ScaleTransform)
                _ScaleTransform = value
                OnPropertyChanged("ScaleTransform")
            End Set
        End Property

        ''' <summary>
        ''' Runs once from either constructor, after any presenter has been assigned.
        ''' </summary>
        Private Sub InitializeView()
            Const ConstFunctionName As String = "InitializeView"
            Dim ConstErrorMSG As String = $"{ConstClassName}- {ConstFunctionName}"
            Try
                ' Publishes this instance only when the key is already declared, so XAML that
                ' refers to AppStatusBar reaches the live model; each new instance replaces the
                ' one registered before it.
                If Application.Current IsNot Nothing AndAlso Application.Current.TryFindResource("AppStatusBar") IsNot Nothing Then
                    Application.Current.Resources("AppStatusBar") = Me
                End If

                Hauptaktivität.Visibility = System.Windows.Visibility.Visible 'Sichtbar machen

                ' Idle look: empty timer and progress text and both bars hidden.
                Timer.Text = String.Empty
                Progress.Text = String.Empty
                ProgressBar.Visibility = Visibility.Hidden
                ProgressBarTwo.Visibility = Visibility.Hidden
            Catch ex As Exception
                MessageBox.Show(ex.Message, ConstErrorMSG, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub

        ''' <summary>
        ''' Acts only when the info targets bar ONE, and any other value leaves everything
        ''' unchanged. The value is passed on as a string, and the bar's visibility is not touched
        ''' here, so showing the bar is left to the caller.
        ''' </summary>
        Public Sub UpdateProgressBarOne(StatusBarInfo As ClsStatusBarInfo)
            Const ConstFunctionName As String = "UpdateProgressBarOne"
            Dim ConstErrorMSG As String = $"{ConstClassName}- {ConstFunctionName}"
            Try
                If StatusBarInfo.ForProgressbar = ClsStatusBarInfo.ENUM_PROGRESSBAR.ONE Then
                    ProgressBar.Value = CStr(StatusBarInfo.Value)
                    ' A Nothing text keeps the previous progress text rather than clearing it.
                    If StatusBarInfo.ProgressbarOne.Text IsNot Nothing Then
                        Progress.Text = StatusBarInfo.ProgressbarOne.Text
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, ConstErrorMSG, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub

        ''' <summary>
        ''' The parameter has the same name as the property, so Me is needed to reach the presenter.
        ''' All four fields are copied, including visibility and a Nothing text, so the object
        ''' passed in fully defines bar two.
        ''' </summary>
        Public Sub UpdateProgressBarTwo(ProgressBarTwo As ClsProgressbar)
            Const ConstFunctionName As String = "UpdateProgressBarTwo"
            Dim ConstErrorMSG As String = $"{ConstClassName}- {ConstFunctionName}"
            Try
                Me.ProgressBarTwo.Visibility = ProgressBarTwo.Visibility
                Me.ProgressBarTwo.Maximum = ProgressBarTwo.Maximum
                Me.ProgressBarTwo.Value = CStr(ProgressBarTwo.Value)
                Me.ProgressBarTwo.Text = ProgressBarTwo.Text
            Catch ex As Exception
                MessageBox.Show(ex.Message, ConstErrorMSG, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub
        Public Sub UpdateHauptaktivität(StatusBarInfo As ClsStatusBarInfo)
            Const ConstFunctionName As String = "UpdateHauptaktivität"
            Dim ConstErrorMSG As String = $"{ConstClassName}- {ConstFunctionName}"
            Try
                ' A Nothing activity keeps the current text, so callers can send progress-only
                ' updates without repeating it.
                If StatusBarInfo.Hauptaktivität IsNot Nothing Then
                    Hauptaktivität.Text = StatusBarInfo.Hauptaktivität
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, ConstErrorMSG, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub


#Region "---Command for AbortButton------------------------------------------------------------------------------------"
        ''' <summary>
        ''' Created on first read and then reused, so every binding gets the same command instance.
        ''' </summary>
        Private _Command_Abbruch As Common.Helper.nRelayCommand.RelayCommand
        Public ReadOnly Property Command_Abbruch As Common.Helper.nRelayCommand.RelayCommand
            Get
                If _Command_Abbruch Is Nothing Then

                    _Command_Abbruch = New Common.Helper.nRelayCommand.RelayCommand(Sub(parameter)
                                                                                        Try
                                                                                            ' With no source the null-conditional call does
                                                                                            ' nothing, and the display is still reset. The
                                                                                            ' source is neither disposed nor cleared, so the
                                                                                            ' command stays disabled until a new source is
                                                                                            ' assigned.
                                                                                            CancellationTokenSource?.Cancel()
                                                                                            OnPropertyChanged("CanCancelOperation")
                                                                                            Trace.WriteLine($"User requested cancellation via StatusBar")
                                                                                            ' Uses the localized message from the application
                                                                                            ' resources when one exists, and otherwise the
                                                                                            ' German default text.
                                                                                            Dim text = TryCast(Application.Current?.TryFindResource("Activity_DerVorgangWurdeBeendet"), String)
                                                                                            Hauptaktivität.Text = If(text, "Vorgang wurde abgebrochen")
                                                                                            Progress.Text = String.Empty
                                                                                            ProgressBar.Visibility = Visibility.Hidden
                                                                                            ProgressBarTwo.Visibility = Visibility.Hidden
                                                                                        Catch ex As Exception
                                                                                            MessageBox.Show(ex.Message, "Command_Abbruch", MessageBoxButton.OK, MessageBoxImage.Warning)
                                                                                        End Try
                                                                                    End Sub, Function(a)
                                                                                                 ' Can execute only if a cancellation token source exists and not already cancelled
                                                                                                 Return CancellationTokenSource IsNot Nothing AndAlso Not CancellationTokenSource.IsCancellationRequested
                                                                                             End Function)
                End If
                Return _Command_Abbruch
            End Get
        End Property

#End Region

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' No equality check is made before raising, so assigning the same value again still
        ''' notifies bindings.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class
End Namespace
