''' <summary>
''' Finds a running copy of the measuring program (process name "pcdlrn").
''' </summary>
Public Module PCDConnect

    Private Const PCDProcessName As String = "pcdlrn"

    Public Function IsPCDProcessRunning() As Boolean
        Return Get_PCDProcess() IsNot Nothing
    End Function

    ''' <summary>
    ''' The first running process of the program, or Nothing.
    ''' </summary>
    Public Function Get_PCDProcess() As Process
        Return Process.GetProcessesByName(PCDProcessName).FirstOrDefault()
    End Function

    ''' <summary>
    ''' True once that process has a visible main window.
    ''' </summary>
    Public Function IsPCDVisible() As Boolean
        Dim pcdProcess = Get_PCDProcess()
        Return pcdProcess IsNot Nothing AndAlso pcdProcess.MainWindowHandle <> IntPtr.Zero
    End Function

End Module
