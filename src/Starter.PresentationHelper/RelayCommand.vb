''' <summary>
''' The Starter's name for Common.Helper.nRelayCommand.RelayCommand, which does the work.
''' </summary>
Public Class RelayCommand
    Inherits Common.Helper.nRelayCommand.RelayCommand

    Public Sub New(execute As Action(Of Object), Optional canExecute As Func(Of Object, Boolean) = Nothing)
        MyBase.New(execute, canExecute)
    End Sub

End Class

''' <summary>
''' RelayCommand whose delegates take the parameter as T, for example the event arguments that a
''' window hands on.
''' </summary>
Public Class RelayCommand(Of T)
    Inherits Common.Helper.nRelayCommand.RelayCommand

    Public Sub New(execute As Action(Of T), Optional canExecute As Func(Of T, Boolean) = Nothing)
        MyBase.New(Sub(parameter) execute(DirectCast(parameter, T)),
                   If(canExecute Is Nothing, Nothing, Function(parameter) canExecute(DirectCast(parameter, T))))
    End Sub

End Class
