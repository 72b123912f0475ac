Imports Starter.Common

''' <summary>
''' Reads the versions from the standard versions file when the settings say to use one and name
''' it, else from the Starter's own versions file.
''' </summary>
Public Class XMLVersionReader
    Implements IVersionReader

    Private ReadOnly _settingsReader As ISettingsReader

    Public Sub New(settingsReader As ISettingsReader)
        _settingsReader = settingsReader
    End Sub

    Public ReadOnly Property FilePath As String
        Get
            Dim settings = _settingsReader.GetSettings()
            If settings.IsReadFromStandardVersionsFile AndAlso Not String.IsNullOrEmpty(settings.StandardVersionsFile) Then
                Return settings.StandardVersionsFile
            End If
            Return VersionsFile()
        End Get
    End Property

    ''' <summary>
    ''' An empty list when the file does not exist yet.
    ''' </summary>
    Public Function GetPcdmisVersions() As PCDVersions Implements IVersionReader.GetPcdmisVersions
        Return PCDVersions.XmlDeserialize(FilePath)
    End Function

    ''' <summary>
    ''' The very instance at IndexLastUsedRadiobutton in versions, or Nothing when the index is out
    ''' of range.
    ''' </summary>
    Public Function GetSelectedVersion(settings As Settings, versions As PCDVersions) As PCDVersion Implements IVersionReader.GetSelectedVersion
        Dim index = settings.IndexLastUsedRadiobutton
        If index < 0 OrElse index >= versions.Count Then Return Nothing
        Return versions(index)
    End Function

End Class
