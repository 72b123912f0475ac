Public Interface IVersionReader
    Function GetPcdmisVersions() As PCDVersions
    ''' <summary>
    ''' The entry of versions that the settings name as last used, or Nothing.
    ''' </summary>
    Function GetSelectedVersion(settings As Settings, versions As PCDVersions) As PCDVersion
End Interface

Public Interface ISettingsReader
    Function GetSettings() As Settings
End Interface

Public Interface ISettingsWriter
    Sub SaveSettings(settings As Settings)
End Interface

Public Interface ILogfileReader
    Sub CloseOpenFileStream()
    Sub OpenLogfile()
    Sub OpenLogfileFolder()
End Interface
