''' <summary>
''' One installed version of the measuring program, as the user set it up. InstallDir is the path
''' of the executable itself. Equality is by reference: callers find entries with IndexOf.
''' </summary>
Public Class PCDVersion
    Implements ICloneable

    Public Property VersionsName As String = String.Empty
    Public Property StartupOptions As String = String.Empty
    Public Property InstallDir As String = String.Empty
    Public Property ProbeDir As String = String.Empty
    Public Property PPDir As String = String.Empty
    Public Property SubProgDir As String = String.Empty
    Public Property SettingsDir As String = String.Empty
    Public Property ComandFile As String = String.Empty
    Public Property IsCommandFileEnabled As Boolean
    ''' <summary>
    ''' Set at launch from InstallDir.
    ''' </summary>
    Public Property FullPathToExecutable As String = String.Empty

    ''' <summary>
    ''' For the XML serializer.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(versionsName As String, startupOptions As String, installDir As String, probeDir As String,
                   ppDir As String, subProgDir As String, settingsDir As String, comandFile As String)
        Me.VersionsName = versionsName
        Me.StartupOptions = startupOptions
        Me.InstallDir = installDir
        Me.ProbeDir = probeDir
        Me.PPDir = ppDir
        Me.SubProgDir = subProgDir
        Me.SettingsDir = settingsDir
        Me.ComandFile = comandFile
    End Sub

    ''' <summary>
    ''' An independent copy: every field is a string or a Boolean.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
