Imports System.IO
Imports System.Xml.Serialization
Imports Starter.Common

''' <summary>
''' Writes the settings as XML to the same file that XMLSettingsReader reads back.
''' </summary>
Public Class XMLSettingsWriter
    Implements ISettingsWriter

    Public Sub SaveSettings(settings As Settings) Implements ISettingsWriter.SaveSettings
        ' The folder must exist before StreamWriter opens the file; an existing folder is left
        ' unchanged.
        Directory.CreateDirectory(FolderPath())
        ' This StreamWriter overwrites any earlier settings file.
        Using writer As New StreamWriter(SettingsFile())
            Call New XmlSerializer(GetType(Settings)).Serialize(writer, settings)
        End Using
    End Sub

End Class
