' Launches the executable of the selected version and ends the starter process once
' IsPCDProcessRunning and IsPCDVisible both report true, or after a fixed wait.
' LaunchPCDMIS_FromBackGroundWorker runs on the calling thread. It checks the executable and can
' replace a running instance. It reads the command file into pre-launch commands, which run at
' once, and post-launch commands, which are added to the shared list. It then copies user files,
' hides the main view and starts a BackgroundWorker. bwAsync_DoWork starts the executable, sleeps
' for the configured launch timeout and runs the post-launch commands. Its completion starts a 3 s
' poll and a 20 s cutoff timer, and each of them can call Environment.Exit.
Imports System.ComponentModel
Imports System.IO
Imports System.Diagnostics
Imports System.Threading
Imports System.Windows.Forms
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading
Imports Common.PCDConnect.PCDConnect
Imports Common.PCDInfo
Imports Starter.Common
Imports Starter.DataAccessCopyPCDFiles
Imports Starter.DataAccessPcdmisRegistryJson
Imports Starter.Localization
Imports Common.WpfCustomControlLib


Class LaunchPCD
    ''' <summary>
    ''' Created anew on each launch call. Its handlers are attached just before RunWorkerAsync, so
    ''' the worker does nothing until the pre-launch steps have finished.
    ''' </summary>
    Private AsyncWorker As BackgroundWorker
    ''' <summary>
    ''' Holds the same list object the caller passed in, so post-launch lines read from the command
    ''' file are added to the caller's list. The worker thread later iterates that same list.
    ''' </summary>
    Private ShellCommandsToPostProcessed As List(Of String)
    ''' <summary>
    ''' Replaced by a new instance in Start_DispatcherTimer_PCD, so this initial instance never gets
    ''' a Tick handler.
    ''' </summary>
    Private DispatcherTimer_PCD As New DispatcherTimer()
    Private DispatcherTimer_MaxLaunchTimeExceeded As New DispatcherTimer()
    Private _StarterViewModel As StarterViewModel
    Protected Property StarterViewModel() As StarterViewModel
        Get
            Return _StarterViewModel
        End Get
        Set(ByVal value As StarterViewModel)
            _StarterViewModel = value
        End Set
    End Property
    ''' <summary>
    ''' Every other property of this class reads through the stored view model. If it is Nothing,
    ''' the first such read throws a NullReferenceException.
    ''' </summary>
    Public Sub New(_StarterViewModel As StarterViewModel)
        Dim conMethodName As String = $"{NameOf(LaunchPCD)} - Sub New()"
        Try
            Me.StarterViewModel = _StarterViewModel
        Catch ex As Exception
            MessageBox.Show(ex.Message, conMethodName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Re-read on every access, not cached. The worker thread sees whatever SelectedPCDVersionView
    ''' holds at the moment it reads.
    ''' </summary>
    Public ReadOnly Property SelectedPCDVersion As PCDVersion
        Get
            Return StarterViewModel.SelectedPCDVersionView.PCDVersion
        End Get
    End Property

    Public ReadOnly Property Settings As Settings
        Get
            Return StarterViewModel.Settings
        End Get
    End Property

    Public ReadOnly Property Localize As Localize
        Get
            Return StarterViewModel.Localize
        End Get
    End Property

    Public ReadOnly Property WaitForLaunchOfPCDViewModel As WaitForLaunchOfPCDViewModel
        Get
            Return StarterViewModel.WaitForLaunchOfPCDViewModel
        End Get
    End Property

    Public ReadOnly Property WartenAufPCDFensterPresenter As WartenAufPCDFensterViewModel
        Get
            Return StarterViewModel.WartenAufPCDFensterPresenter
        End Get
    End Property


    ''' <summary>
    ''' Precondition: _ShellCommandsToPostProcessed must not be Nothing, because command-file lines
    ''' are added to it. The steps run in a fixed order: validate, replace a running instance, run
    ''' the pre-launch commands, copy user files, then start the worker. Any exception before the
    ''' worker starts shows a warning and the launch stops, with the main view still visible.
    ''' </summary>
    Public Sub LaunchPCDMIS_FromBackGroundWorker(_ShellCommandsToPostProcessed As List(Of String))
        Dim conMethodName As String = $"{NameOf(LaunchPCD)} - {NameOf(LaunchPCDMIS_FromBackGroundWorker)}"
        Try
            Trace.WriteLine(conMethodName)

            AsyncWorker = New BackgroundWorker
            AsyncWorker.WorkerReportsProgress = True
            ShellCommandsToPostProcessed = _ShellCommandsToPostProcessed

            Dim PathToPCDExecutable As String = SelectedPCDVersion.InstallDir
            Dim PCDFile As New FileInfo(PathToPCDExecutable)
            ' InstallDir is used as the path of the executable file itself. FileInfo.Exists is
            ' false for a directory, so a folder path fails here.
            If Not PCDFile.Exists Then Throw New Exception($"{PCDFile.FullName} - doesn't exist")

            Dim PCDExecutableName As String = PCDFile.Name.ToUpper
            ' Stored so that bwAsync_DoWork, on the worker thread, starts the same file that was
            ' checked here.
            SelectedPCDVersion.FullPathToExecutable = PathToPCDExecutable

            Dim PCDInfo As New ClsPCDInfo(PathToPCDExecutable)
            If Not PCDInfo.IsSupportedVersion Then Throw New Exception($"{PathToPCDExecutable} - not supported")

            ' if PCDlrn.exe then test if pcd process is running
            If PCDExecutableName.Contains("PCDLRN.EXE") Then

                ' Only when the file name contains PCDLRN.EXE is the user asked whether the
                ' running instance may be closed.
                If IsPCDProcessRunning() Then
                    Dim Message As String = $"{String.Format(Localize.Message.ErrorPCDIsRunningAlready, PCDFile.Name)}{Environment.NewLine}{Environment.NewLine}{Localize.Message.IsItSaveToCloseThisPCDInstance}"
                    Dim IconFilePath As New Uri("pack://application:,,,/Starter.Presentation;component/Images/StarterIcon.png", UriKind.Absolute)
                    Dim StarterIcon_ImageSource As ImageSource
                    Dim BitmapImage As New BitmapImage()
                    BitmapImage.BeginInit()
                    ' OnLoad reads the image completely at EndInit. Freeze then makes the bitmap
                    ' immutable, so it can be used from any thread.
                    BitmapImage.CacheOption = BitmapCacheOption.OnLoad
                    BitmapImage.UriSource = IconFilePath
                    BitmapImage.EndInit()
                    BitmapImage.Freeze()
                    StarterIcon_ImageSource = BitmapImage
                    Dim BesenImage As ImageSource = CustomMessageBox.Asset("Besen.png")

                    Dim UserAnswer As DialogResult = CustomMessageBox.Show(Message, StarterViewModel.Title, System.Windows.MessageBoxButton.YesNo, BesenImage, StarterViewModel.ForegroundBrush, StarterViewModel.BackgroundBrush, Nothing, Nothing, Nothing, Nothing, StarterIcon_ImageSource, Nothing, 1.2)

                    ' A No ends the whole process with exit code 0. Nothing after Environment.Exit
                    ' runs.
                    If UserAnswer = System.Windows.Forms.DialogResult.No Then
                        StarterViewModel.CloseApplication()
                        Environment.Exit(0)
                        Exit Sub
                    End If

                    Dim ProcessPCD As Process = Get_PCDProcess()
                    If ProcessPCD IsNot Nothing Then
                        ' Kill is followed by WaitForExit, so the old process is gone before the 2
                        ' s pause and before the new instance is started.
                        ProcessPCD.Kill()
                        ProcessPCD.WaitForExit()
                        Thread.Sleep(2000)
                    End If
                End If
            End If

            ' read pre post shell commands
            Dim PreProcessCommandLines As New List(Of String)

            If SelectedPCDVersion.IsCommandFileEnabled Then
                Dim MachineFile As String = SelectedPCDVersion.ComandFile

                ' If the command file is missing, no lines are read and the pre-launch loop runs
                ' over an empty list.
                If My.Computer.FileSystem.FileExists(MachineFile) Then
                    Using MachineFileInputStream As New FileStream(path:=MachineFile, mode:=FileMode.Open, access:=FileAccess.Read, share:=FileShare.Read)
                        Using MachineFileStreamReader As New StreamReader(MachineFileInputStream)
                            While Not MachineFileStreamReader.EndOfStream
                                Dim SingleMachineFileLine As String = MachineFileStreamReader.ReadLine()
                                ' A line is used only if it is non-empty and starts with none of
                                ' '#', space, tab or the listed control characters. Indented lines
                                ' and comment lines are therefore skipped.
                                If Not SingleMachineFileLine.StartsWith("#") And Not SingleMachineFileLine.StartsWith(" ") And Not SingleMachineFileLine.StartsWith(vbTab) And Not SingleMachineFileLine.StartsWith(Chr(13)) And Not SingleMachineFileLine.StartsWith(Chr(0)) And Not SingleMachineFileLine.StartsWith(Chr(10)) And Not SingleMachineFileLine.StartsWith(Chr(11)) And SingleMachineFileLine.Length > 0 Then
                                    If SingleMachineFileLine.StartsWith("$POSTPROCESS ") Then
                                        ' Replace removes every occurrence of "$POSTPROCESS ", not
                                        ' only the prefix. For example, "$POSTPROCESS copy a b"
                                        ' becomes "copy a b".
                                        Dim PostProcessCommandLine As String = SingleMachineFileLine.Replace("$POSTPROCESS ", "")
                                        ShellCommandsToPostProcessed.Add(PostProcessCommandLine)
                                    Else
                                        PreProcessCommandLines.Add(SingleMachineFileLine)
                                    End If
                                End If
                            End While
                        End Using
                    End Using

                    If PreProcessCommandLines.Count > 0 Then Trace.WriteLine($"{conMethodName} - PreProcessCommandLines = {PreProcessCommandLines.Count}")
                End If

                '  run pre process command lines
                Const conTimeoutPreProcessCommand As Integer = 1000
                ' Each command runs through "cmd.exe /C" with no window. Its stdout and stderr are
                ' not redirected, and only the exit code is logged.
                For Each PreProcessCommand In PreProcessCommandLines
                    Try
                        Dim pr As New Process

                        pr.StartInfo.FileName = "cmd.exe"
                        pr.StartInfo.Arguments = "/C " & PreProcessCommand
                        pr.StartInfo.UseShellExecute = False
                        pr.StartInfo.CreateNoWindow = True
                        pr.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                        Trace.WriteLine($"{conMethodName} - {pr.StartInfo.FileName} {pr.StartInfo.Arguments}")
                        Trace.WriteLine($"{conMethodName} - pr.StartInfo.UseShellExecute = {pr.StartInfo.UseShellExecute}, pr.StartInfo.CreateNoWindow = {pr.StartInfo.CreateNoWindow}, pr.StartInfo.WindowStyle = {pr.StartInfo.WindowStyle}")

                        pr.Start()
                        ' The wait lasts at most 1000 ms. A command still running after that is
                        ' not killed, and the loop moves on while it keeps running.
                        Dim exited = pr.WaitForExit(conTimeoutPreProcessCommand)
                        Dim exitCode As Integer = -1
                        If exited Then
                            exitCode = pr.ExitCode
                            Trace.WriteLine($"{conMethodName} - ExitCode = {exitCode}")
                        Else
                            Trace.WriteLine($"{conMethodName} - Pre command timed out before exit.")
                        End If

                    Catch ex As Exception
                        ' A command that fails to start shows its message, and the remaining
                        ' commands still run.
                        MessageBox.Show(ex.Message)
                        Trace.WriteLine(ex.Message)
                    End Try
                Next
            End If


            ' Create version file for PCDLRN.EXE and copy all user files
            Dim SchreibeStarterPfadeJson As ClsSchreibeStarterPfade = New ClsSchreibeStarterPfade(PCDInfo, SelectedPCDVersion)
            Dim copyUserFiles As New clsKopierePCDUserFiles(PCDInfo, SelectedPCDVersion, Localize)
            ' Runs before the worker starts, so the copied user files are in place before the
            ' executable is launched.
            copyUserFiles.KopiereAlleUserDateien()

            AddHandler AsyncWorker.ProgressChanged, AddressOf Me.bwAsync_ProgressChanged
            AddHandler AsyncWorker.RunWorkerCompleted, AddressOf Me.bwAsync_RunWorkerCompleted
            AddHandler AsyncWorker.DoWork, AddressOf Me.bwAsync_DoWork

            ' The main view is hidden and the waiting window is shown while the launch runs in the
            ' background.
            StarterViewModel.Hide()
            WartenAufPCDFensterPresenter.LabelPCDMISIsLaunching = Localize.Progress.PCDIsLaunchingPleaseWait
            WartenAufPCDFensterPresenter.ShowDialog()
            WartenAufPCDFensterPresenter.WaitCursor()

            If AsyncWorker.IsBusy Then
                AsyncWorker.CancelAsync()
            Else
                ' RunWorkerAsync runs bwAsync_DoWork on a thread-pool thread. RunWorkerCompleted
                ' is raised on the synchronization context that was current when RunWorkerAsync
                ' was called.
                AsyncWorker.RunWorkerAsync()
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, conMethodName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub bwAsync_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            AsyncWorker.ReportProgress(1)

            ' Passed to Thread.Sleep, so the value is in milliseconds. The sleep blocks only the
            ' worker thread, not the UI.
            Dim iTimeoutPCDMIS As Integer = Settings.CurrentTimeoutPCDMIS
            Trace.WriteLine($"ProcessStartInfo:{vbCrLf}{vbTab}FullPathToExecutable: {SelectedPCDVersion.FullPathToExecutable}{vbCrLf}{vbTab}StartupOptions: {SelectedPCDVersion.StartupOptions}{vbCrLf}{vbTab}TimeoutPCDMIS: {iTimeoutPCDMIS}")

            ' 24.07.2013
            Dim PCDProcess As New Process
            ' StartupOptions is passed as the argument string, and the window is requested
            ' maximized. Launch is not awaited beyond Start; the fixed sleep that follows is the
            ' only delay before the post-launch commands.
            PCDProcess.StartInfo = New ProcessStartInfo(SelectedPCDVersion.FullPathToExecutable, SelectedPCDVersion.StartupOptions)
            PCDProcess.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
            PCDProcess.Start()
            Trace.WriteLine($"PCDProcess.Start()")

            ' 30-11-2015:
            Thread.Sleep(iTimeoutPCDMIS)

            Trace.WriteLine("Postprocess commands")
            For Each sPostProcessCommand As String In ShellCommandsToPostProcessed
                ' Read again for every command, so each command waits up to the timeout in force
                ' at that moment.
                Dim iTimeoutPostPCDMIS As Integer = Settings.CurrentTimeoutPostPCDMIS
                Trace.WriteLine("sPostProcessCommand : " & sPostProcessCommand)
                Trace.WriteLine("iTimeoutPostPCDMIS  : " & iTimeoutPostPCDMIS)

                Dim pr As New Process

                pr.StartInfo.FileName = "cmd.exe"
                pr.StartInfo.Arguments = "/C " & sPostProcessCommand
                pr.StartInfo.UseShellExecute = False
                pr.StartInfo.CreateNoWindow = True
                pr.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                Trace.WriteLine($"{pr.StartInfo.FileName}{pr.StartInfo.Arguments}")

                pr.Start()
                Dim exited = pr.WaitForExit(iTimeoutPostPCDMIS)
                Dim exitCode As Integer = -1
                If exited Then
                    exitCode = pr.ExitCode
                    Trace.WriteLine($"ExitCode: {exitCode}")
                Else
                    Trace.WriteLine("Postprocess command timed out before exit.")
                End If

                ' A line that cmd.exe does not recognise (exit code 9009) ran nothing, so it is
                ' started once more through Shell, as a program without cmd.exe. A timeout or
                ' another exit code is not run again. With a 5000 ms timeout one command can
                ' therefore take up to 10 s. If Shell fails too, the remaining commands still run.
                If exited AndAlso exitCode = 9009 Then
                    Try
                        Shell(sPostProcessCommand, AppWinStyle.NormalFocus, True, iTimeoutPostPCDMIS)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                        Trace.WriteLine(ex.Message)
                    End Try
                End If
            Next

        Catch ex As Exception
            ' An exception here ends DoWork normally, and any remaining post-launch commands are
            ' skipped. Because it is caught, the completion handler still sees no error and not
            ' cancelled, and so starts both timers.
            MessageBox.Show(ex.Message, "bwAsync_DoWork", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub bwAsync_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Try
            ' Both timers start only when DoWork ended without an error and was not cancelled.
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)
            ElseIf Not e.Cancelled Then
                Start_DispatcherTimer_PCD()
                Start_DispatcherTimer_MaxLaunchTimeExceeded()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Trace.WriteLine("Module_LaunchPCD - Finally()")
        End Try
    End Sub

    Private Sub bwAsync_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Try
            Dim pbLoadProgrammParameter As ProgressBar = CType(e.UserState, ProgressBar)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' The 20 s cutoff ends the process regardless of whether the launched program has appeared.
    ''' With the 3 s poll started alongside it, the poll gets about six checks (3, 6, 9, 12, 15 and
    ''' 18 s) before the cutoff fires.
    ''' </summary>
    Private Sub Start_DispatcherTimer_MaxLaunchTimeExceeded()
        DispatcherTimer_MaxLaunchTimeExceeded = New DispatcherTimer()
        DispatcherTimer_MaxLaunchTimeExceeded.Interval = New TimeSpan(0, 0, 0, 20, 0)
        AddHandler DispatcherTimer_MaxLaunchTimeExceeded.Tick, AddressOf DispatcherTimer_MaxLaunchTimeExceeded_Tick
        DispatcherTimer_MaxLaunchTimeExceeded.IsEnabled = True
    End Sub

    ''' <summary>
    ''' Disables its timer and closes both dialogs before Environment.Exit(0), so the process ends
    ''' with exit code 0 even when the launched window never showed.
    ''' </summary>
    Private Sub DispatcherTimer_MaxLaunchTimeExceeded_Tick(sender As Object, e As EventArgs)
        Dim Methodenname As String = $"{NameOf(LaunchPCD)} - {NameOf(DispatcherTimer_MaxLaunchTimeExceeded_Tick)}"
        Try
            Trace.WriteLine($"{NameOf(LaunchPCD)} - {NameOf(DispatcherTimer_MaxLaunchTimeExceeded_Tick)}")

            DispatcherTimer_MaxLaunchTimeExceeded.IsEnabled = False
            WartenAufPCDFensterPresenter.CloseDialog()
            StarterViewModel.CloseDialog()
            Environment.Exit(0)

        Catch ex As Exception
            MessageBox.Show(ex.Message, Methodenname, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try
    End Sub

    ''' <summary>
    ''' A new timer is created on each call and replaces the field. Its Tick handler runs on the
    ''' dispatcher of the calling thread.
    ''' </summary>
    Private Sub Start_DispatcherTimer_PCD()
        DispatcherTimer_PCD = New DispatcherTimer()
        DispatcherTimer_PCD.Interval = New TimeSpan(0, 0, 0, 3, 0)
        AddHandler DispatcherTimer_PCD.Tick, AddressOf DispatcherTimer_Tick
        DispatcherTimer_PCD.IsEnabled = True
    End Sub

    Private Sub DispatcherTimer_Tick(sender As Object, e As EventArgs)
        Dim Methodenname As String = $"{NameOf(LaunchPCD)} - {NameOf(DispatcherTimer_Tick)}"
        Try
            Trace.WriteLine($"{NameOf(LaunchPCD)} - {NameOf(DispatcherTimer_Tick)}")
            Trace.WriteLine($"{NameOf(LaunchPCD)} - {NameOf(DispatcherTimer_Tick)} {NameOf(IsPCDProcessRunning)}={IsPCDProcessRunning()}")
            Trace.WriteLine($"{NameOf(LaunchPCD)} - {NameOf(DispatcherTimer_Tick)} {NameOf(IsPCDVisible)}={IsPCDVisible()}")

            ' The condition is evaluated again here rather than reusing the logged values. Exit
            ' happens only on a tick where both calls return true. Until then the timer keeps
            ' ticking every 3 s.
            If IsPCDProcessRunning() AndAlso IsPCDVisible() Then
                DispatcherTimer_PCD.IsEnabled = False
                WartenAufPCDFensterPresenter.CloseDialog()
                StarterViewModel.CloseDialog()
                Environment.Exit(0)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, Methodenname, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try
    End Sub

End Class
