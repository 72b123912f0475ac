Imports System.IO

''' <summary>
''' The Starter's own folder in the user's application data, where its settings and its versions
''' file are kept.
''' </summary>
Friend Module DataFolder
    Friend Function FolderPath() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Starter")
    End Function

    Friend Function SettingsFile() As String
        Return Path.Combine(FolderPath(), "Settings.xml")
    End Function

    Friend Function VersionsFile() As String
        Return Path.Combine(FolderPath(), "PCDVersions.verxml")
    End Function
End Module
