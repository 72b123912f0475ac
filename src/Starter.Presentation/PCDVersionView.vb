' Wraps one PCDVersion record as a bindable view model that validates itself, for editing how one
' installed version is launched: the executable, the startup options, several folders and an
' optional command file. Each editable property reads and writes straight through to the wrapped
' PCDVersion. It then calls the overridden SetProperty, which runs data-annotation checks plus
' file and folder existence checks and stores the outcome in an error dictionary exposed through
' INotifyDataErrorInfo. RelayCommands, built on first use, show file or folder pickers, assign the
' choice through those same properties so it is validated, and then write the owning
' StarterViewModel's whole version list to XML through VersionWriter. Other commands open a path
' in the shell, or start SettingsEditor.exe elevated and end the process. Only the two-argument
' constructor sets PCDVersion, StarterViewModel and VersionWriter, and the properties and commands
' depend on them.
Imports System.Diagnostics
Imports System.IO
Imports System.Windows
Imports Starter.Common
Imports Starter.DataAccessXMLFile
Imports Starter.Localization
Imports Starter.PresentationHelper
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Linq
Imports Common.PCDInfo
Imports Common.Presentation.ViewModel

''' <summary>
''' Holds no copy of the version data: every property getter and setter goes through PCDVersion, so
''' edits land on the shared record at once. Validation state lives only in _errors.
''' </summary>
Public Class PCDVersionView
    Inherits ViewModelBaseCommon
    Implements INotifyDataErrorInfo

    ''' <summary>
    ''' Owning view model. It supplies Localize, the PCDVersions list that the commands serialize,
    ''' and CloseDialog.
    ''' </summary>
    Private _StarterViewModel As StarterViewModel
    ''' <summary>
    ''' Required check whose message can be looked up by key. A key of "InstallDir" is swapped for
    ''' the localized "file not found" text, and any other string is used as the message itself.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class LocRequiredAttribute
        Inherits RequiredAttribute

        ''' <summary>
        ''' The message is only set when AllowEmptyStrings is False. With True, as on PPDir, empty
        ''' strings pass and only a Nothing value fails, with the default RequiredAttribute message.
        ''' </summary>
        Public Sub New(AllowEmptyStrings As Boolean, ErrorMessage As String)
            Me.AllowEmptyStrings = AllowEmptyStrings
            If Not AllowEmptyStrings Then
                Dim _Localize As Localize = Nothing
                ' Application.Current is Nothing when no WPF application is running. The lookup is
                ' then skipped and _Localize stays Nothing, so the "InstallDir" case leaves the
                ' message unset.
                If Not (Application.Current Is Nothing) Then
                    _Localize = CType(System.Windows.Application.Current.TryFindResource("LocalizeResource"), Localize)
                End If
                Select Case ErrorMessage
                    Case "InstallDir"
                        If Not _Localize Is Nothing Then
                            Me.ErrorMessage = _Localize.Validation.DateiNichtVorhanden
                        End If
                    Case "SettingsDir"
                        Stop
                    ' Any key without its own case is taken as the literal error text.
                    Case Else
                        Me.ErrorMessage = ErrorMessage
                End Select
            End If
        End Sub
    End Class

    Public Property StarterViewModel As StarterViewModel
        Get
            Return _StarterViewModel
        End Get
        Set(value As StarterViewModel)
            _StarterViewModel = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves PCDVersion, StarterViewModel and VersionWriter as Nothing, so no property or command
    ''' can be used on an instance built this way.
    ''' </summary>
    Sub New()
        ' Nur für XAML Designer
    End Sub

    ''' <summary>
    ''' Any exception during setup is shown in a warning box rather than rethrown, so the caller
    ''' still gets an object, possibly without PCDInfo.
    ''' </summary>
    Sub New(_pcdVersion As PCDVersion,
            _StarterViewModel As StarterViewModel)
        Const conMethodName = "NameOf(PCDVersionView) - Sub New(1)"
        Try

            ' Must come first: every property below reads from and writes to PCDVersion.
            Me.PCDVersion = _pcdVersion
            Me.StarterViewModel = _StarterViewModel
            VersionWriter = New XMLVersionWriter

            ' Assigns the value back to itself so that the setter runs and InstallDir is validated
            ' at load, which shows a missing executable before the user edits anything.
            InstallDir = PCDVersion.InstallDir
            ' CommandFile is only validated at load when the command file is enabled. Otherwise it
            ' keeps no error entry.
            If PCDVersion.IsCommandFileEnabled Then
                CommandFile = PCDVersion.ComandFile
            End If

            ' Built from the executable path as it stands at construction. Later changes to
            ' InstallDir do not rebuild it.
            PCDInfo = New ClsPCDInfo(InstallDir)

        Catch ex As Exception
            ' Uses the constant text as the message box caption.
            MessageBox.Show(ex.Message, conMethodName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Private _PCDVersion As PCDVersion
    Property PCDVersion As PCDVersion
        Get
            Return _PCDVersion
        End Get
        Set(value As PCDVersion)
            _PCDVersion = value
        End Set
    End Property

    ' Zusätzliche Version-Infos über PcdLrn etc lesen
    Private _PCDInfo As ClsPCDInfo
    Property PCDInfo As ClsPCDInfo
        Get
            Return _PCDInfo
        End Get
        Set(value As ClsPCDInfo)
            _PCDInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Each setter follows the same order. It writes the value into PCDVersion, then calls
    ''' SetProperty, whose CallerMemberName argument becomes the property's own name, for example
    ''' "VersionName", so validation knows which rules to apply. Then it raises PropertyChanged
    ''' again.
    ''' </summary>
    <Required>
    Public Property VersionName As String
        Get
            Return PCDVersion.VersionsName
        End Get
        Set(value As String)
            PCDVersion.VersionsName = value
            ' Goes through the override below, so validation runs on every assignment, including
            ' one that does not change the value.
            SetProperty(PCDVersion.VersionsName, value)
            OnPropertyChanged()
        End Set
    End Property

    Public Property StartupOptions As String
        Get
            Return PCDVersion.StartupOptions
        End Get
        Set(value As String)
            PCDVersion.StartupOptions = value
            SetProperty(PCDVersion.StartupOptions, value)
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Holds a full path to the executable, not a folder. ValidateProperty checks it with
    ''' IsValidFilePath and File.Exists.
    ''' </summary>
    <Required>
    Public Property InstallDir As String
        Get
            Return PCDVersion.InstallDir
        End Get
        Set(value As String)
            PCDVersion.InstallDir = value
            SetProperty(PCDVersion.InstallDir, value)
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' AllowEmptyStrings is True, so an empty PPDir is allowed, while Nothing fails validation. A
    ''' non-empty value must also be an existing folder, which ValidateProperty checks.
    ''' </summary>
    <LocRequired(True, "PPDir")>
    Public Property PPDir As String
        Get
            Return PCDVersion.PPDir
        End Get
        Set(value As String)
            PCDVersion.PPDir = value
            SetProperty(PCDVersion.PPDir, value)
            OnPropertyChanged()
        End Set
    End Property

    Public Property ProbeDir As String
        Get
            Return PCDVersion.ProbeDir
        End Get
        Set(value As String)
            PCDVersion.ProbeDir = value
            SetProperty(PCDVersion.ProbeDir, value)
            OnPropertyChanged()
        End Set
    End Property

    Public Property SubProgDir As String
        Get
            Return PCDVersion.SubProgDir
        End Get
        Set(value As String)
            PCDVersion.SubProgDir = value
            SetProperty(PCDVersion.SubProgDir, value)
            OnPropertyChanged()
        End Set
    End Property

    Public Property SettingsDir As String
        Get
            Return PCDVersion.SettingsDir
        End Get
        Set(value As String)
            PCDVersion.SettingsDir = value
            SetProperty(PCDVersion.SettingsDir, value)
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The Required check only runs while IsCommandFileEnabled is True, because ValidateProperty
    ''' skips the annotation check for CommandFile otherwise.
    ''' </summary>
    <Required>
    Public Property CommandFile As String
        Get
            Return PCDVersion.ComandFile
        End Get
        Set(value As String)
            PCDVersion.ComandFile = value
            SetProperty(PCDVersion.ComandFile, value)
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Turning the flag off clears any CommandFile error, and turning it on brings the error back,
    ''' because the setter revalidates CommandFile under the new flag.
    ''' </summary>
    Public Property IsCommandFileEnabled As Boolean
        Get
            Return PCDVersion.IsCommandFileEnabled
        End Get
        Set(value As Boolean)
            PCDVersion.IsCommandFileEnabled = value
            ' Assigns the current value to itself so that CommandFile is revalidated after the
            ' flag changes. The flag must be written before this line for the check to see it.
            CommandFile = PCDVersion.ComandFile
            OnPropertyChanged()
            OnPropertyChanged("CommandFile")
        End Set
    End Property

    ''' <summary>
    ''' Delegates to StarterViewModel, so it needs the two-argument constructor to have run.
    ''' </summary>
    Public ReadOnly Property Localize As Localize
        Get
            Return StarterViewModel.Localize
        End Get
    End Property

    ''' <summary>
    ''' Writes the full version list to XML after each path a command assigns. Only the two-argument
    ''' constructor sets it.
    ''' </summary>
    Property VersionWriter As XMLVersionWriter

    Overrides Function ToString() As String
        ' Pads the name to 40 characters so the base type's text lines up when several versions
        ' are listed, for example "V1" followed by 38 spaces, then " - " and the type name.
        Return $"{PCDVersion.VersionsName.PadRight(40)} - {MyBase.ToString()}"
    End Function

    Private Sub ValidateFilename(_Input As String)
        Const conMethodName = "PCDVersionView"
        Dim conMethodeHeader = $"{conMethodName} - ValidateFilename"
        Try
            Dim _FileInfo = New FileInfo(_Input)

            Dim _Fehlertext = Localize.Validation.DateiNichtVorhanden
            If Not _FileInfo.Exists Then
                Throw New ArgumentException(_Fehlertext)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, conMethodeHeader, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Protected _CommandAssignExecutableFile As RelayCommand = Nothing
    ''' <summary>
    ''' Each command is created on first access and cached in its field, so bindings get the same
    ''' instance every time. Its CanExecute always returns True.
    ''' </summary>
    Public ReadOnly Property CommandAssignExecutableFile As RelayCommand
        Get
            If _CommandAssignExecutableFile Is Nothing Then
                _CommandAssignExecutableFile =
                    New RelayCommand(Sub()

                                         Const conMethodName = "PCDVersionView"
                                         Dim conMethodHeader = $"{conMethodName} - CommandAssignExecutableFile"
                                         Try

                                             Const cBinaryFile As String = "*.exe"

                                             Dim lFilterFiles As String = Localize.FileDialog.FilterExecutableFiles
                                             Dim lFilterExecutables As String = Localize.FileDialog.FilterExecutable

                                             Dim _Dlg = New Microsoft.Win32.OpenFileDialog With {
                                                        .Title = Localize.FileDialog.TitleSelectExecutableFile}
                                             ' Opens the dialog in the folder of the current
                                             ' executable only when that file exists. Otherwise
                                             ' the dialog picks its own start folder.
                                             If File.Exists(PCDVersion.InstallDir) Then
                                                 Dim _File = New FileInfo(PCDVersion.InstallDir)
                                                 _Dlg.InitialDirectory = _File.DirectoryName
                                             End If

                                             _Dlg.CheckFileExists = True
                                             _Dlg.CheckPathExists = True
                                             _Dlg.DefaultExt = "*.exe"
                                             ' Builds two filter entries that both match *.exe,
                                             ' for example "Programs (*.exe)|*.exe|Executables
                                             ' (*.exe)|*.exe", with the two labels taken from
                                             ' Localize.
                                             _Dlg.Filter = $"{lFilterExecutables} (" & cBinaryFile & ")|" &
                                                              cBinaryFile & "|" & $"{lFilterFiles} (" & cBinaryFile & ")|" &
                                                              cBinaryFile

                                             Dim _Result = _Dlg.ShowDialog
                                             ' ShowDialog returns a nullable Boolean. Both False
                                             ' and Nothing count as cancel, and on cancel nothing
                                             ' is changed or saved.
                                             If Not _Result = True Then
                                                 Exit Sub
                                             End If

                                             ' Goes through the property setter, so the new path
                                             ' is validated and bindings are notified before the
                                             ' list is saved.
                                             InstallDir = _Dlg.FileName

                                             ' Saves every version in the owning list, not just
                                             ' this one, so the XML file always matches the full
                                             ' set in memory.
                                             VersionWriter.SerializePcdmisVersionsToXMLFile(StarterViewModel.PCDVersions)

                                         Catch ex As Exception
                                             MessageBox.Show(ex.Message, conMethodHeader, MessageBoxButton.OK, MessageBoxImage.Warning)
                                         End Try
                                     End Sub, Function() True)

            End If
            Return _CommandAssignExecutableFile
        End Get
    End Property

    Protected _CommandAssignProbeFolder As RelayCommand = Nothing
    Public ReadOnly Property CommandAssignProbeFolder As RelayCommand
        Get
            If _CommandAssignProbeFolder Is Nothing Then
                _CommandAssignProbeFolder =
                    New RelayCommand(Sub()
                                         Const conMethodName = "PCDVersionsView"
                                         Dim conMethodHeader = $"{conMethodName} - CommandAssignProbeFolder"
                                         Try
                                             Dim _Dlg = New Ookii.Dialogs.Wpf.VistaFolderBrowserDialog With {
                                                        .Description = Localize.FileDialog.TitleSelectProbeFolder,
                                                        .UseDescriptionForTitle = True}
                                             ' Preselects the current folder only when it is set
                                             ' and exists. Otherwise the dialog opens at its
                                             ' default location.
                                             If Not String.IsNullOrEmpty(ProbeDir) Then
                                                 Dim _Ordner As New DirectoryInfo(ProbeDir)
                                                 If _Ordner.Exists Then
                                                     _Dlg.SelectedPath =
                                                         _Ordner.FullName & "\"
                                                 End If
                                             End If
                                             Dim _Result = _Dlg.ShowDialog()
                                             If Not _Result = True Then
                                                 Exit Sub
                                             End If

                                             ' The validated setter runs first, and the save below
                                             ' writes the list whether or not the new folder
                                             ' produced an error.
                                             ProbeDir = _Dlg.SelectedPath
                                             VersionWriter.SerializePcdmisVersionsToXMLFile(StarterViewModel.PCDVersions)

                                         Catch ex As Exception
                                             MessageBox.Show(ex.Message, conMethodHeader, MessageBoxButton.OK, MessageBoxImage.Warning)
                                         End Try
                                     End Sub, Function() True)

            End If
            Return _CommandAssignProbeFolder
        End Get
    End Property

    Protected _CommandAssignMessprogrammFolder As RelayCommand = Nothing
    Public ReadOnly Property CommandAssignMessprogrammFolder As RelayCommand
        Get
            If _CommandAssignMessprogrammFolder Is Nothing Then
                _CommandAssignMessprogrammFolder =
                    New RelayCommand(Sub()
                                         Const conMethodName = "PCDVersionsView"
                                         Dim conMethodHeader = $"{conMethodName} - CommandAssignMessprogrammFolder"
                                         Try
                                             Dim _Dlg = New Ookii.Dialogs.Wpf.VistaFolderBrowserDialog With {
                                                        .Description = Localize.FileDialog.TitleSelectMessprogrammFolder,
                                                        .UseDescriptionForTitle = True}
                                             ' Same pattern as the probe folder command: preselect
                                             ' PPDir if it exists, assign on OK, then save the
                                             ' whole list.
                                             If Not String.IsNullOrEmpty(PPDir) Then
                                                 Dim _Ordner As New DirectoryInfo(PPDir)
                                                 If _Ordner.Exists Then
                                                     _Dlg.SelectedPath =
                                                         _Ordner.FullName & "\"
                                                 End If
                                             End If
                                             Dim _Result = _Dlg.ShowDialog()
                                             If Not _Result = True Then
                                                 Exit Sub
                                             End If
                                             ' PPDir allows an empty string, but a folder picked
                                             ' here is checked for existence by ValidateProperty.
                                             PPDir = _Dlg.SelectedPath

                                             VersionWriter.SerializePcdmisVersionsToXMLFile(StarterViewModel.PCDVersions)
                                         Catch ex As Exception
                                             MessageBox.Show(ex.Message, conMethodHeader, MessageBoxButton.OK, MessageBoxImage.Warning)
                                         End Try
                                     End Sub, Function() True)

            End If
            Return _CommandAssignMessprogrammFolder
        End Get
    End Property

    Protected _CommandAssignUnterprogrammFolder As RelayCommand = Nothing
    Public ReadOnly Property CommandAssignUnterprogrammFolder As RelayCommand
        Get
            If _CommandAssignUnterprogrammFolder Is Nothing Then
                _CommandAssignUnterprogrammFolder =
                    New RelayCommand(Sub()
                                         Const conMethodName = "PCDVersionsView"
                                         Dim conMethodHeader = $"{conMethodName} - CommandAssignUnterprogrammFolder"
                                         Try
                                             Dim _Dlg = New Ookii.Dialogs.Wpf.VistaFolderBrowserDialog With {
                                                        .Description = Localize.FileDialog.TitleSelectUnterprogrammFolder,
                                                        .UseDescriptionForTitle = True}
                                             ' Preselects the current SubProgDir if it exists. A
                                             ' cancelled dialog leaves the value and the XML file
                                             ' untouched.
                                             If Not String.IsNullOrEmpty(SubProgDir) Then
                                                 Dim _Ordner As New DirectoryInfo(SubProgDir)
                                                 If _Ordner.Exists Then
                                                     _Dlg.SelectedPath =
                                                         _Ordner.FullName & "\"
                                                 End If
                                             End If
                                             Dim _Result = _Dlg.ShowDialog()
                                             If Not _Result = True Then
                                                 Exit Sub
                                             End If

                                             SubProgDir = _Dlg.SelectedPath

                                             VersionWriter.SerializePcdmisVersionsToXMLFile(StarterViewModel.PCDVersions)
                                         Catch ex As Exception
                                             MessageBox.Show(ex.Message, conMethodHeader, MessageBoxButton.OK,
                                                             MessageBoxImage.Warning)
                                         End Try
                                     End Sub, Function() True)

            End If
            Return _CommandAssignUnterprogrammFolder
        End Get
    End Property

    Protected _CommandAssignUserFilesFolder As RelayCommand = Nothing
    Public ReadOnly Property CommandAssignUserFilesFolder As RelayCommand
        Get
            If _CommandAssignUserFilesFolder Is Nothing Then
                _CommandAssignUserFilesFolder =
                    New RelayCommand(Sub()
                                         Const conMethodName = "PCDVersionsView"
                                         Dim conMethodHeader = $"{conMethodName} - CommandAssignUserFilesFolder"
                                         Try
                                             Dim _Dlg = New Ookii.Dialogs.Wpf.VistaFolderBrowserDialog With {
                                                        .Description = Localize.FileDialog.TitleSelectEinstellungenFolder,
                                                        .UseDescriptionForTitle = True}
                                             ' Edits SettingsDir, which has no Required attribute,
                                             ' so only the existence checks in ValidateProperty
                                             ' apply.
                                             If Not String.IsNullOrEmpty(SettingsDir) Then
                                                 Dim _Ordner As New DirectoryInfo(SettingsDir)
                                                 If _Ordner.Exists Then
                                                     _Dlg.SelectedPath =
                                                         _Ordner.FullName & "\"
                                                 End If
                                             End If
                                             Dim _Result = _Dlg.ShowDialog()
                                             If Not _Result = True Then
                                                 Exit Sub
                                             End If
                                             ' Saved right after assignment, like the other picker
                                             ' commands.
                                             SettingsDir = _Dlg.SelectedPath
                                             VersionWriter.SerializePcdmisVersionsToXMLFile(StarterViewModel.PCDVersions)
                                         Catch ex As Exception
                                             MessageBox.Show(ex.Message, conMethodHeader, MessageBoxButton.OK,
                                                             MessageBoxImage.Warning)
                                         End Try
                                     End Sub, Function() True)

            End If
            Return _CommandAssignUserFilesFolder
        End Get
    End Property

    Protected _CommandAssignCommandFile As RelayCommand = Nothing
    ''' <summary>
    ''' Lets the user pick a text command file. The "All files" entry also lets other extensions
    ''' through.
    ''' </summary>
    Public ReadOnly Property CommandAssignCommandFile As RelayCommand
        Get
            If _CommandAssignCommandFile Is Nothing Then
                _CommandAssignCommandFile =
                    New RelayCommand(Sub()
                                         Const conMethodName = "PCDVersionView"
                                         Dim conMethodHeader = $"{conMethodName} - CommandAssignCommandFile"
                                         Try
                                             Dim _Dlg = New Microsoft.Win32.OpenFileDialog

                                             Dim _FilterFiles = Localize.FileDialog.FilterShellCommandFile
                                             Dim _FilterAllFiles = Localize.FileDialog.FilterAllFiles
                                             Dim _Dateiname As String = CommandFile

                                             _Dlg.Title = Localize.FileDialog.TitleSelectShellCommandFile
                                             _Dlg.CheckFileExists = True
                                             _Dlg.CheckPathExists = True
                                             _Dlg.DefaultExt = "*.txt"
                                             _Dlg.Filter = $"{_FilterFiles} (*.txt)|*.txt|{_FilterAllFiles} (*.*)|*.*"

                                             ' Starts in the folder of the current command file
                                             ' when that file exists.
                                             If File.Exists(_Dateiname) Then
                                                 Dim _File As New FileInfo(_Dateiname)
                                                 _Dlg.InitialDirectory = _File.DirectoryName
                                             End If
                                             Dim _Result = _Dlg.ShowDialog
                                             If Not _Result = True Then
                                                 Exit Sub
                                             End If

                                             ' Assigned through the property, so it is checked for
                                             ' existence only while IsCommandFileEnabled is True.
                                             CommandFile = _Dlg.FileName
                                             VersionWriter.SerializePcdmisVersionsToXMLFile(StarterViewModel.PCDVersions)

                                         Catch ex As Exception
                                             MessageBox.Show(ex.Message, conMethodHeader, MessageBoxButton.OK, MessageBoxImage.Warning)
                                         End Try
                                     End Sub, Function() True)

            End If
            Return _CommandAssignCommandFile
        End Get
    End Property

    Protected _CommandOpenCommandFile As RelayCommand = Nothing
    Public ReadOnly Property CommandOpenCommandFile As RelayCommand
        Get
            ' Opens the command file with the program associated with its type.
            If _CommandOpenCommandFile Is Nothing Then
                _CommandOpenCommandFile =
                    New RelayCommand(Sub()
                                         Const conMethodName = "PCDVersionView"
                                         Dim conMethodHeader = $"{conMethodName} - CommandOpenCommandFile"
                                         Try
                                             Trace.WriteLine(DateHelper.GetTimeStampedString("CommandOpenCommandFile"))
                                             If Not String.IsNullOrEmpty(CommandFile) Then
                                                 ' UseShellExecute hands the path to the Windows
                                                 ' shell, which picks the associated application.
                                                 ' ErrorDialog makes the shell show its own error
                                                 ' dialog if the file cannot be opened. An empty
                                                 ' CommandFile does nothing.
                                                 System.Diagnostics.Process.Start(New ProcessStartInfo With {
                                                                                  .ErrorDialog = True,
                                                                                  .FileName = CommandFile,
                                                                                  .UseShellExecute = True})
                                             End If
                                         Catch ex As Exception
                                             MessageBox.Show(ex.Message, conMethodHeader, MessageBoxButton.OK,
                                                             MessageBoxImage.Warning)
                                         End Try
                                     End Sub, Function() True)

            End If
            Return _CommandOpenCommandFile
        End Get
    End Property

    Protected _CommandOpenFolder As RelayCommand = Nothing
    ''' <summary>
    ''' Takes the folder path as the command parameter rather than from a property, so one command
    ''' serves every folder field.
    ''' </summary>
    Public ReadOnly Property CommandOpenFolder As RelayCommand
        Get
            If _CommandOpenFolder Is Nothing Then
                _CommandOpenFolder =
                    New RelayCommand(Sub(Ordnername As String)
                                         Const conMethodName = "PCDVersionView"
                                         Dim conMethodHeader = $"{conMethodName} - CommandOpenFolder"
                                         Try
                                             Trace.WriteLine(DateHelper.GetTimeStampedString("CommandOpenFolder"))
                                             If Not String.IsNullOrEmpty(Ordnername) Then
                                                 ' Passing a folder path to the shell opens it in
                                                 ' Explorer. A Nothing or empty parameter is ignored.
                                                 System.Diagnostics.Process.Start(New ProcessStartInfo With {
                                                                                  .ErrorDialog = True,
                                                                                  .FileName = Ordnername,
                                                                                  .UseShellExecute = True})
                                             End If
                                         Catch ex As Exception
                                             MessageBox.Show(ex.Message, conMethodHeader, MessageBoxButton.OK,
                                                             MessageBoxImage.Warning)
                                         End Try
                                     End Sub, Function() True)

            End If
            Return _CommandOpenFolder
        End Get
    End Property

    Protected _CommandStartPCDSettingsEditor As RelayCommand = Nothing
    ''' <summary>
    ''' Starts SettingsEditor.exe from the folder given as the parameter. It can only run while no
    ''' process named "pcdlrn" exists.
    ''' </summary>
    Public ReadOnly Property CommandStartPCDSettingsEditor As RelayCommand
        Get
            If _CommandStartPCDSettingsEditor Is Nothing Then
                _CommandStartPCDSettingsEditor =
                    New RelayCommand(Sub(Ordnername As String)
                                         Const conMethodName = "PCDVersionView"
                                         Dim conMethodHeader = $"{conMethodName} - CommandStartPCDSettingsEditor"
                                         Try
                                             ' The path is built by plain concatenation, for
                                             ' example "C:\App" becomes
                                             ' "C:\App\SettingsEditor.exe". A trailing separator
                                             ' in the parameter would give a doubled backslash.
                                             Dim ProgrammPCDSETTINGS As String =
                                                     String.Format("{0}\SettingsEditor.exe", Ordnername)

                                             Trace.WriteLine(DateHelper.GetTimeStampedString("CommandStartPCDSettingsEditor"))
                                             If Not String.IsNullOrEmpty(Ordnername) Then
                                                 ' Verb "runas" together with UseShellExecute asks
                                                 ' Windows to start the editor elevated. If the user
                                                 ' declines the prompt, Process.Start throws, the
                                                 ' message box below is shown and the launcher keeps
                                                 ' running.
                                                 System.Diagnostics.Process.Start(New ProcessStartInfo With {
                                                                                  .ErrorDialog = True,
                                                                                  .FileName = ProgrammPCDSETTINGS,
                                                                                  .UseShellExecute = True,
                                                                                  .Verb = "runas"
                                                                                  })

                                                 StarterViewModel.CloseDialog()

                                                 ' Exit(0) ends the whole launcher process right after
                                                 ' the dialog is closed. Without a folder the launcher
                                                 ' stays open.
                                                 System.Environment.Exit(0)
                                             End If

                                         Catch ex As Exception
                                             MessageBox.Show(ex.Message, conMethodHeader, MessageBoxButton.OK,
                                                             MessageBoxImage.Warning)
                                         End Try
                                     End Sub, Function()
                                                  ' CanExecute is false while any process named
                                                  ' "pcdlrn" is found, so the editor cannot be started
                                                  ' alongside it. WPF re-queries this when command
                                                  ' state is refreshed.
                                                  Dim processes = Process.GetProcessesByName("pcdlrn")
                                                  If (processes IsNot Nothing) AndAlso (processes.Length > 0) Then
                                                      Return False
                                                  End If
                                                  Return True
                                              End Function)

            End If
            Return _CommandStartPCDSettingsEditor
        End Get
    End Property

