' Bindable pair of a text and a visibility for one status bar field, used by the status bar
' presenter for its activity, timer and progress lines. Both setters compare the new value with
' the stored one and raise PropertyChanged only when it changes.
Imports System.ComponentModel
Imports System.Windows

Namespace StatusBarViewModel
    Public Class ViewModel_TextBox
        Implements INotifyPropertyChanged

        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Protected _Text As String
        Protected _Visibility As New Visibility

        ''' <summary>
        ''' A new instance starts Visible with a Nothing text.
        ''' </summary>
        Public Sub New()

            Try
                _Visibility = System.Windows.Visibility.Visible
            Catch ex As Exception

                MessageBox.Show(ex.Message, "ViewModel_TextBox - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub

        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(value As String)
                ' String.Equals accepts Nothing on either side, so setting Nothing twice raises no
                ' event.
                If Not String.Equals(_Text, value) Then
                    _Text = value
                    OnPropertyChanged("Text")
                End If

            End Set
        End Property
        Public Property Visibility As Visibility
            Get
                Return _Visibility
            End Get
            Set(value As Visibility)
                If _Visibility <> value Then
                    _Visibility = value
                    OnPropertyChanged("Visibility")
                End If

            End Set
        End Property
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
