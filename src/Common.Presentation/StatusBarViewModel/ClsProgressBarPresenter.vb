' Holds the bindable state of a status bar progress bar and reports changes through its own
' PropertyChanged event. It can be filled from a status bar info object or from a progress bar
' object, and Reset returns the range to 0 to 100. IsIndeterminate, Visibility, Maximum and Value
' only notify when the value actually changes. Width, Minimum and Text notify on every set.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports CommunityToolkit.Mvvm.ComponentModel
Imports Common.BasisKlassen

Namespace StatusBarViewModel
Public Class ClsProgressBarPresenter
    Implements INotifyPropertyChanged

    Protected _IsIndeterminate As Boolean
    ''' <summary>
    ''' Starts Hidden, so a presenter built with the parameterless constructor is invisible until
    ''' Visibility is set.
    ''' </summary>
    Protected _Visibility As Visibility = Visibility.Hidden
    Protected _Width As Double
    Protected _Minimum As Double
    Protected _Maximum As Double
    ''' <summary>
    ''' Value is kept as a string, and -1 is its starting value before anything assigns it.
    ''' </summary>
    Protected _Value As String = "-1"
    Protected _Text As String = String.Empty

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies visibility, text, indeterminate flag, maximum and value from the info object; Minimum
    ''' and Width keep their defaults. On failure the message is shown and then rethrown, so the
    ''' caller never gets a half-filled presenter.
    ''' </summary>
    Public Sub New(ByVal StatusBarInfo As ClsStatusBarInfo)
        Dim ProcedureName As String = String.Empty
        Try
            ProcedureName = String.Format(CultureInfo.CurrentCulture, "Class {0} - {1}", NameOf(ClsStatusBarPresenter), "Sub New(ByVal StatusBarInfo As StatusBarInfo)")

            Me.Visibility = StatusBarInfo.Visibility
            Me.Text = StatusBarInfo.Text
            Me.IsIndeterminate = StatusBarInfo.IsIndeterminate
            Me.Maximum = StatusBarInfo.PGBMaximum
            Me.Value = CStr(StatusBarInfo.Value)
        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other constructor, IsIndeterminate is not copied here, so it stays False.
    ''' </summary>
    Public Sub New(ByVal Progressbar As ClsProgressbar)
        Dim ProcedureName As String = String.Empty
        Try
            ProcedureName = String.Format(CultureInfo.CurrentCulture, "Class {0} - {1}", NameOf(ClsStatusBarPresenter), "Sub New(ByVal StatusBarInfo As StatusBarInfo)")

            Me.Visibility = Progressbar.Visibility
            Me.Text = Progressbar.Text
            Me.Maximum = Progressbar.Maximum
            Me.Value = CStr(Progressbar.Value)
        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
            Throw
        End Try
    End Sub

    Public Property IsIndeterminate As Boolean
        Set(value As Boolean)
            If _IsIndeterminate <> value Then
                _IsIndeterminate = value
                OnPropertyChanged(NameOf(IsIndeterminate))
            End If
        End Set
        Get
            Return _IsIndeterminate
        End Get
    End Property

    Public Property Visibility As Visibility
        Set(value As Visibility)
            If (_Visibility <> value) Then
                _Visibility = value
                OnPropertyChanged(NameOf(Visibility))
            End If
        End Set
        Get
            Return _Visibility
        End Get
    End Property

    Public Property Width As Double
        Set(value As Double)
            _Width = value
            OnPropertyChanged(NameOf(Width))
        End Set
        Get
            Return _Width
        End Get
    End Property

    Property Minimum As Double
        Set(value As Double)
            _Minimum = value
            OnPropertyChanged(NameOf(Minimum))
        End Set
        Get
            Return _Minimum
        End Get
    End Property

    Public Property Maximum As Double
        Set(value As Double)
            If _Maximum <> value Then
                _Maximum = value
                OnPropertyChanged(NameOf(Maximum))
            End If
        End Set
        Get
            Return _Maximum
        End Get
    End Property

    Public Property Value As String
        Set(value As String)
            ' String.Equals compares ordinally, so "1" and "1.0" count as different and raise a
            ' notification.
            If Not String.Equals(value, _Value) Then
                _Value = value
                OnPropertyChanged(NameOf(Value))
            End If
        End Set
        Get
            Return _Value
        End Get
    End Property

    Public Property Text As String
        Set(value As String)
            _Text = value
            OnPropertyChanged(NameOf(Text))
        End Set
        Get
            Return _Text
        End Get
    End Property

    Public Sub Reset()
        ' Minimum is set after Maximum; if Value is already "0" and Maximum already 100, only
        ' Minimum raises an event.
        Value = CStr(0)
        Maximum = 100.0
        Minimum = 0.0
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        ' RaiseEvent does nothing when no handler is attached, so setters work before any binding
        ' exists.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
End Namespace
