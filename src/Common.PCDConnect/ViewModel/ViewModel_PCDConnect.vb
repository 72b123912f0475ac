Namespace ViewModel

    ''' <summary>
    ''' View model of the connection to the measuring program, handed to the status bar presenter.
    ''' </summary>
    Public Class ViewModel_PCDConnect
    End Class

End Namespace
