' Wraps a delegate to run on execute and an optional predicate that decides whether it may run;
' without a predicate the command is always executable. CanExecuteChanged fires only when
' RaiseCanExecuteChanged is called, so owners must call it after the state the predicate reads
' changes.
Imports System.Windows.Input

Namespace SimplePropertyGrid

    ''' <summary>
    ''' Minimal ICommand implementation - replaces CommunityToolkit.Mvvm.Input.RelayCommand
    ''' so the control lib does not need the toolkit as a dependency.
    ''' </summary>
    Friend NotInheritable Class PropertyEntryRelayCommand
        Implements ICommand

        Private ReadOnly _execute As Action(Of Object)
        Private ReadOnly _canExecute As Func(Of Object, Boolean)

        Public Sub New(execute As Action(Of Object), Optional canExecute As Func(Of Object, Boolean) = Nothing)
            MyBase.New()
            ' Failing fast here keeps Execute from invoking a null delegate later.
            If execute Is Nothing Then
                Throw New ArgumentNullException(NameOf(execute))
            End If
            _execute = execute
            _canExecute = canExecute
        End Sub

        Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

        Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            Return _canExecute Is Nothing OrElse _canExecute(parameter)
        End Function

        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            _execute(parameter)
        End Sub

        Public Sub RaiseCanExecuteChanged()
            RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