#Region "INotifyDataErrorInfo"

    ''' <summary>
    ''' Maps a property name to its current error messages. A key exists only while that property
    ''' has at least one error, which is what HasErrors relies on.
    ''' </summary>
    Private _errors As New Dictionary(Of String, List(Of String))()

    ' INotifyDataErrorInfo.ErrorsChanged event
    Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) _
         Implements INotifyDataErrorInfo.ErrorsChanged

    ' INotifyDataErrorInfo.GetErrors() method
    Public Function GetErrors(ByVal propertyName As String) As IEnumerable Implements INotifyDataErrorInfo.GetErrors
        ' A Nothing name asks for errors on the whole object. None are kept at that level, so
        ' Nothing is returned, as it is for a property without errors.
        If (propertyName IsNot Nothing) AndAlso _errors.ContainsKey(propertyName) Then
            Return _errors(propertyName)
        End If
        Return Nothing
    End Function

    ' INotifyDataErrorInfo.HasErrors property
    Public ReadOnly Property HasErrors As Boolean Implements INotifyDataErrorInfo.HasErrors
        Get
            ' True as soon as any property has an entry, because ValidateProperty removes a key
            ' once its list would be empty.
            Return _errors.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Runs the base change logic, then validates with the same property name, so every setter that
    ''' calls SetProperty is validated on each assignment.
    ''' </summary>
    Protected Overrides Sub SetProperty(Of T)(ByRef member As T, val As T, <System.Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = Nothing)
        MyBase.SetProperty(member, val, propertyName)
        ValidateProperty(propertyName, val)
    End Sub

    ' Validate the property value and raise the ErrorsChanged event
    Private Sub ValidateProperty(Of T)(ByVal propertyName As String, value As T)
        ' MemberName tells Validator which property's attributes to evaluate, for example
        ' [Required] on "InstallDir" or LocRequired on "PPDir". Properties without attributes
        ' produce no results here.
        Dim validationContext = New ValidationContext(Me)
        validationContext.MemberName = propertyName
        Dim results = New List(Of ValidationResult)()

        ' For CommandFile the annotation check only runs while the feature is enabled. When
        ' disabled, results stays empty and the error entry is removed below.
        Select Case propertyName
            Case "CommandFile"
                If IsCommandFileEnabled Then
                    Validator.TryValidateProperty(value, validationContext, results)
                End If
            Case Else
                Validator.TryValidateProperty(value, validationContext, results)
        End Select
        ' Only the first annotation failure is inspected. When there is one, the custom file and
        ' folder checks in the Else branch are skipped.
        Dim _Result = results.FirstOrDefault()

        If Not _Result Is Nothing Then

            ' The default Required message names the member, for example "The InstallDir field is
            ' required." For an empty string the member name is swapped for the localized label,
            ' when Localize is available.
            Select Case propertyName
                Case "InstallDir"
                    If Not value Is Nothing AndAlso String.IsNullOrEmpty(value.ToString()) AndAlso Not Localize Is Nothing Then
                        _Result.ErrorMessage = _Result.ErrorMessage.Replace(propertyName, Localize.Text.InstallDir)
                    End If
                Case "CommandFile"
                    If Not value Is Nothing AndAlso String.IsNullOrEmpty(value.ToString()) AndAlso Not Localize Is Nothing Then
                        _Result.ErrorMessage = _Result.ErrorMessage.Replace(propertyName, Localize.Text.Befehlszeilendatei)
                    End If
            End Select
        Else

            ' Reached only when the annotations pass. Example: InstallDir "C:\Tools\app.exe"
            ' passes IsValidFilePath, and if File.Exists is False the error reads
            ' "\"C:\Tools\app.exe\" - " followed by the localized "file not found" text.
            Select Case propertyName
                Case "InstallDir"
                    ' An empty InstallDir clears results and records no error in this branch. The
                    ' syntax check runs before the existence check, so a malformed path does not
                    ' reach File.Exists.
                    Dim sDateiname As String = value.ToString()
                    If String.IsNullOrEmpty(sDateiname) Then
                        results.Clear()
                    ElseIf Not IsValidFilePath(sDateiname) Then
                        Dim errorMessage As String = $"""{value.ToString()}"" - {Localize.Validation.DateiNichtVorhanden}"
                        results.Add(New ValidationResult(errorMessage))
                    ElseIf Not IO.File.Exists(sDateiname) Then
                        Dim errorMessage As String = $"""{value.ToString()}"" - {Localize.Validation.DateiNichtVorhanden}"
                        results.Add(New ValidationResult(errorMessage))
                    Else
                        ' Kein Fehler
                    End If
                Case "CommandFile"
                    ' When disabled, a command file is never reported. When enabled, an empty name
                    ' and a missing file both add an error.
                    If IsCommandFileEnabled Then
                        If String.IsNullOrEmpty(value.ToString()) Then
                            Dim errorMessage As String = $"""{InstallDir}"" - {Localize.Validation.DateiNichtVorhanden}"
                            results.Add(New ValidationResult(errorMessage))
                        ElseIf Not New FileInfo(value.ToString()).Exists Then
                            Dim errorMessage As String = $"""{value.ToString()}"" - {Localize.Validation.DateiNichtVorhanden}"
                            results.Add(New ValidationResult(errorMessage))
                        Else
                            ' Kein Fehler
                        End If
                    End If
                ' The four folder properties share these checks: empty means no error, a malformed
                ' path or a missing folder gives the localized "folder not found" text. For
                ' example "C:\Data\CON" fails at the syntax check.
                Case "PPDir", "ProbeDir", "SubProgDir", "SettingsDir"
                    Dim sOrdnername As String = value.ToString()
                    If String.IsNullOrEmpty(sOrdnername) Then
                        results.Clear()
                    ElseIf Not IsValidDirectoryPath(sOrdnername) Then
                        Dim errorMessage As String = $"""{value.ToString()}"" - {Localize.Validation.OrdnerNichtVorhanden}"
                        results.Add(New ValidationResult(errorMessage))
                    ElseIf Not Directory.Exists(sOrdnername) Then
                        Dim errorMessage As String = $"""{value.ToString()}"" - {Localize.Validation.OrdnerNichtVorhanden}"
                        results.Add(New ValidationResult(errorMessage))
                    Else
                        ' Kein Fehler
                    End If
            End Select
        End If

        ' Stores all messages from results, or drops the key, so _errors always reflects the
        ' latest check for this one property.
        If results.Any() Then
            _errors(propertyName) = results.[Select](Function(c) c.ErrorMessage).ToList()
        Else
            _errors.Remove(propertyName)
        End If

        ' Raised after every validation, even when the errors did not change, so bound controls
        ' always read GetErrors again.
        RaiseEvent ErrorsChanged(Me, New DataErrorsChangedEventArgs(propertyName))

    End Sub

