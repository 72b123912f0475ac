Imports Starter.PresentationHelper
Imports Xunit

Public Class RelayCommandTests

    ' The setup window's OK rests on this: CanExecute(view) hands the view to the can-execute
    ' delegate, which answers from that view's errors.
    <Fact>
    Public Sub CanExecute_HandsParameterToDelegate_AndReturnsItsAnswer()
        Dim seen As Object = Nothing
        Dim command As New RelayCommand(Sub(p)
                                        End Sub, Function(p)
                                                     seen = p
                                                     Return CStr(p) = "valid"
                                                 End Function)
        Assert.True(command.CanExecute("valid"))
        Assert.Same("valid", seen)
        Assert.False(command.CanExecute("invalid"))

        Dim typed As New RelayCommand(Of String)(Sub(s)
                                                 End Sub, Function(s) s.Length = 2)
        Assert.True(typed.CanExecute("ab"))
        Assert.True(New RelayCommand(Sub(p)
                                     End Sub).CanExecute(Nothing))
    End Sub

End Class
