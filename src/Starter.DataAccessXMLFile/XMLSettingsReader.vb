Imports System.IO
Imports System.Xml.Serialization
Imports Starter.Common

''' <summary>
''' Reads the settings file afresh on every call; a missing file gives the defaults.
''' </summary>
Public Class XMLSettingsReader
    Implements ISettingsReader

    Public Function GetSettings() As Settings Implements ISettingsReader.GetSettings
        If Not File.Exists(SettingsFile()) Then Return New Settings
        Using reader As New StreamReader(SettingsFile())
            Return CType(New XmlSerializer(GetType(Settings)).Deserialize(reader), Settings)
        End Using
    End Function

End Class
