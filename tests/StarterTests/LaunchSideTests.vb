Imports System.IO
Imports System.Text.Json.Nodes
Imports Common.PCDConnect.PCDConnect
Imports Common.PCDInfo
Imports Starter.Common
Imports Starter.DataAccessPcdmisRegistryJson
Imports Xunit

''' <summary>
''' Tests the launch-side helpers against the PCDLRN.dll in the test output folder. ClsPCDInfo reads
''' that file's version information and builds the user files folder from it.
''' ClsSchreibeStarterPfade merges a version's folders into the JSON file in that folder. PCDConnect
''' finds a running process by the name pcdlrn. Where a path depends on the application data folder,
''' TempAppData.Use is called first.
''' </summary>
Public Class LaunchSideTests

    Private Shared ReadOnly StandIn As String = Path.Combine(AppContext.BaseDirectory, "PCDLRN.dll")

    <Fact>
    Public Sub ClsPCDInfo_ReadsStandInVersion_UserFilesFolderFromIt()
        Dim folder = TempAppData.Use()
        Dim info As New ClsPCDInfo(StandIn)
        Assert.Equal("Starter Stand-in", info.PcdFileVersionInfo.CompanyName)
        Assert.True(info.IsSupportedVersion)
        ' The expected path is the temporary folder, then company, then product, then "1.2", one
        ' level each.
        Assert.Equal(Path.Combine(folder, "Starter Stand-in", "PCDLRN Stand-in", "1.2"), info.PcdUserFilesFolder)
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("   ")>
    <InlineData("/no/such/PCDLRN.EXE")>
    Public Sub ClsPCDInfo_EmptyOrMissingPath_NotSupported(path As String)
        ' A blank or missing path must not throw; the info only reports that there is no version.
        Dim info As New ClsPCDInfo(path)
        Assert.False(info.IsSupportedVersion)
        Assert.Null(info.PcdFileVersionInfo)
    End Sub

    <Fact>
    Public Sub ClsSchreibeStarterPfade_WritesFolders_KeepsOtherEntries()
        TempAppData.Use()
        Dim info As New ClsPCDInfo(StandIn)
        Directory.CreateDirectory(info.PcdUserFilesFolder)
        Dim file = Path.Combine(info.PcdUserFilesFolder, ClsSchreibeStarterPfade.FileName)
        ' The file starts with an unrelated key and an old PPDir, so the test can show that one is
        ' kept and the other overwritten.
        IO.File.WriteAllText(file, "{""Other"": ""kept"", ""PPDir"": ""old""}")

        ' Building the writer is enough to write the file. The arguments run name, startup
        ' options, install dir, probe, PP, sub-program, settings and command file, so "/probes"
        ' must land under ProbeDir.
        Dim writer As New ClsSchreibeStarterPfade(info, New PCDVersion("V", "", StandIn, "/probes", "/pp", "/sub", "/settings", ""))

        Dim json = JsonNode.Parse(IO.File.ReadAllText(file))
        Assert.Equal("kept", json("Other").GetValue(Of String)())
        Assert.Equal({"/pp", "/probes", "/sub", "/settings"},
                     {"PPDir", "ProbeDir", "SubProgDir", "SettingsDir"}.Select(Function(k) json(k).GetValue(Of String)()))
    End Sub

    <Fact>
    Public Sub PCDConnect_FindsProcessNamedPcdlrn()
        ' Assumes no process named pcdlrn runs on the machine before the copy is started.
        Assert.False(IsPCDProcessRunning())
        Assert.Null(Get_PCDProcess())

        Dim copy = Path.Combine(TempAppData.Use(), "pcdlrn")
        ' Copying sleep under the file name pcdlrn gives a process with that name; the argument 30
        ' keeps it alive through the checks.
        IO.File.Copy("/bin/sleep", copy)
        Using started = Process.Start(copy, "30")
            Try
                Assert.True(IsPCDProcessRunning())
                Assert.Equal(started.Id, Get_PCDProcess().Id)
            Finally
                ' Killing and waiting in Finally leaves no pcdlrn process behind for later tests,
                ' even when an assertion fails.
                started.Kill()
                started.WaitForExit()
            End Try
        End Using
    End Sub

End Class
