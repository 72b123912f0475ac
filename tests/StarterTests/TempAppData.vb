Imports System.IO
Imports Xunit

' The tests below change process-wide state (the application data folder), so none run in parallel.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Points the user's application data folders (XDG_CONFIG_HOME and XDG_DATA_HOME on this machine)
''' at a new empty temporary folder, so tests never touch the real profile.
''' </summary>
Public Module TempAppData
    Public Function Use() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "StarterTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", folder)
        Return folder
    End Function
End Module