#End Region

    ''' <summary>
    ''' Checks if a directory path is valid and safe to create.
    ''' </summary>
    ''' <param name="sDirectoryPath">The directory path to validate.</param>
    ''' <param name="checkExists">If true, also checks if the directory exists.</param>
    ''' <returns>True if the path is valid and safe, False otherwise.</returns>
    Private Function IsValidDirectoryPath(sDirectoryPath As String, Optional checkExists As Boolean = False) As Boolean
        ' Nothing, empty or whitespace-only input fails at once, before anything is trimmed or
        ' split.
        If String.IsNullOrWhiteSpace(sDirectoryPath) Then Return False

        Try
            ' 1. Trim input
            sDirectoryPath = sDirectoryPath.Trim()

            ' 2. Separate the root from the rest of the path
            Dim root As String = Path.GetPathRoot(sDirectoryPath) ' e.g. "C:\" or "\\server\share\"
            ' The root is removed before splitting, so a drive or UNC prefix is never checked as a
            ' folder name. Example: "C:\Data\Prog" gives root "C:\" and remainder "Data\Prog".
            Dim remainder As String = sDirectoryPath
            If Not String.IsNullOrEmpty(root) Then
                remainder = sDirectoryPath.Substring(root.Length)
            End If

            ' 3. Validate the path for invalid chars
            If sDirectoryPath.IndexOfAny(Path.GetInvalidPathChars()) >= 0 Then Return False

            ' 4. Split into parts using both separators, empty entries removed
            Dim separators As Char() = {Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar}
            ' RemoveEmptyEntries only drops zero-length pieces, so doubled separators pass while a
            ' piece of spaces survives and is rejected below. Example: "C:\ \x" gives " " and
            ' fails.
            Dim parts As String() = remainder.Split(separators, StringSplitOptions.RemoveEmptyEntries)

            ' 5. No parts left
            If parts.Length = 0 Then
                ' path is only root -> if checkExists then verify directory exists
                If checkExists Then Return Directory.Exists(sDirectoryPath)
                ' A bare root such as "C:\" or "\\server\share\" counts as valid without checking
                ' that it exists, because the callers here leave checkExists at False.
                Return True
            End If

            ' invalid file name chars
            Dim invalidFileNameChars As Char() = Path.GetInvalidFileNameChars()

            ' Reserved names on Windows (case-insensitive)
            Dim reserved As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"CON", "PRN", "AUX", "NUL"}
            ' Adds COM1 to COM9 and LPT1 to LPT9, giving 22 reserved names in all, compared
            ' without regard to case.
            For i As Integer = 1 To 9
                reserved.Add("COM" & i.ToString())
                reserved.Add("LPT" & i.ToString())
            Next

            ' 6. Validate each directory part:
            For Each part As String In parts

                ' not empty entries
                If String.IsNullOrWhiteSpace(part) Then Return False

                ' length constraints
                If part.Length > 255 Then Return False

                ' invalid characters check
                If part.IndexOfAny(invalidFileNameChars) >= 0 Then Return False

                ' avoid directory names ending with space or dot
                If part.EndsWith(" "c) OrElse part.EndsWith("."c) Then Return False

                ' Check reserved names
                If reserved.Contains(part) Then Return False
            Next

            ' 7. If requested, ensure the directory exists
            If checkExists Then Return Directory.Exists(sDirectoryPath)

            ' Also rejects "." and "..", since both end with a dot. The existence of the folder is
            ' checked separately by ValidateProperty.
            Return True

        Catch
            ' Any exception from the Path calls or string handling is turned into False, so a
            ' malformed path is reported as invalid instead of being thrown.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks if a file path is valid and safe to create.
    ''' </summary>
    ''' <param name="sFilePath">The file path to validate.</param>
    ''' <param name="checkExists">If true, also checks if the file exists.</param>
    ''' <returns>True if the path is valid and safe, False otherwise.</returns>
    Private Function IsValidFilePath(sFilePath As String, Optional checkExists As Boolean = False) As Boolean
        ' Unlike the folder check, this one checks invalid path characters before taking the root,
        ' and a bare root fails because a file name is required.
        If String.IsNullOrWhiteSpace(sFilePath) Then Return False

        Try
            ' 1. Trim input
            sFilePath = sFilePath.Trim()

            ' 2. Validate for invalid chars
            If sFilePath.IndexOfAny(Path.GetInvalidPathChars()) >= 0 Then Return False

            ' Example: "C:\Tools\app.exe" gives root "C:\" and parts {"Tools", "app.exe"}. The
            ' first part is checked as a folder and the last as the file name.
            Dim root As String = Path.GetPathRoot(sFilePath) ' e.g. "C:\" or "\\server\share\"
            Dim remainder As String = sFilePath
            If Not String.IsNullOrEmpty(root) Then
                remainder = sFilePath.Substring(root.Length)
            End If

            Dim separators As Char() = {Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar}
            Dim parts As String() = remainder.Split(separators, StringSplitOptions.RemoveEmptyEntries)

            ' only the root, no file name
            If parts.Length = 0 Then Return False

            ' invalid file name chars
            Dim invalidFileNameChars As Char() = Path.GetInvalidFileNameChars()

            ' Reserved names on Windows (case-insensitive)
            Dim reserved As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"CON", "PRN", "AUX", "NUL"}
            For i As Integer = 1 To 9
                reserved.Add("COM" & i.ToString())
                reserved.Add("LPT" & i.ToString())
            Next

            ' Loops over every part except the last, so a path with one part has no folder parts
            ' to check.
            For i As Integer = 0 To parts.Length - 2
                Dim part As String = parts(i)

                ' 6. Validate each directory part:
                ' not empty entries
                If String.IsNullOrWhiteSpace(part) Then Return False

                ' length constraints
                If part.Length > 255 Then Return False

                ' invalid characters check
                If part.IndexOfAny(invalidFileNameChars) >= 0 Then Return False

                ' avoid directory names ending with space or dot
                If part.EndsWith(" "c) OrElse part.EndsWith("."c) Then Return False

                ' Check reserved names
                If reserved.Contains(part) Then Return False
            Next

            ' 3. Validate filename (last part of path)
            Dim filename As String = parts(parts.Length - 1)

            ' no empty, whitespace, too long, invalid chars
            ' must not end with space or dot
            ' must not be a reserved name
            If String.IsNullOrWhiteSpace(filename) Then Return False
            ' The file name gets the same length, character and trailing space or dot rules as
            ' each folder part.
            If filename.Length > 255 Then Return False
            If filename.IndexOfAny(invalidFileNameChars) >= 0 Then Return False
            If filename.EndsWith(" "c) OrElse filename.EndsWith("."c) Then Return False

            ' Reserved names are matched without the extension, so "C:\x\nul.txt" gives "nul" and
            ' is rejected, while "C:\x\nullify.txt" passes.
            Dim namePart As String = Path.GetFileNameWithoutExtension(filename)
            If reserved.Contains(namePart) Then Return False

            ' 5. Optional existence check
            If checkExists Then
                Return File.Exists(sFilePath)
            End If

            Return True

        Catch
            ' As in the folder check, any exception during parsing yields False, so the caller
            ' reports "file not found" rather than crashing.
            Return False
        End Try
    End Function

End Class
