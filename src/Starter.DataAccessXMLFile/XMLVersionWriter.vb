Imports System.IO
Imports Starter.Common

''' <summary>
''' Writes the versions to the file that XMLVersionReader reads at the next start.
''' </summary>
Public Class XMLVersionWriter

    Public Sub SerializePcdmisVersionsToXMLFile(versions As PCDVersions)
        Dim file = New XMLVersionReader(New XMLSettingsReader).FilePath
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        versions.XMLSerialize(file)
    End Sub

End Class
