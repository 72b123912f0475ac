Imports System.IO
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports Common.PCDInfo
Imports Starter.Common

''' <summary>
''' Writes the folders of the chosen version (part programs, probes, subprograms, settings) into
''' StarterPfade.json in that version's user files folder, where the launched version reads them.
''' The constructor does the work; the folder and the file are created when missing, and other
''' entries of an existing file are kept. Failures throw.
''' </summary>
Public Class ClsSchreibeStarterPfade

    Public Const FileName As String = "StarterPfade.json"

    Public Sub New(pcdInfo As ClsPCDInfo, version As PCDVersion)
        Directory.CreateDirectory(pcdInfo.PcdUserFilesFolder)
        Dim file = Path.Combine(pcdInfo.PcdUserFilesFolder, FileName)
        Dim paths = If(IO.File.Exists(file), JsonNode.Parse(IO.File.ReadAllText(file)).AsObject(), New JsonObject)
        paths("PPDir") = version.PPDir
        paths("ProbeDir") = version.ProbeDir
        paths("SubProgDir") = version.SubProgDir
        paths("SettingsDir") = version.SettingsDir
        IO.File.WriteAllText(file, paths.ToJsonString(New JsonSerializerOptions With {.WriteIndented = True}))
    End Sub

End Class
