Imports System.IO
Imports Starter.Common
Imports Starter.DataAccessXMLFile
Imports Xunit

''' <summary>
''' Tests the XML settings and versions files. Each test first points the application data folder at
''' a new empty folder, so files start out missing. Values written by the writers must come back
''' unchanged through new readers. XMLVersionReader takes its file path from the settings, and
''' GetSelectedVersion picks a version by the saved index.
''' </summary>
Public Class XMLFileTests

    <Fact>
    Public Sub Settings_SavedAreReadBackByNewReader_MissingFileGivesDefaults()
        TempAppData.Use()
        Dim defaults = New XMLSettingsReader().GetSettings()
        ' These are the defaults when no settings file exists; index -1 selects no version, as the
        ' last test shows.
        Assert.Equal("de-DE", defaults.CultureInfoName)
        Assert.False(defaults.IsReadFromStandardVersionsFile)
        Assert.Equal(-1, defaults.IndexLastUsedRadiobutton)

        Dim settings As New Settings With {.CultureInfoName = "cs-CZ", .Language = "cs", .SelectedColorHex = "#FFFAFAD2",
                                           .StandardVersionsFile = "/x/std.verxml", .IndexLastUsedRadiobutton = 2}
        ' Call lets a New expression stand as a statement, since the writer is used only once.
        Call New XMLSettingsWriter().SaveSettings(settings)

        ' A new reader is used, so the values come from the file and not from the first reader.
        Dim read = New XMLSettingsReader().GetSettings()
        Assert.Equal("cs-CZ", read.CultureInfoName)
        Assert.Equal("#FFFAFAD2", read.SelectedColorHex)
        Assert.Equal("/x/std.verxml", read.StandardVersionsFile)
        Assert.Equal(2, read.IndexLastUsedRadiobutton)
    End Sub

    <Fact>
    Public Sub Versions_WrittenAreReadBackInOrder_EmptyFieldsAsEmptyStrings_MissingFileGivesEmptyList()
        TempAppData.Use()
        Dim reader As New XMLVersionReader(New XMLSettingsReader)
        Assert.Empty(reader.GetPcdmisVersions())
        ' Switching the standard file off loads the own file directly, which may never have been written.
        Assert.Empty(PCDVersions.XmlDeserialize(reader.FilePath))

        ' The first version fills every field; the second is empty except for its name, to test
        ' both ways of storing a field.
        Dim first As New PCDVersion("2019 R1", "/o", "C:\PCD\PCDLRN.EXE", "C:\Probes", "C:\PP", "C:\Sub", "C:\Set", "C:\cmd.txt") With {.IsCommandFileEnabled = True}
        Dim versions As New PCDVersions(New List(Of PCDVersion) From {first, New PCDVersion("*New", "", "", "", "", "", "", "")})
        Call New XMLVersionWriter().SerializePcdmisVersionsToXMLFile(versions)

        Dim read = reader.GetPcdmisVersions()
        Assert.Equal({"2019 R1", "*New"}, read.Select(Function(v) v.VersionsName))
        Dim r = read(0)
        Assert.Equal({"/o", "C:\PCD\PCDLRN.EXE", "C:\Probes", "C:\PP", "C:\Sub", "C:\Set", "C:\cmd.txt"},
                     {r.StartupOptions, r.InstallDir, r.ProbeDir, r.PPDir, r.SubProgDir, r.SettingsDir, r.ComandFile})
        Assert.True(r.IsCommandFileEnabled)
        Dim empty = read(1)
        ' Empty fields must come back as empty strings, not Nothing.
        Assert.Equal({"", "", "", "", ""}, {empty.ComandFile, empty.InstallDir, empty.PPDir, empty.ProbeDir, empty.SubProgDir})
    End Sub

    <Fact>
    Public Sub FilePath_FollowsStandardVersionsFileSetting()
        Dim folder = TempAppData.Use()
        Dim standard = Path.Combine(folder, "std.verxml")
        Dim reader As New XMLVersionReader(New XMLSettingsReader)
        ' The own file path is taken while no settings file exists, as a baseline for the two
        ' saves below.
        Dim own = reader.FilePath

        Call New XMLSettingsWriter().SaveSettings(New Settings With {.StandardVersionsFile = standard})
        ' A standard file alone changes nothing; the flag must be set as well.
        Assert.Equal(own, reader.FilePath)

        Call New XMLSettingsWriter().SaveSettings(New Settings With {.StandardVersionsFile = standard, .IsReadFromStandardVersionsFile = True})
        ' The same reader now gives the standard path, so FilePath reads the saved settings on
        ' each access.
        Assert.Equal(standard, reader.FilePath)
    End Sub

    <Fact>
    Public Sub GetSelectedVersion_SameInstanceInRange_NothingOutside()
        Dim versions As New PCDVersions(New List(Of PCDVersion) From {New PCDVersion, New PCDVersion})
        Dim reader As New XMLVersionReader(New XMLSettingsReader)
        ' An index within the list gives the very instance in the list, not a copy.
        Assert.Same(versions(1), reader.GetSelectedVersion(New Settings With {.IndexLastUsedRadiobutton = 1}, versions))
        Assert.Null(reader.GetSelectedVersion(New Settings With {.IndexLastUsedRadiobutton = -1}, versions))
        ' With two versions, -1 and 2 both lie outside 0 to 1 and give Nothing instead of
        ' throwing.
        Assert.Null(reader.GetSelectedVersion(New Settings With {.IndexLastUsedRadiobutton = 2}, versions))
    End Sub

End Class
