Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace ViewModel

    ''' <summary>
    ''' Base of the view models: raises PropertyChanged for the property named by the caller.
    ''' </summary>
    Public Class ViewModelBaseCommon
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Assigns the value and raises PropertyChanged on every call, even when the value is
        ''' unchanged, so overrides that validate see each assignment.
        ''' </summary>
        Protected Overridable Sub SetProperty(Of T)(ByRef member As T, val As T, <CallerMemberName> Optional propertyName As String = Nothing)
            member = val
            OnPropertyChanged(propertyName)
        End Sub

        Public Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class
End Namespace
