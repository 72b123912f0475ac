' Backs a starter window and its version-setup window. The constructor reads settings and a list
' of version entries. It wraps each entry in a PCDVersionView for binding and keeps the UI
' culture, background color and window position as bindable state. Commands edit the wrapped list:
' reorder, add, copy, paste, remove, load and save. Windows are never referenced directly; every
' request to open, close, resize or change the cursor goes out as a message through
' WeakReferenceMessenger.Default, whose Send runs its recipients before returning. PCDVersions and
' PCDVersionViewList are two views of one list. GetPCDVersionViewList builds the views from
' PCDVersions in order, and CommandSetupVersionsOk rebuilds PCDVersions from the views, so edits
' made in setup reach PCDVersions only at that point.
Imports Common.MTObservableCollection
Imports Common.Presentation.ViewModel
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports CommunityToolkit.Mvvm.Messaging
Imports Starter.Common
Imports Starter.PresentationHelper
Imports Starter.DataAccessXMLFile

Public Class StarterViewModel
    Inherits ViewModelBaseCommon

    ''' <summary>
    ''' Assigned only by the constructor that takes a reader. RefreshVersions and DataReaderType
    ''' read it.
    ''' </summary>
    Protected DataReader As Starter.Common.IVersionReader
    Protected SettingsReader As Starter.Common.ISettingsReader
    Protected SettingsWriter As Starter.Common.ISettingsWriter
    ''' <summary>
    ''' Holds the selection taken when the setup window is opened, so CommandSetupVersionsOk can
    ''' restore it after the list has been rebuilt.
    ''' </summary>
    Private SelectedPCDVersionStorage As PCDVersionView
    ''' <summary>
    ''' Holds a reference to the copied view, not a copy of it. The clone is made only when it is
    ''' pasted.
    ''' </summary>
    Private CutOrCopiedPCDVersionStorage As PCDVersionView
    ''' <summary>
    ''' Nothing until the OK or Cancel command of the color window has run once. Command_SelectColor
    ''' treats Nothing the same as a cancel.
    ''' </summary>
    Private DialogResultSelectColorWindow As Boolean?

    ''' <summary>
    ''' Used as the prefix of every message header, so error boxes and trace lines show which member
    ''' failed.
    ''' </summary>
    Private Const ConstClassName As String = "StarterViewModel"

    ''' <summary>
    ''' Only the design-mode branch assigns anything. Outside a designer, the fields and properties
    ''' keep their declared initial values.
    ''' </summary>
    Public Sub New()
        Dim sMessageHeader = String.Format("{0} - Sub New()", ConstClassName)
        Try
            If System.ComponentModel.DesignerProperties.GetIsInDesignMode(New DependencyObject) Then
                Title = "Starter DesignData"
                SettingsReader = New XMLSettingsReader
                Settings = SettingsReader.GetSettings()

                'selected BackgroundBrush
                Dim color As Color
                ' If the stored hex is empty or cannot be parsed, the declared defaults stay in
                ' place: LightGoldenrodYellow with a black foreground.
                If Not String.IsNullOrWhiteSpace(Settings.SelectedColorHex) AndAlso TryParseColor(Settings.SelectedColorHex, color) Then
                    ' Setting SelectedColor also sets SelectedColorName and, through that setter,
                    ' BackgroundBrush and ForegroundBrush, so the brushes are set before the next
                    ' line runs.
                    Me.SelectedColor = color
                    BackgroundBrush = New SolidColorBrush(SelectedColor)
                End If

                ' The design-time list is read through an XMLVersionReader built on the settings
                ' reader, not through an injected IVersionReader.
                Dim versionReader As New XMLVersionReader(SettingsReader)
                PCDVersions = versionReader.GetPcdmisVersions
                PCDVersionViewList = GetPCDVersionViewList()
                PCDVersionListCollectionView = New ListCollectionView(PCDVersionViewList)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The order of steps matters. Settings must be read before the culture is chosen. PCDVersions
    ''' must be assigned before SelectedPCDVersion, because that setter calls PCDVersions.IndexOf
    ''' and writes into Settings. Localize must exist before ValidateStandardVersionsFile and Title
    ''' use it. Any exception skips all the remaining steps and only shows a message box, so later
    ''' members can stay Nothing.
    ''' </summary>
    Public Sub New(ByVal dataReader As Starter.Common.IVersionReader)

        Dim sMessageHeader = String.Format("{0} - Sub New()", ConstClassName)
        Try
            LogfileWriter = New LogfileWriter
            SettingsReader = New XMLSettingsReader
            Settings = SettingsReader.GetSettings()

            'selected BackgroundBrush
            Dim color As Color
            If Not String.IsNullOrWhiteSpace(Settings.SelectedColorHex) AndAlso TryParseColor(Settings.SelectedColorHex, color) Then
                Me.SelectedColor = color
                BackgroundBrush = New SolidColorBrush(SelectedColor)
            End If

            ' The changed culture name is not written back to the settings here. It only affects
            ' this run, unless a later SaveSettings call persists it.
            If String.Equals(Settings.CultureInfoName, "en_US") Then
                Settings.CultureInfoName = "en-US"    ' FileDialog "Alle Dateien" bei deutscher Sprache => en-US
                MessageBox.Show(String.Format("CultureInfoName = {0}", Settings.CultureInfoName))

            End If
            ' A culture name the runtime does not know makes the CultureInfo constructor throw.
            ' The catch below then skips every later step of the constructor.
            SelectedCultureInfo = New System.Globalization.CultureInfo(Settings.CultureInfoName)

            ' Both cultures are set on the calling thread only. CurrentCulture controls number and
            ' date formatting, and CurrentUICulture controls resource lookup. Other threads keep
            ' their own cultures.
            System.Threading.Thread.CurrentThread.CurrentCulture = SelectedCultureInfo
            System.Threading.Thread.CurrentThread.CurrentUICulture = SelectedCultureInfo
            Trace.WriteLine(String.Format("{0} Thread.CurrentThread.CurrentUICulture = {1}", sMessageHeader, System.Threading.Thread.CurrentThread.CurrentUICulture.Name))

            Localize = New Localization.Localize

            Me.DataReader = dataReader
            Me.PCDVersions = Me.DataReader.GetPcdmisVersions()
            ' GetSelectedVersion gets both the settings and the list, and it may return Nothing.
            ' The check below handles that case.
            SelectedPCDVersion = Me.DataReader.GetSelectedVersion(Me.Settings, Me.PCDVersions)
            PCDVersionViewList = GetPCDVersionViewList()
            PCDVersionListCollectionView = New ListCollectionView(PCDVersionViewList)

            If SelectedPCDVersion IsNot Nothing Then
                ' Relies on GetPCDVersionViewList having built exactly one view per entry, in
                ' PCDVersions order, so an index in PCDVersions is also an index in
                ' PCDVersionViewList. If the returned version is not an element of PCDVersions,
                ' IndexOf gives -1, Item throws, and the catch shows the message.
                SelectedPCDVersionView = PCDVersionViewList.Item(Me.PCDVersions.IndexOf(SelectedPCDVersion))
                ' Stored here as well so that a setup session opened and confirmed without any
                ' selection change restores this same view.
                SelectedPCDVersionStorage = SelectedPCDVersionView
            End If

            SettingsWriter = New XMLSettingsWriter

            ' Both child view models receive this instance, so they can read its selection and
            ' settings.
            WartenAufPCDFensterPresenter = New WartenAufPCDFensterViewModel(Me)
            WaitForLaunchOfPCDViewModel = New WaitForLaunchOfPCDViewModel(Me)
            ' Needs Settings and Localize, which are both set above. It sets the menu header and
            ' the flag that says whether a standard versions file is assigned.
            ValidateStandardVersionsFile()

            Title = String.Format("{0} {1}", Localize.Title.MainWindow, Environment.UserName)

            ' VB relaxed delegate conversion lets the parameterless handler subscribe to an event
            ' that passes sender and arguments. The static SystemEvents event keeps a reference to
            ' this instance while it is subscribed.
            AddHandler Microsoft.Win32.SystemEvents.DisplaySettingsChanged, AddressOf SystemEvents_DisplaySettingsChanged

            ' The pack URI loads the image from the Starter.Presentation assembly's resources.
            MenuItemSelectColorIconImage = New BitmapImage(New Uri("pack://application:,,,/Starter.Presentation;component/Images/ColorPicker.png", UriKind.Absolute))

        Catch ex As Exception
            MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

    End Sub

#Region "Properties Standard Versions"

    ''' <summary>
    ''' Starts as True, so a window bound to it opens above other windows until it is set to False.
    ''' </summary>
    Private _TopMost As Boolean = True
    Public Property TopMost() As Boolean
        Get
            Return _TopMost
        End Get
        Set(value As Boolean)
            _TopMost = value
            OnPropertyChanged("TopMost")
        End Set
    End Property

    Public Property LogfileWriter As ILogfileReader
    Public Property Settings As Settings
    Public Property Title As String
    Public Property Localize As Localization.Localize

    Public Property SelectedCultureInfo As System.Globalization.CultureInfo

    Public Property PCDVersionViewList As ObservableCollection(Of PCDVersionView)
    Public Property PCDVersionsView As PCDVersionsView
    Public Property PCDVersionListCollectionView As ListCollectionView

    Public ReadOnly Property BuildNumber As String
        Get
            Const Format As String = "{0}.{1}.{2}"
            Dim sBuildNumber As String
            If My.Application IsNot Nothing Then
                Dim Version As System.Version = My.Application.Info.Version
                sBuildNumber = String.Format(Format, Version.Major.ToString, Version.Minor.ToString, Version.Build.ToString)
            Else
                sBuildNumber = String.Empty
            End If
            Return sBuildNumber
        End Get
    End Property

    Public Property WaitForLaunchOfPCDViewModel As WaitForLaunchOfPCDViewModel
    Public Property WartenAufPCDFensterPresenter As WartenAufPCDFensterViewModel

#End Region 'Properties Standard Versions end

#Region "Properties Setup Versions"

    ''' <summary>
    ''' Evaluated on every read. Under User Account Control, an unelevated process of an
    ''' administrator usually has a filtered token, so this returns False unless the process is
    ''' elevated.
    ''' </summary>
    Public ReadOnly Property IsUserInAdminRole As Boolean
        Get
            Dim user As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent
            Dim principal As System.Security.Principal.WindowsPrincipal = New System.Security.Principal.WindowsPrincipal(user)
            Dim bUserRoleAdmin As Boolean = principal.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator)
            Trace.WriteLine(String.Format("IsUserInAdminRole = {0}", bUserRoleAdmin))
            Return bUserRoleAdmin
        End Get
    End Property


    ''' <summary>
    ''' Set only by ValidateStandardVersionsFile: True when the path stored in Settings names an
    ''' existing file.
    ''' </summary>
    Private _IsValidStandardVersionsFileAssigned As Boolean = False
    Public Property IsValidStandardVersionsFileAssigned As Boolean
        Get
            Return _IsValidStandardVersionsFileAssigned
        End Get
        Set(value As Boolean)
            _IsValidStandardVersionsFileAssigned = value
            OnPropertyChanged("IsValidStandardVersionsFileAssigned")
        End Set
    End Property

    Private _StandardVersionsFile As String
    Public Property StandardVersionsFile() As String
        Get
            Return _StandardVersionsFile
        End Get
        Set(value As String)
            _StandardVersionsFile = value
            OnPropertyChanged("StandardVersionsFile")
        End Set
    End Property

    ''' <summary>
    ''' Has no backing field. The value lives in Settings, so it is persisted whenever the settings
    ''' are saved.
    ''' </summary>
    Public Property IsReadFromStandardVersionsFile As Boolean
        Get
            Return Settings.IsReadFromStandardVersionsFile
        End Get
        Set(value As Boolean)
            ' Every assignment, even of an unchanged value, saves the settings and reloads the
            ' list. The settings are saved first, and then the list is loaded from the FilePath of
            ' a fresh XMLVersionReader built on SettingsReader.
            Settings.IsReadFromStandardVersionsFile = value
            SettingsWriter.SaveSettings(Settings)
            Dim versionReader As New XMLVersionReader(SettingsReader)
            VersionenAnzeigen(versionReader.FilePath)
            OnPropertyChanged("IsReadFromStandardVersionsFile")
        End Set
    End Property

    Private _LocalizedMenuItemHeaderUseStandardVersionsFile As String
    Public Property LocalizedMenuItemHeaderUseStandardVersionsFile() As String
        Get
            Return _LocalizedMenuItemHeaderUseStandardVersionsFile
        End Get
        Set(value As String)
            _LocalizedMenuItemHeaderUseStandardVersionsFile = value
            OnPropertyChanged("LocalizedMenuItemHeaderUseStandardVersionsFile")
        End Set
    End Property

    ''' <summary>
    ''' Raises no change notification. It is read by CommandAssignStandardVersionsFile to pick the
    ''' dialog's initial folder.
    ''' </summary>
    Private _FileInfoStandardVersionsFile As System.IO.FileInfo
    Public Property FileInfoStandardVersionsFile() As IO.FileInfo
        Get
            Return _FileInfoStandardVersionsFile
        End Get
        Set(value As IO.FileInfo)
            _FileInfoStandardVersionsFile = value
        End Set
    End Property

    Private _PCDVersions As PCDVersions
    Public Property PCDVersions() As PCDVersions
        Get
            Return _PCDVersions
        End Get
        Set(value As PCDVersions)
            _PCDVersions = value
            OnPropertyChanged("PCDVersions")
        End Set
    End Property

    Private _SelectedPCDVersion As PCDVersion
    ''' <summary>
    ''' Requires Settings and PCDVersions to be set. The last-used index is the position of the
    ''' value in PCDVersions, or -1 when the value is Nothing or is not in that list.
    ''' </summary>
    Public Property SelectedPCDVersion() As PCDVersion
        Get
            Return _SelectedPCDVersion
        End Get
        Set(value As PCDVersion)
            _SelectedPCDVersion = value
            Settings.IndexLastUsedRadiobutton = PCDVersions.IndexOf(value)
            OnPropertyChanged("SelectedPCDVersion")
        End Set
    End Property

    Private _SelectedPCDVersionView As PCDVersionView
    ''' <summary>
    ''' Moves the ErrorsChanged subscription from the old view to the new one, so only the current
    ''' selection's validation updates IsValidPCDVersionView through RaiseCanExecuteChanged.
    ''' </summary>
    Public Property SelectedPCDVersionView() As PCDVersionView
        Get
            Return _SelectedPCDVersionView
        End Get
        Set(value As PCDVersionView)
            If _SelectedPCDVersionView IsNot Nothing Then RemoveHandler _SelectedPCDVersionView.ErrorsChanged, AddressOf RaiseCanExecuteChanged
            _SelectedPCDVersionView = value
            ' Assigning Nothing only detaches the old handler. SelectedPCDVersion and the stored
            ' last-used index keep their previous values.
            If value IsNot Nothing Then
                ' SelectedPCDVersion writes an index based on PCDVersions, and the next line
                ' overwrites it with the index in PCDVersionViewList. The two indexes differ after
                ' entries are reordered in setup, until CommandSetupVersionsOk rebuilds
                ' PCDVersions, and the view-list index is the one kept.
                SelectedPCDVersion = value.PCDVersion
                Settings.IndexLastUsedRadiobutton = PCDVersionViewList.IndexOf(value)
                AddHandler value.ErrorsChanged, AddressOf RaiseCanExecuteChanged
            End If
            OnPropertyChanged("SelectedPCDVersionView")
        End Set
    End Property

    ''' <summary>
    ''' Caches the last result of the OK command's CanExecute. CommandNeueVersionHinzufügen sets it
    ''' to False, and CommandVersionEntfernen sets it to True.
    ''' </summary>
    Private _IsValidPCDVersionView As Boolean = True
    Public Property IsValidPCDVersionView() As Boolean
        Get
            Return _IsValidPCDVersionView
        End Get
        Set(ByVal value As Boolean)
            _IsValidPCDVersionView = value
            OnPropertyChanged("IsValidPCDVersionView")
        End Set
    End Property

    ''' <summary>
    ''' Set to True once something has been copied. A paste menu item can bind to it.
    ''' </summary>
    Private _IsPastePCDVersionViewAvailable As Boolean = False
    Public Property IsPastePCDVersionViewAvailable() As Boolean
        Get
            Return _IsPastePCDVersionViewAvailable
        End Get
        Set(value As Boolean)
            _IsPastePCDVersionViewAvailable = value
            OnPropertyChanged("IsPastePCDVersionViewAvailable")
        End Set
    End Property

    Private _MenuItemSelectColorIconImage As ImageSource
    Public Property MenuItemSelectColorIconImage As ImageSource
        Get
            Return _MenuItemSelectColorIconImage
        End Get
        Set(ByVal value As ImageSource)
            _MenuItemSelectColorIconImage = value
            OnPropertyChanged("MenuItemSelectColorIconImage")
        End Set
    End Property

    ''' <summary>
    ''' The setter always raises a change notification and then sets SelectedColorName. That chain
    ''' rebuilds BackgroundBrush and, after it, ForegroundBrush.
    ''' </summary>
    Private _SelectedColor As Color = Colors.LightGoldenrodYellow
    Public Property SelectedColor As Color
        Get
            Return _SelectedColor
        End Get
        Set(ByVal value As Color)
            _SelectedColor = value
            OnPropertyChanged("SelectedColor")
            SelectedColorName = GetColorNameOrHex(value)
        End Set
    End Property

    ''' <summary>
    ''' Holds a color name or a hex string, as produced by GetColorNameOrHex or as typed into a
    ''' bound control.
    ''' </summary>
    Private _SelectedColorName As String = "LightGoldenrodYellow"
    Public Property SelectedColorName As String
        Get
            Return _SelectedColorName
        End Get
        Set(value As String)
            ' An ordinal, case-sensitive comparison. It also stops the re-entry that begins when
            ' the SelectedColor setter assigns this property.
            If (String.Equals(_SelectedColorName, value)) Then Return
            _SelectedColorName = value
            OnPropertyChanged("SelectedColorName")

            Dim color As Color
            ' Writes the backing field instead of the SelectedColor property, so the text the user
            ' entered is not replaced by a canonical name. For example, entering "#FFFF0000" keeps
            ' that text and does not become "Red". If parsing fails, the name is still stored, but
            ' the color stays as it was.
            If TryParseColor(value, color) AndAlso Not _SelectedColor.Equals(color) Then
                _SelectedColor = color
                OnPropertyChanged("SelectedColor")
            End If

            ' Runs even when parsing failed, so the brush is rebuilt from the unchanged color.
            BackgroundBrush = New SolidColorBrush(SelectedColor)
        End Set
    End Property

    Private _BackgroundBrush As Brush = Brushes.LightGoldenrodYellow
    ''' <summary>
    ''' Every assignment recomputes ForegroundBrush, so text keeps its contrast against whatever
    ''' background is set.
    ''' </summary>
    Public Property BackgroundBrush As Brush
        Get
            Return _BackgroundBrush
        End Get
        Set(value As Brush)
            _BackgroundBrush = value
            OnPropertyChanged("BackgroundBrush")

            ForegroundBrush = GetIdealForegroundBrushFromBackground(value)
        End Set
    End Property

    Private _ForegroundBrush As Brush = Brushes.Black
    Public Property ForegroundBrush As Brush
        Get
            Return _ForegroundBrush
        End Get
        Set(value As Brush)
            _ForegroundBrush = value
            OnPropertyChanged("ForegroundBrush")
        End Set
    End Property

    ''' <summary>
    ''' Updated by Command_WindowSizeChanged to mirror the main window's Top after it is docked to
    ''' the bottom of the work area.
    ''' </summary>
    Private _Top As Double = 10000
    Public Property Top As Double
        Get
            Return _Top
        End Get
        Set(ByVal value As Double)
            _Top = value
            OnPropertyChanged("Top")
        End Set
    End Property

    ''' <summary>
    ''' Built once, on the first read, and the same list instance is returned afterwards.
    ''' </summary>
    Private _StandardColorNames As List(Of String)
    Public ReadOnly Property StandardColorNames As List(Of String)
        Get
            ' Sort the color names such as Red, DarkBlue... for display in viewer
            If _StandardColorNames Is Nothing Then
                ' Takes only the public static properties of Colors whose type is Color, and sorts
                ' their names with the default string comparer.
                _StandardColorNames =
                    (From p In GetType(Colors).GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
                    Where p.PropertyType Is GetType(Color)
                    Select p.Name).OrderBy(Function(n) n).ToList()
            End If
            Return _StandardColorNames
        End Get
    End Property

    ''' <summary>
    ''' A brush that is not a SolidColorBrush, such as a gradient, gets black text. Otherwise white
    ''' and black are scored by the contrast ratio (lighter + 0.05) / (darker + 0.05), using
    ''' luminance 1 for white and 0 for black.
    ''' </summary>
    Private Function GetIdealForegroundBrushFromBackground(ByVal bg As Brush) As Brush
        Dim solidColorBg As SolidColorBrush = TryCast(bg, SolidColorBrush)
        If solidColorBg Is Nothing Then Return Brushes.Black

        Dim bgLuminance = GetRelativeLuminance(solidColorBg.Color)
        Dim contrastWhite = (1.0 + 0.05) / (bgLuminance + 0.05)
        Dim contrastBlack = (bgLuminance + 0.05) / (0.0 + 0.05)

        ' White wins when (L + 0.05)² ≤ 0.0525, which is when L is at most about 0.179; a tie goes
        ' to white. Pure red has L = 0.2126, giving 1.05 / 0.2626 = 4.0 for white against 0.2626 /
        ' 0.05 = 5.25 for black, so the text is black. Navy (0, 0, 128) has L ≈ 0.016, so its text
        ' is white.
        Return New SolidColorBrush(If(contrastWhite >= contrastBlack, Colors.White, Colors.Black))
    End Function

    ''' <summary>
    ''' Uses the sRGB relative luminance: each channel is linearized, then weighted 0.2126, 0.7152
    ''' and 0.0722. Alpha is ignored.
    ''' </summary>
    Private Function GetRelativeLuminance(ByVal c As Color) As Double
        ' Luminance is gamma-adjust and perceptual
        Dim RsRGB = c.R / 255.0
        Dim GsRGB = c.G / 255.0
        Dim BsRGB = c.B / 255.0

        ' Channel values up to 0.03928 (about 10 of 255) use the linear segment. Brighter values
        ' use the gamma curve. For example, 128 / 255 = 0.502 becomes about 0.216. The weights add
        ' up to 1, so mid-gray (128, 128, 128) has L ≈ 0.216, which gives black text.
        Dim R = If(RsRGB <= 0.03928, RsRGB / 12.92, Math.Pow((RsRGB + 0.055) / 1.055, 2.4))
        Dim G = If(GsRGB <= 0.03928, GsRGB / 12.92, Math.Pow((GsRGB + 0.055) / 1.055, 2.4))
        Dim B = If(BsRGB <= 0.03928, BsRGB / 12.92, Math.Pow((BsRGB + 0.055) / 1.055, 2.4))

        Return 0.2126 * R + 0.7152 * G + 0.0722 * B
    End Function


    ''' <summary>
    ''' Writes the ByRef color only on success. When it returns False, the caller's variable keeps
    ''' whatever value it had. Null and whitespace input return False at once.
    ''' </summary>
    Private Function TryParseColor(nameOrHex As String, ByRef color As Color) As Boolean
        If String.IsNullOrWhiteSpace(nameOrHex) Then Return False

        ' 1. Try hex first
        Try
            ' ColorConverter accepts hex forms such as "#RRGGBB" and "#AARRGGBB", and also known
            ' color names. A string it cannot read throws, and the empty Catch turns that into a
            ' fall-through to the next attempt.
            Dim recolor = ColorConverter.ConvertFromString(nameOrHex)
            If recolor IsNot Nothing Then
                color = CType(recolor, Color)
                Return True
            End If
        Catch
        End Try

        ' 2. Try standard color name
        Try
            ' A second attempt that looks for a public property of Colors by case-insensitive
            ' name. Any reflection or cast error is swallowed, and the result is False.
            Dim p = GetType(Colors).GetProperties.FirstOrDefault(Function(x) String.Equals(x.Name, nameOrHex, StringComparison.OrdinalIgnoreCase))
            If p IsNot Nothing Then
                color = CType(p.GetValue(Nothing), Color)
                Return True
            End If
        Catch
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Returns the name of the first Colors property with the same ARGB value, in the order
    ''' reflection lists them. Colors with the same value, such as Aqua and Cyan, get whichever name
    ''' comes first. Any other color becomes an eight-digit hex string that includes alpha. For
    ''' example, A 255, R 18, G 52, B 86 gives "#FF123456".
    ''' </summary>
    Private Function GetColorNameOrHex(c As Color) As String
        For Each p In GetType(Colors).GetProperties
            Dim value = CType(p.GetValue(Nothing), Color)
            If value.Equals(c) Then Return p.Name
        Next
        Return $"#{c.A:X2}{c.R:X2}{c.G:X2}{c.B:X2}"
    End Function

    ''' <summary>
    ''' Only writes a trace line, and breaks into an attached debugger, when the display
    ''' configuration changes.
    ''' </summary>
    Private Sub SystemEvents_DisplaySettingsChanged()
        Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "SystemEvents_DisplaySettingsChanged")
        Try
            Trace.WriteLine(sMessageHeader)
            If Debugger.IsAttached Then Debugger.Break()
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Calls CanExecute of the OK command with the view that raised ErrorsChanged. The return value
    ''' is not used. That CanExecute delegate sets IsValidPCDVersionView from the view's HasErrors,
    ''' so this call is what recomputes the flag and raises its change notification.
    ''' </summary>
    Private Sub RaiseCanExecuteChanged(sender As Object, e As EventArgs)
        CommandSetupVersionsOk.CanExecute(sender)
    End Sub

#End Region 'Properties Setup Versions end

#Region " Methods " ' =================================================================================================================

    ''' <summary>
    ''' Closes the log file stream first, if a writer exists. It then stores both the two-letter
    ''' language and the full culture name, saves the settings, and asks the windows to switch by
    ''' message. The thread culture is not changed here. Because Send runs its recipients
    ''' synchronously, the trace line logs whatever culture they leave in place.
    ''' </summary>
    Private Sub SwitchLanguage(_CultureInfo As System.Globalization.CultureInfo)
        Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "SwitchLanguage")
        Try
            LogfileWriter?.CloseOpenFileStream()
            Settings.Language = _CultureInfo.TwoLetterISOLanguageName
            Settings.CultureInfoName = _CultureInfo.Name
            SettingsWriter.SaveSettings(Settings)

            Dim aMessage = New Messages.StarterWindow.SwitchLanguageMessage(_CultureInfo)
            WeakReferenceMessenger.Default.Send(aMessage)

            Trace.WriteLine(String.Format("{0} Thread.CurrentThread.CurrentUICulture = {1}", sMessageHeader, System.Threading.Thread.CurrentThread.CurrentUICulture.Name))
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The flag and the plain localized header are reset first. If no path is stored, or the file
    ''' is missing, they stay reset. Because the header is rebuilt from Localize each time, repeated
    ''' calls never stack file-name suffixes.
    ''' </summary>
    Private Sub ValidateStandardVersionsFile()
        Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "ValidateStandardVersionsFile")
        Try
            IsValidStandardVersionsFileAssigned = False
            LocalizedMenuItemHeaderUseStandardVersionsFile = Localize.MenuItem.UseStandardFile
            If Settings Is Nothing OrElse String.IsNullOrEmpty(Settings.StandardVersionsFile) Then Exit Sub

            ' FileInfo is kept even when the file does not exist. Characters that are invalid in a
            ' path make the constructor throw, and the catch below handles that.
            FileInfoStandardVersionsFile = New FileInfo(Settings.StandardVersionsFile)
            If FileInfoStandardVersionsFile.Exists Then
                IsValidStandardVersionsFileAssigned = True
                ' Appends only the file name, without its folder. For example, an existing file
                ' std.verxml makes the header read "<localized text> (std.verxml)".
                LocalizedMenuItemHeaderUseStandardVersionsFile = String.Format("{0} ({1})", LocalizedMenuItemHeaderUseStandardVersionsFile, FileInfoStandardVersionsFile.Name)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only PCDVersions is replaced. PCDVersionViewList, the views bound to it, and the selection
    ''' are left as they are.
    ''' </summary>
    Public Sub RefreshVersions()
        Me.PCDVersions = DataReader.GetPcdmisVersions()
    End Sub

    ''' <summary>
    ''' Replaces PCDVersions with an empty collection. The view list and the selection are not
    ''' touched.
    ''' </summary>
    Public Sub ClearVersions()
        Me.PCDVersions = New PCDVersions(New List(Of PCDVersion))
    End Sub

    ''' <summary>
    ''' Gives the full type name of the injected reader. DataReader is assigned only by the
    ''' constructor that takes a reader.
    ''' </summary>
    Public ReadOnly Property DataReaderType As String
        Get
            Return Me.DataReader.GetType.ToString
        End Get
    End Property

    ' HideDialog 

    Public Sub Hide()
        ' Runs the same command the window binds to, so code and UI hide the dialog the same way.
        Command_HideDialog.Execute(Nothing)
    End Sub

    ' WaitCursor
    Public Sub WaitCursor()
        ' Sends only the wait cursor. No matching arrow-cursor message is sent from this method.
        Dim message = New Messages.StarterWindow.SwitchCursorMessage(Cursors.Wait)
        WeakReferenceMessenger.Default.Send(message)
    End Sub

    Public Sub CloseDialog()
        ' Both the setup window and the starter window are told to close. The message text is
        ' empty.
        Dim message = New Messages.SetupStarterWindow.CloseDialogMessage("")
        WeakReferenceMessenger.Default.Send(message)

        Dim message2 = New Messages.StarterWindow.CloseDialogMessage("")
        WeakReferenceMessenger.Default.Send(message2)
    End Sub

    ' Read PCDVersions from File and fills up PCDVersionList
    Public Sub VersionenAnzeigen(ByVal dateiname As String)
        ' The wait cursor is sent before loading. The arrow cursor is sent on success, in the
        ' catch, and again in the Finally block, so the cursor is restored whatever happens.
        Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "VersionenAnzeigen")
        Dim WaitCursorMessage As New Messages.SetupStarterWindow.ChangeCursorMessage(Cursors.Wait)
        Dim ArrowCursorMessage As New Messages.SetupStarterWindow.ChangeCursorMessage(Cursors.Arrow)
        Try
            WeakReferenceMessenger.Default.Send(WaitCursorMessage)
            ' The file is read before the current list is cleared, so a file that fails to load
            ' leaves the list as it is.
            Dim loadedVersions = PCDVersions.XmlDeserialize(dateiname)
            ' Empties the old collection object before it is replaced, so any other holder of that
            ' object also sees it as empty.
            PCDVersions.Clear()

            PCDVersions = loadedVersions

            ' Clears the selection first. That detaches the error handler from a view that is
            ' about to be dropped. Because the setter is given Nothing, the stored last-used index
            ' is not changed.
            SelectedPCDVersionView = Nothing
            Dim PCDVersionViewListHelper As MTObservableCollection(Of PCDVersionView) = GetPCDVersionViewList()
            ' The existing PCDVersionViewList instance is refilled instead of being replaced,
            ' because PCDVersionListCollectionView was created over that exact object in the
            ' constructor and would not follow a new one.
            PCDVersionViewList.Clear()

            For Each item As PCDVersionView In PCDVersionViewListHelper
                PCDVersionViewList.Add(item)
            Next
            ' Selects the first loaded entry, which sets the last-used index to 0. An empty file
            ' leaves the selection at Nothing.
            SelectedPCDVersionView = PCDVersionViewList.FirstOrDefault
            ' basiert auf https://stackoverflow.com/questions/22675367/mtobservablecollection-not-updating-datagrid-items
            PCDVersionListCollectionView.Refresh()
            WeakReferenceMessenger.Default.Send(ArrowCursorMessage)

        Catch ex As Exception
            WeakReferenceMessenger.Default.Send(ArrowCursorMessage)
            MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            WeakReferenceMessenger.Default.Send(ArrowCursorMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Closes both windows through messages and then ends the application. Shutdown stops the
    ''' dispatcher, so no later code in the application runs on it.
    ''' </summary>
    Public Sub CloseApplication()
        Dim message = New Messages.SetupStarterWindow.CloseDialogMessage("")
        WeakReferenceMessenger.Default.Send(message)

        Dim message2 = New Messages.StarterWindow.CloseDialogMessage("")
        WeakReferenceMessenger.Default.Send(message2)
        Application.Current.Shutdown()
    End Sub

    ''' <summary>
    ''' Builds one view per entry, in PCDVersions order, and gives each view this instance as its
    ''' owner. If an exception occurs partway, the views built so far are returned after the message
    ''' box. If PCDVersions is Nothing, the list comes back empty.
    ''' </summary>
    Public Function GetPCDVersionViewList() As MTObservableCollection(Of PCDVersionView)
        Dim list As MTObservableCollection(Of PCDVersionView) = New MTObservableCollection(Of PCDVersionView)

        Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "GetPCDVersionViewList")
        Try
            For Each item In PCDVersions
                Dim view As PCDVersionView = New PCDVersionView(item, Me)
                list.Add(view)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Return list
    End Function

#End Region 'Methods end

#Region "Commands Standard Versions"

    Public ReadOnly Property SelectGermanLanguageCommand As RelayCommand
        Get
            Return _SelectGermanLanguageCommand
        End Get
    End Property
    ''' <summary>
    ''' The language commands are field initializers, so they exist as soon as the instance is
    ''' created. Each one passes a fixed culture name to SwitchLanguage and ignores the command
    ''' parameter.
    ''' </summary>
    Dim _SelectGermanLanguageCommand As RelayCommand = New RelayCommand(
       Sub(p) SwitchLanguage(New System.Globalization.CultureInfo("de-DE")))

    Public ReadOnly Property SelectEnglishLanguageCommand As RelayCommand
        Get
            Return Me._SelectEnglishLanguageCommand
        End Get
    End Property
    Dim _SelectEnglishLanguageCommand As RelayCommand = New RelayCommand(
       Sub(p) SwitchLanguage(New System.Globalization.CultureInfo("en-US")))

    Public ReadOnly Property SelectItalianLanguageCommand As RelayCommand
        Get
            Return Me._SelectItalianLanguageCommand
        End Get
    End Property
    Dim _SelectItalianLanguageCommand As RelayCommand = New RelayCommand(
       Sub(p) SwitchLanguage(New System.Globalization.CultureInfo("it-IT")))

    Public ReadOnly Property SelectSpanishLanguageCommand As RelayCommand
        Get
            Return Me._SelectSpanishLanguageCommand
        End Get
    End Property
    Dim _SelectSpanishLanguageCommand As RelayCommand = New RelayCommand(
       Sub(p) SwitchLanguage(New System.Globalization.CultureInfo("es-ES")))

    Public ReadOnly Property SelectPortugueseLanguageCommand As RelayCommand
        Get
            Return Me._SelectPortugueseLanguageCommand
        End Get
    End Property
    Dim _SelectPortugueseLanguageCommand As RelayCommand = New RelayCommand(
       Sub(p) SwitchLanguage(New System.Globalization.CultureInfo("pt-BR")))

    Public ReadOnly Property SelectCzechLanguageCommand As RelayCommand
        Get
            Return Me._SelectCzechLanguageCommand
        End Get
    End Property
    Dim _SelectCzechLanguageCommand As RelayCommand = New RelayCommand(
       Sub(p) SwitchLanguage(New System.Globalization.CultureInfo("cs-CZ")))

    ''' <summary>
    ''' Created on the first read and cached.
    ''' </summary>
    Protected _CommandLaunchPCDVersion As RelayCommand
    Public ReadOnly Property CommandLaunchPCDVersion As RelayCommand
        Get
            If Me._CommandLaunchPCDVersion Is Nothing Then
                Me._CommandLaunchPCDVersion = New RelayCommand(Sub(p)
                                                                   Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "CommandLaunchPCDVersion")
                                                                   Try
                                                                       Trace.WriteLine(sMessageHeader)

                                                                       ' Saves the settings before launching. The last-used
                                                                       ' index written by the selection setters is
                                                                       ' therefore persisted even if the launch fails.
                                                                       SettingsWriter.SaveSettings(Me.Settings)

                                                                       ' Both waiting windows are requested before the
                                                                       ' launch. Each message carries this instance, so
                                                                       ' those windows can bind to its state.
                                                                       Dim aMessageWaitForLaunchWindows = New Messages.WaitForLaunchWindow.CreateWindowInstance(Me)
                                                                       WeakReferenceMessenger.Default.Send(aMessageWaitForLaunchWindows)

                                                                       Dim ShowInstanceOfWartenAufPCDFenster = New Messages.WartenAufPCDFenster.CreateWindowInstance(Me)
                                                                       WeakReferenceMessenger.Default.Send(ShowInstanceOfWartenAufPCDFenster)

                                                                       Dim myLaunchPCD As New LaunchPCD(Me)
                                                                       ' Starts the launch with an empty argument list.
                                                                       myLaunchPCD.LaunchPCDMIS_FromBackGroundWorker(New List(Of String))

                                                                   Catch ex As Exception
                                                                       MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                   End Try
                                                               End Sub, Function() True)
            End If
            Return Me._CommandLaunchPCDVersion
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached. Hide runs this same command.
    ''' </summary>
    Protected _Command_HideDialog As RelayCommand
    Public ReadOnly Property Command_HideDialog() As RelayCommand
        Get
            If Me._Command_HideDialog Is Nothing Then
                Me._Command_HideDialog = New RelayCommand(Sub()
                                                              Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "Command_HideDialog")
                                                              Try
                                                                  Dim message As New Starter.Presentation.Messages.StarterWindow.HideDialogMessage("HideDialog")
                                                                  WeakReferenceMessenger.Default.Send(message)
                                                                  Trace.WriteLine(sMessageHeader)
                                                              Catch ex As Exception
                                                                  MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                              End Try
                                                          End Sub, Function() True)
            End If
            Return Me._Command_HideDialog
        End Get
    End Property

    Private _Command_WindowLoaded As RelayCommand(Of RoutedEventArgs)
    ''' <summary>
    ''' Handles Window.Loaded and requests SizeToContent.WidthAndHeight
    ''' </summary>
    Public ReadOnly Property Command_WindowLoaded As RelayCommand(Of RoutedEventArgs)
        Get
            ' Unlike the cached commands, a new command is built on every read of this property,
            ' and the field keeps only the most recent one.
            _Command_WindowLoaded = New RelayCommand(Of RoutedEventArgs)(
                Sub(e As RoutedEventArgs)
                    Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "Command_WindowLoaded")
                    Try
                        Trace.WriteLine(sMessageHeader)
                        Trace.WriteLine(String.Format("{0}  SizeToContent.WidthAndHeight :{1}", sMessageHeader, SizeToContent.WidthAndHeight))

                        ' The message carries the sizing mode and this instance. The starter
                        ' window applies SizeToContent when it receives it.
                        Dim message = New Messages.StarterWindow.SizeToContentMessage(SizeToContent.WidthAndHeight, Me)
                        Trace.WriteLine(String.Format("{0}  SizeToContentMessage :{1}", sMessageHeader, message))
                        WeakReferenceMessenger.Default.Send(message)
                        WeakReferenceMessenger.Default.Send(message)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                    End Try

                End Sub, Function() True)
            Return Me._Command_WindowLoaded
        End Get
    End Property

    Private _Command_WindowSizeChanged As RelayCommand(Of SizeChangedEventArgs)
    ''' <summary>
    ''' Handles Window.SizeChanged
    ''' </summary>
    ''' <remarks>Named according MVVM Design Pattern Sender EventName ==> Command_EventName</remarks>
    Public ReadOnly Property Command_WindowSizeChanged As RelayCommand(Of SizeChangedEventArgs)
        Get
            ' A new command is built on every read of this property, as with Command_WindowLoaded.
            _Command_WindowSizeChanged = New RelayCommand(Of SizeChangedEventArgs)(
                Sub(e As SizeChangedEventArgs)
                    Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "Command_WindowSizeChanged")
                    Try
                        Trace.WriteLine(sMessageHeader)
                        Trace.WriteLine(String.Format("{0} {1}: e.NewSize.Width={2}, e.NewSize.Height={3}", sMessageHeader, "SizeChangedEventArgs", e.NewSize.Width, e.NewSize.Height))

                        ' SystemParameters.WorkArea is the primary screen's area without the
                        ' taskbar, in WPF device-independent units. Application.Current.MainWindow
                        ' is Nothing until the application has a main window.
                        Dim ArbeitsBereich As System.Windows.Rect = System.Windows.SystemParameters.WorkArea
                        Dim MainWindow As System.Windows.Window = Application.Current.MainWindow
                        '- Left –Offset von der linken Bildschirmkante
                        If MainWindow IsNot Nothing Then
                            ' The window is pinned to the left edge of the work area on every size
                            ' change.
                            MainWindow.Left = ArbeitsBereich.Left
                            ' The window is docked to the bottom of the work area. For example, a
                            ' work area from 0 to 1040 and a window 300 high give Top = 740.
                            MainWindow.Top = ArbeitsBereich.Bottom - e.NewSize.Height
                            ' Copies the docked position into the bindable Top property, so
                            ' bindings that read Top match the window.
                            Me.Top = MainWindow.Top
                            Trace.WriteLine(String.Format("{0} MainWindow.Top= ArbeitsBereich.Bottom({1}) - e.NewSize.Height({2})", sMessageHeader, ArbeitsBereich.Bottom, e.NewSize.Height))
                            ' A maximized window is switched back to Normal and given the work
                            ' area's bounds. The docking above then applies again on the next size
                            ' change.
                            If MainWindow.WindowState = WindowState.Maximized Then
                                ' maximierte Größe wiederherstellen
                                MainWindow.Left = ArbeitsBereich.Left
                                MainWindow.Top = ArbeitsBereich.Top
                                MainWindow.Width = ArbeitsBereich.Width
                                MainWindow.Height = ArbeitsBereich.Height
                                MainWindow.WindowState = WindowState.Normal
                            End If
                        End If

                        ' Screen.WorkingArea comes from Windows Forms and is in physical pixels.
                        ' On a display scaled above 100%, its logged numbers are larger than those
                        ' of the work area, which is in device-independent units.
                        Dim PrimaryScreen As System.Drawing.Rectangle = Forms.Screen.PrimaryScreen.WorkingArea
                        Trace.WriteLine(String.Format("{0} {1}: Left={2}, Top={3}, Width={4}, Height={5}", sMessageHeader, "ArbeitsBereich", ArbeitsBereich.Left, ArbeitsBereich.Top, ArbeitsBereich.Width, ArbeitsBereich.Height))
                        Trace.WriteLine(String.Format("{0} {1}: Left={2}, Top={3}, Width={4}, Height={5}", sMessageHeader, "PrimaryScreen", PrimaryScreen.Left, PrimaryScreen.Top, PrimaryScreen.Width, PrimaryScreen.Height))
                        Trace.WriteLine(String.Format("{0} {1}: Left={2}, Top={3}, Width={4}, Height={5}", sMessageHeader, "MainWindow", MainWindow.Left, MainWindow.Top, MainWindow.Width, MainWindow.Height))

                        Trace.WriteLine(String.Format("{0} {1}:{2}", sMessageHeader, "StarterPresenter.Top", Me.Top))

                    Catch ex As Exception
                        MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                    End Try
                End Sub, Function() True)
            Return Me._Command_WindowSizeChanged
        End Get
    End Property

    'SelectColorWindow
    Protected _Command_OkInSelectColorWindow As RelayCommand
    ''' <summary>
    ''' Created on the first read and cached. The message recipient answers by setting the message's
    ''' DialogResult during Send, and the value is read back right after.
    ''' </summary>
    Public ReadOnly Property Command_OkInSelectColorWindow() As RelayCommand
        Get
            If Me._Command_OkInSelectColorWindow Is Nothing Then
                Me._Command_OkInSelectColorWindow = New RelayCommand(Sub()
                                                                         Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "Command_OkInSelectColorWindow")
                                                                         Try
                                                                             Dim message As New Starter.Presentation.Messages.StarterWindow.OkInSelectColorWindowMessage()
                                                                             WeakReferenceMessenger.Default.Send(message)
                                                                             DialogResultSelectColorWindow = message.DialogResult
                                                                             If DialogResultSelectColorWindow = True Then
                                                                                 ' Always stored as eight-digit ARGB hex, even for
                                                                                 ' named colors. For example, Red becomes
                                                                                 ' "#FFFF0000". On the next start, the constructor
                                                                                 ' reads it back through TryParseColor.
                                                                                 Dim SelectedColorHex As String = $"#{SelectedColor.A:X2}{SelectedColor.R:X2}{SelectedColor.G:X2}{SelectedColor.B:X2}"

                                                                                 Settings.SelectedColorHex = SelectedColorHex
                                                                                 ' The color is saved at once, so it survives even if
                                                                                 ' the main window is closed without another save.
                                                                                 SettingsWriter.SaveSettings(Settings)
                                                                                 BackgroundBrush = New SolidColorBrush(SelectedColor)
                                                                             End If
                                                                             Trace.WriteLine(sMessageHeader)
                                                                         Catch ex As Exception
                                                                             MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                         End Try
                                                                     End Sub, Function() True)
            End If
            Return Me._Command_OkInSelectColorWindow
        End Get
    End Property

    'SelectColorWindow
    Protected _Command_CancelInSelectColorWindow As RelayCommand
    Public ReadOnly Property Command_CancelInSelectColorWindow() As RelayCommand
        Get
            If Me._Command_CancelInSelectColorWindow Is Nothing Then
                ' Created on the first read and cached. It records the DialogResult the recipient
                ' sets on the cancel message, which Command_SelectColor checks afterwards.
                Me._Command_CancelInSelectColorWindow = New RelayCommand(Sub()
                                                                             Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "Command_CancelInSelectColorWindow")
                                                                             Try
                                                                                 Dim message As New Starter.Presentation.Messages.StarterWindow.CancelInSelectColorWindowMessage()
                                                                                 WeakReferenceMessenger.Default.Send(message)
                                                                                 DialogResultSelectColorWindow = message.DialogResult
                                                                                 Trace.WriteLine(sMessageHeader)
                                                                             Catch ex As Exception
                                                                                 MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                             End Try
                                                                         End Sub, Function() True)
            End If
            Return Me._Command_CancelInSelectColorWindow
        End Get
    End Property

    Protected _Command_SelectColor As RelayCommand
    ''' <summary>
    ''' Created on the first read and cached.
    ''' </summary>
    Public ReadOnly Property Command_SelectColor() As RelayCommand
        Get
            If Me._Command_SelectColor Is Nothing Then
                Me._Command_SelectColor = New RelayCommand(Sub()
                                                               Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "Command_SelectColor")
                                                               Try
                                                                   Trace.WriteLine(sMessageHeader)
                                                                   'save color in case of cancel
                                                                   Dim saveColor As Color = Me.SelectedColor

                                                                   ' The message carries this instance and a copy of
                                                                   ' the current dialog result. The field that matters
                                                                   ' is checked after Send returns, and the OK and
                                                                   ' Cancel commands set it.
                                                                   Dim message As New Starter.Presentation.Messages.StarterWindow.SelectColorMessage(Me, Me.DialogResultSelectColorWindow)
                                                                   WeakReferenceMessenger.Default.Send(message)
                                                                   ' Any result other than True, including Nothing,
                                                                   ' puts back the color saved before the window opened
                                                                   ' and rebuilds the background brush from it.
                                                                   If Me.DialogResultSelectColorWindow = True Then
                                                                       'save color
                                                                   Else
                                                                       Me.SelectedColor = saveColor
                                                                       'set BackgroundBrush
                                                                       BackgroundBrush = New SolidColorBrush(Me.SelectedColor)
                                                                   End If
                                                               Catch ex As Exception
                                                                   MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                               End Try
                                                           End Sub, Function() True)
            End If
            Return Me._Command_SelectColor
        End Get
    End Property

    ''' <summary>
    ''' Initialized as a field, so it exists from construction. Its handler only writes a trace
    ''' line.
    ''' </summary>
    Private _CommandWindowLoaded As RelayCommand(Of RoutedEventArgs) = New RelayCommand(Of RoutedEventArgs)(AddressOf OnCommandWindowLoaded)
    Public ReadOnly Property CommandWindowLoaded As RelayCommand(Of RoutedEventArgs)
        Get
            Return Me._CommandWindowLoaded
        End Get
    End Property

    Private Sub OnCommandWindowLoaded(ByVal e As System.Windows.RoutedEventArgs)
        Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "OnCommandWindowLoaded")
        Try
            Trace.WriteLine(sMessageHeader)
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Its handler always sets Cancel to False, so a window bound to it always closes.
    ''' </summary>
    Private _CommandWindowClosing As RelayCommand(Of CancelEventArgs) = New RelayCommand(Of CancelEventArgs)(AddressOf OnCommandWindowClosing)
    ''' <summary>
    ''' Handles Window.Closing  
    ''' evtl. für Bestätigungsdialog
    ''' </summary>
    ''' <returns>Parameter Cancel False löst das close aus,True stoppt es</returns>
    Public ReadOnly Property CommandWindowClosing As RelayCommand(Of CancelEventArgs)
        Get
            Return Me._CommandWindowClosing
        End Get
    End Property

    Private Sub OnCommandWindowClosing(ByVal e As CancelEventArgs)
        Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "OnCommandWindowClosing")
        Try
            Trace.WriteLine(sMessageHeader)
            ' False lets the close go ahead.
            e.Cancel = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
            ' Ignore the exception
        End Try
    End Sub

    ''' <summary>
    ''' Initialized as a field. Its handler writes a trace line.
    ''' </summary>
    Private ReadOnly _CommandWindowContentRendered As RelayCommand(Of EventArgs) = New RelayCommand(Of EventArgs)(AddressOf OnCommandWindowContentRendered)
    ''' <summary>
    ''' Handles Window.ContentRendered
    ''' </summary>
    Public ReadOnly Property CommandWindowContentRendered As Starter.PresentationHelper.RelayCommand(Of EventArgs)
        Get
            Return Me._CommandWindowContentRendered
        End Get
    End Property

    Private Sub OnCommandWindowContentRendered(ByVal e As EventArgs)
        Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "OnCommandWindowContentRendered")
        Try
            Trace.WriteLine(sMessageHeader)
            e.ToString()
            If Application.Current IsNot Nothing Then
                If Application.Current.TryFindResource("LocalizeResource") IsNot Nothing Then
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

#End Region 'Commands Standard Versions end

#Region "Commands Setup Versions"

    ''' <summary>
    ''' Created on the first read and cached. It saves the settings, including the last-used index,
    ''' before both windows are told to close.
    ''' </summary>
    Protected _CommandCloseDialog As RelayCommand
    Public ReadOnly Property CommandCloseDialog() As RelayCommand
        Get
            If Me._CommandCloseDialog Is Nothing Then
                Me._CommandCloseDialog = New RelayCommand(Sub()
                                                              Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "CommandCloseDialog")
                                                              Try

                                                                  SettingsWriter.SaveSettings(Settings)
                                                                  CloseDialog()

                                                                  Trace.WriteLine(sMessageHeader)
                                                              Catch ex As Exception
                                                                  MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                              End Try
                                                          End Sub, Function() True)
            End If
            Return Me._CommandCloseDialog
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached. It passes the request to LogfileWriter, which is set
    ''' only by the constructor that takes a reader.
    ''' </summary>
    Protected _Command_OpenLogfile As RelayCommand
    Public ReadOnly Property Command_OpenLogfile() As RelayCommand
        Get
            If Me._Command_OpenLogfile Is Nothing Then
                Me._Command_OpenLogfile = New RelayCommand(Sub()
                                                               Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "Command_OpenLogfile")
                                                               Try
                                                                   Trace.WriteLine(String.Format("{0}", sMessageHeader))
                                                                   LogfileWriter.OpenLogfile()
                                                               Catch ex As Exception
                                                                   MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                               End Try
                                                           End Sub, Function() True)
            End If
            Return Me._Command_OpenLogfile
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached.
    ''' </summary>
    Protected _CommandSetupVersions As RelayCommand
    Public ReadOnly Property CommandSetupVersions() As RelayCommand
        Get
            If Me._CommandSetupVersions Is Nothing Then
                Me._CommandSetupVersions = New RelayCommand(Sub()
                                                                Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "CommandSetupVersions")
                                                                Try
                                                                    ' The current selection is remembered before the
                                                                    ' setup window opens. CommandSetupVersionsOk
                                                                    ' restores it after the list has been rebuilt.
                                                                    SelectedPCDVersionStorage = SelectedPCDVersionView

                                                                    ' The message carries this instance, so the setup
                                                                    ' window binds to this same view model and works on
                                                                    ' the same list and selection.
                                                                    Dim message As New Messages.StarterWindow.ShowInstanceOfSetupVersionsWindow(Me)
                                                                    WeakReferenceMessenger.Default.Send(message)
                                                                Catch ex As Exception
                                                                    MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                End Try
                                                            End Sub, Function() True)
            End If
            Return Me._CommandSetupVersions
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached. Its CanExecute delegate also serves as the validity
    ''' check that RaiseCanExecuteChanged triggers.
    ''' </summary>
    Protected _CommandSetupVersionsOk As RelayCommand
    Public ReadOnly Property CommandSetupVersionsOk() As RelayCommand
        Get
            If Me._CommandSetupVersionsOk Is Nothing Then
                Me._CommandSetupVersionsOk = New RelayCommand(Sub()
                                                                  Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "CommandSetupVersionsOk")
                                                                  Try
                                                                      ' Takes the entries in the current view order.
                                                                      ' Reordering, adding and removing done in setup
                                                                      ' therefore reach PCDVersions only here.
                                                                      Dim VersionList As List(Of PCDVersion) = (From x In PCDVersionViewList Select x.PCDVersion).ToList
                                                                      For Each item As PCDVersion In VersionList
                                                                          ' Trims each path field in place on the shared
                                                                          ' entries. A field that is Nothing throws, and then
                                                                          ' nothing is written and the setup window stays
                                                                          ' open.
                                                                          item.ComandFile = item.ComandFile.Trim()
                                                                          item.InstallDir = item.InstallDir.Trim()
                                                                          item.PPDir = item.PPDir.Trim()
                                                                          item.ProbeDir = item.ProbeDir.Trim()
                                                                          item.SubProgDir = item.SubProgDir.Trim()
                                                                      Next
                                                                      ' Writes a new PCDVersions from the view order. The
                                                                      ' XMLVersionWriter then serializes that list to the
                                                                      ' location it chooses itself.
                                                                      PCDVersions = New PCDVersions(VersionList)
                                                                      Dim sdWriter As New XMLVersionWriter
                                                                      sdWriter.SerializePcdmisVersionsToXMLFile(PCDVersions)
                                                                      ' The selection saved when setup opened is restored
                                                                      ' here, and the setter recomputes the last-used
                                                                      ' index against the reordered list. If that entry was
                                                                      ' removed in setup, the first entry is selected.
                                                                      If SelectedPCDVersionStorage IsNot Nothing Then SelectedPCDVersionView = If(PCDVersionViewList.Contains(SelectedPCDVersionStorage), SelectedPCDVersionStorage, PCDVersionViewList.FirstOrDefault)
                                                                      ' The setup window is closed first, and then the
                                                                      ' starter window is asked to show itself again.
                                                                      Dim message = New Messages.SetupStarterWindow.CloseDialogMessage("Close")
                                                                      WeakReferenceMessenger.Default.Send(message)

                                                                      Dim message2 = New Messages.StarterWindow.ShowDialogMessage("")
                                                                      WeakReferenceMessenger.Default.Send(message2)
                                                                  Catch ex As Exception
                                                                      MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                  End Try
                                                              End Sub,
                                                          Function(obj)
                                                              ' A parameter that is not a view, including Nothing,
                                                              ' returns the cached flag without recomputing it. A
                                                              ' view recomputes the flag from HasErrors. For
                                                              ' example, a view with errors sets the flag to False
                                                              ' and returns False.
                                                              Dim pcdvw As PCDVersionView = TryCast(obj, PCDVersionView)
                                                              If pcdvw Is Nothing Then
                                                                  ' Object was NOT of type PCDVersionView.
                                                                  Return Me.IsValidPCDVersionView
                                                              End If
                                                              If pcdvw IsNot Nothing AndAlso pcdvw.HasErrors Then
                                                                  Me.IsValidPCDVersionView = False
                                                              Else
                                                                  Me.IsValidPCDVersionView = True
                                                              End If
                                                              Return Me.IsValidPCDVersionView
                                                          End Function)
            End If
            Return Me._CommandSetupVersionsOk
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached.
    ''' </summary>
    Protected _CommandVersionenSpeichern As RelayCommand
    Public ReadOnly Property CommandVersionenSpeichern() As RelayCommand
        Get
            If Me._CommandVersionenSpeichern Is Nothing Then
                Me._CommandVersionenSpeichern = New RelayCommand(Sub()
                                                                     Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "CommandVersionenSpeichern")
                                                                     Try

                                                                         Dim AllFiles As String = Localize.FileDialog.AllFiles
                                                                         Dim Filter As String = Localize.FileDialog.Filter
                                                                         Dim SaveFileDialog1 As Microsoft.Win32.SaveFileDialog = New Microsoft.Win32.SaveFileDialog()
                                                                         SaveFileDialog1.RestoreDirectory = True
                                                                         SaveFileDialog1.CheckPathExists = True
                                                                         SaveFileDialog1.DefaultExt = "*.verxml"
                                                                         ' With a filter text of "Version files" and an
                                                                         ' all-files text of "All files", the result is
                                                                         ' "Version files (*.verxml)|*.verxml|All files
                                                                         ' (*.*)|*.*".
                                                                         SaveFileDialog1.Filter = Filter + " (*.verxml)|*.verxml" & "|" & (AllFiles + " (*.*)|*.*")

                                                                         Dim Resultat As Boolean? = SaveFileDialog1.ShowDialog
                                                                         ' Only an explicit False, meaning cancel, returns
                                                                         ' here. A Nothing result continues to the save.
                                                                         If Not Resultat Is Nothing AndAlso Not Resultat Then
                                                                             Return
                                                                         End If
                                                                         ' Saves PCDVersions, not the view list. Changes made
                                                                         ' in setup that have not been confirmed with OK are
                                                                         ' not part of the file.
                                                                         PCDVersions.XMLSerialize(SaveFileDialog1.FileName)

                                                                     Catch ex As Exception
                                                                         MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                     End Try

                                                                 End Sub, Function() True)
            End If
            Return Me._CommandVersionenSpeichern
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached.
    ''' </summary>
    Protected _CommandVersionenLaden As RelayCommand
    Public ReadOnly Property CommandVersionenLaden() As RelayCommand
        Get
            If Me._CommandVersionenLaden Is Nothing Then
                Me._CommandVersionenLaden = New RelayCommand(Sub()
                                                                 Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "CommandVersionenLaden")
                                                                 Try
                                                                     Dim AllFiles As String = Localize.FileDialog.AllFiles
                                                                     Dim Filter As String = Localize.FileDialog.Filter

                                                                     Dim OpenFileDialog1 As Microsoft.Win32.OpenFileDialog = New Microsoft.Win32.OpenFileDialog()
                                                                     OpenFileDialog1.RestoreDirectory = True
                                                                     OpenFileDialog1.CheckFileExists = True
                                                                     OpenFileDialog1.CheckPathExists = True
                                                                     OpenFileDialog1.DefaultExt = "*.verxml"
                                                                     OpenFileDialog1.Filter = String.Format("{0} (*.verxml)|*.verxml|{1} (*.*)|*.*", Filter, AllFiles)
                                                                     Dim Resultat As Boolean? = OpenFileDialog1.ShowDialog
                                                                     ' Only an explicit False from the dialog stops the
                                                                     ' load.
                                                                     If Not Resultat Is Nothing AndAlso Not Resultat Then
                                                                         Return
                                                                     End If
                                                                     ' Replaces the list with the file's contents and
                                                                     ' selects its first entry. A file that cannot be
                                                                     ' read leaves the current list in place.
                                                                     VersionenAnzeigen(OpenFileDialog1.FileName)

                                                                 Catch ex As Exception
                                                                     MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                 End Try

                                                             End Sub, Function() True)
            End If
            Return Me._CommandVersionenLaden
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached.
    ''' </summary>
    Protected _CommandNachLinks As RelayCommand
    Public ReadOnly Property CommandNachLinks() As RelayCommand
        Get
            If Me._CommandNachLinks Is Nothing Then
                Me._CommandNachLinks = New RelayCommand(Sub()
                                                            Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "CommandNachLinks")
                                                            Try
                                                                Dim myIndex As Integer = PCDVersionViewList.IndexOf(SelectedPCDVersionView)
                                                                ' Index 0, and -1 when nothing is selected, both do
                                                                ' nothing. For example, the entry at index 2 trades
                                                                ' places with the one at index 1.
                                                                If myIndex > 0 Then
                                                                    PCDVersionViewList.Move(myIndex, myIndex - 1)
                                                                    ' Refresh makes the collection view re-read its
                                                                    ' source after the move.
                                                                    PCDVersionListCollectionView.Refresh()
                                                                End If
                                                            Catch ex As Exception
                                                                MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                            End Try
                                                        End Sub, Function() True)
            End If
            Return Me._CommandNachLinks
        End Get
    End Property

    Protected _CommandNachRechts As RelayCommand
    Public ReadOnly Property CommandNachRechts() As RelayCommand
        Get
            If Me._CommandNachRechts Is Nothing Then
                Me._CommandNachRechts = New RelayCommand(Sub()
                                                             Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "CommandNachRechts")
                                                             Try
                                                                 Dim myIndex As Integer = PCDVersionViewList.IndexOf(SelectedPCDVersionView)
                                                                 ' The last entry stays where it is, and nothing moves
                                                                 ' without a selection.
                                                                 If myIndex >= 0 AndAlso myIndex < PCDVersionViewList.Count - 1 Then
                                                                     ' For example, with four entries, the entry at index
                                                                     ' 1 moves to index 2.
                                                                     PCDVersionViewList.Move(myIndex, myIndex + 1)
                                                                     PCDVersionListCollectionView.Refresh()
                                                                 End If
                                                             Catch ex As Exception
                                                                 MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                             End Try
                                                         End Sub, Function() True)
            End If
            Return Me._CommandNachRechts
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached.
    ''' </summary>
    Protected _CommandNeueVersionHinzufügen As RelayCommand
    Public ReadOnly Property CommandNeueVersionHinzufügen() As RelayCommand
        Get
            If Me._CommandNeueVersionHinzufügen Is Nothing Then
                Me._CommandNeueVersionHinzufügen = New RelayCommand(Sub()
                                                                        Dim sMessageHeader = "NameOf(StarterViewModel) - NameOf(CommandNeueVersionHinzufügen)"
                                                                        Try
                                                                            Dim newVersion As PCDVersion = New PCDVersion("*New", "", " ", "", "", "", "", "")
                                                                            ' With no selection, idx is -1, so the new entry is
                                                                            ' inserted at index 0.
                                                                            Dim idx As Integer = PCDVersionViewList.IndexOf(SelectedPCDVersionView)
                                                                            ' The selection is set before the insert. At this
                                                                            ' moment the new view is in neither list, so both
                                                                            ' selection setters write -1 as the last-used index
                                                                            ' until the selection changes again.
                                                                            SelectedPCDVersionView = New PCDVersionView(newVersion, Me)
                                                                            PCDVersionViewList.Insert(idx + 1, SelectedPCDVersionView)
                                                                            PCDVersionListCollectionView.Refresh()
                                                                            ' Marks the list invalid right after adding, so OK
                                                                            ' reports as not executable until the new view's
                                                                            ' validation updates the flag.
                                                                            Me.IsValidPCDVersionView = False

                                                                        Catch ex As Exception
                                                                            MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                        End Try
                                                                    End Sub, Function() True)
            End If
            Return Me._CommandNeueVersionHinzufügen
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached.
    ''' </summary>
    Protected _CommandVersionEntfernen As RelayCommand
    Public ReadOnly Property CommandVersionEntfernen() As RelayCommand
        Get
            If Me._CommandVersionEntfernen Is Nothing Then
                Me._CommandVersionEntfernen = New RelayCommand(Sub()
                                                                   Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "CommandVersionEntfernen")
                                                                   Try
                                                                       Dim idx As Integer = PCDVersionViewList.IndexOf(SelectedPCDVersionView)
                                                                       ' Removing Nothing, or a view that is not in the
                                                                       ' list, changes nothing.
                                                                       PCDVersionViewList.Remove(SelectedPCDVersionView)
                                                                       ' Selects the previous entry. When the first entry
                                                                       ' is removed, SelectedPCDVersionView is not
                                                                       ' reassigned.
                                                                       If idx > 0 Then SelectedPCDVersionView = PCDVersionViewList.Item(idx - 1)
                                                                       PCDVersionListCollectionView.Refresh()
                                                                       ' Removing an entry sets the cached validity back to
                                                                       ' True without checking the remaining views.
                                                                       Me.IsValidPCDVersionView = True

                                                                   Catch ex As Exception
                                                                       MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                   End Try
                                                               End Sub, Function() True)
            End If
            Return Me._CommandVersionEntfernen
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached.
    ''' </summary>
    Protected _CommandVersionKopieren As RelayCommand
    Public ReadOnly Property CommandVersionKopieren() As RelayCommand
        Get
            If Me._CommandVersionKopieren Is Nothing Then
                Me._CommandVersionKopieren = New RelayCommand(Sub()
                                                                  Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "CommandVersionKopieren")
                                                                  Try
                                                                      ' Stores only the reference. Edits made to that
                                                                      ' entry before pasting will appear in the pasted
                                                                      ' copy, because the clone is taken when pasting.
                                                                      CutOrCopiedPCDVersionStorage = SelectedPCDVersionView
                                                                      IsPastePCDVersionViewAvailable = True
                                                                  Catch ex As Exception
                                                                      MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                  End Try
                                                              End Sub, Function() True)
            End If
            Return Me._CommandVersionKopieren
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached.
    ''' </summary>
    Protected _CommandVersionEinfügen As RelayCommand
    Public ReadOnly Property CommandVersionEinfügen() As RelayCommand
        Get
            If Me._CommandVersionEinfügen Is Nothing Then
                Me._CommandVersionEinfügen = New RelayCommand(Sub()
                                                                  Dim sMessageHeader = "NameOf(StarterViewModel) - NameOf(CommandVersionEinfügen)"
                                                                  Try

                                                                      ' Clones the stored entry, so the pasted entry is a
                                                                      ' separate object from its source. If nothing has
                                                                      ' been copied yet, the reference is Nothing, the
                                                                      ' call throws, and the message box is shown.
                                                                      Dim ClonedPcdVersion = CType(CutOrCopiedPCDVersionStorage.PCDVersion.Clone, PCDVersion)
                                                                      Dim ClonedPcdVersionView As PCDVersionView = New PCDVersionView(ClonedPcdVersion, Me)
                                                                      Dim idx As Integer = PCDVersionViewList.IndexOf(SelectedPCDVersionView)
                                                                      ' The copy is inserted right after the current
                                                                      ' selection, or at index 0 when nothing is selected,
                                                                      ' and then becomes the selection.
                                                                      PCDVersionViewList.Insert(idx + 1, ClonedPcdVersionView)
                                                                      SelectedPCDVersionView = PCDVersionViewList.Item(idx + 1)
                                                                      PCDVersionListCollectionView.Refresh()

                                                                  Catch ex As Exception
                                                                      MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                  End Try
                                                              End Sub, Function() True)
            End If
            Return Me._CommandVersionEinfügen
        End Get
    End Property


    ''' <summary>
    ''' Initialized as a field. Its handler always lets the setup window close.
    ''' </summary>
    Private _ClosingSetupVersionsWindowCommand As RelayCommand(Of CancelEventArgs) = New RelayCommand(Of CancelEventArgs)(AddressOf OnClosingCommand)
    Public ReadOnly Property ClosingSetupVersionsWindowCommand As RelayCommand(Of CancelEventArgs)
        Get
            Return Me._ClosingSetupVersionsWindowCommand
        End Get
    End Property

    Private Sub OnClosingCommand(ByVal e As CancelEventArgs)
        Try
            e.Cancel = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "OnClosingCommand", MessageBoxButton.OK, MessageBoxImage.Error)
            ' Ignore the exception
        End Try
    End Sub

    ''' <summary>
    ''' Initialized as a field.
    ''' </summary>
    Private _CommandSetupVersionsWindowSizeChanged As RelayCommand(Of SizeChangedEventArgs) = New RelayCommand(Of SizeChangedEventArgs)(AddressOf OnCommandSetupVersionsWindowSizeChanged)
    Public ReadOnly Property CommandSetupVersionsWindowSizeChanged As RelayCommand(Of SizeChangedEventArgs)
        Get
            Return Me._CommandSetupVersionsWindowSizeChanged
        End Get
    End Property

    Private Sub OnCommandSetupVersionsWindowSizeChanged(e As SizeChangedEventArgs)
        Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "OnCommandSetupVersionsWindowSizeChanged")
        Try
            Dim newSize As Size = e.NewSize
            Dim previousSize As Size = e.PreviousSize

            ' A notification where nothing changed is dropped, so the window only receives real
            ' size changes.
            If newSize.Equals(previousSize) Then
                Return
            End If

            ' Forwards the original event arguments, so the recipient sees both the new size and
            ' the previous size.
            Dim message = New Messages.SetupStarterWindow.SizeChangedMessage(e)
            WeakReferenceMessenger.Default.Send(message)

        Catch ex As Exception
            MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Created on the first read and cached.
    ''' </summary>
    Protected _CommandAssignStandardVersionsFile As RelayCommand
    Public ReadOnly Property CommandAssignStandardVersionsFile() As RelayCommand
        Get
            If Me._CommandAssignStandardVersionsFile Is Nothing Then
                Me._CommandAssignStandardVersionsFile = New RelayCommand(Sub()
                                                                             Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "CommandAssignStandardVersionsFile")
                                                                             Try
                                                                                 Dim dlgVersion As New Microsoft.Win32.OpenFileDialog()
                                                                                 Dim AllFiles As String = Localize.FileDialog.AllFiles
                                                                                 Dim Filter As String = Localize.FileDialog.Filter
                                                                                 ' The dialog opens in the folder of the file that is
                                                                                 ' already assigned, but only if that file still
                                                                                 ' exists.
                                                                                 If FileInfoStandardVersionsFile IsNot Nothing AndAlso FileInfoStandardVersionsFile.Exists Then
                                                                                     dlgVersion.InitialDirectory = FileInfoStandardVersionsFile.DirectoryName
                                                                                 End If
                                                                                 dlgVersion.CheckFileExists = True
                                                                                 dlgVersion.CheckPathExists = True
                                                                                 dlgVersion.DefaultExt = "*.xml"
                                                                                 dlgVersion.Filter = Filter + " (*.verxml)|*.verxml" & "|" & (AllFiles + " (*.*)|*.*")

                                                                                 Dim Resultat As Boolean? = dlgVersion.ShowDialog
                                                                                 If Not Resultat Is Nothing AndAlso Not Resultat Then
                                                                                     Return
                                                                                 End If

                                                                                 ' The path is saved and checked before the prompt
                                                                                 ' below. The menu header and validity flag therefore
                                                                                 ' already reflect the new file.
                                                                                 Settings.StandardVersionsFile = dlgVersion.FileName
                                                                                 SettingsWriter.SaveSettings(Settings)
                                                                                 ValidateStandardVersionsFile()

                                                                                 ' If the list is not read from the standard file,
                                                                                 ' the user is asked to switch. Answering Yes goes
                                                                                 ' through the property setter, which saves the
                                                                                 ' settings and reloads the list. If the list already
                                                                                 ' comes from the standard file, the chosen file is
                                                                                 ' loaded directly.
                                                                                 If Not IsReadFromStandardVersionsFile Then
                                                                                     Dim MessageBoxResult As MessageBoxResult = MessageBox.Show(Localize.Message.MessageBenutzeStandardDatei, My.Application.Info.ProductName, MessageBoxButton.YesNo, MessageBoxImage.Information)
                                                                                     If MessageBoxResult = MessageBoxResult.Yes Then
                                                                                         IsReadFromStandardVersionsFile = True
                                                                                     End If
                                                                                 Else
                                                                                     VersionenAnzeigen(dlgVersion.FileName)
                                                                                 End If
                                                                                 ' Saves again, so the choice made in the prompt is
                                                                                 ' persisted.
                                                                                 SettingsWriter.SaveSettings(Settings)

                                                                             Catch ex As Exception
                                                                                 MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                             End Try
                                                                         End Sub, Function() True)
            End If
            Return Me._CommandAssignStandardVersionsFile
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached. It passes the request to LogfileWriter.
    ''' </summary>
    Protected _Command_OpenLogfileFolder As RelayCommand
    Public ReadOnly Property Command_OpenLogfileFolder() As RelayCommand
        Get
            If Me._Command_OpenLogfileFolder Is Nothing Then
                Me._Command_OpenLogfileFolder = New RelayCommand(Sub()
                                                                     Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "Command_OpenLogfileFolder")
                                                                     Try
                                                                         LogfileWriter.OpenLogfileFolder()
                                                                     Catch ex As Exception
                                                                         MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                     End Try
                                                                 End Sub, Function() True)
            End If
            Return Me._Command_OpenLogfileFolder
        End Get
    End Property

    ''' <summary>
    ''' Created on the first read and cached. It does the same as Command_OpenLogfileFolder and
    ''' ignores its parameter.
    ''' </summary>
    Protected _CommandTest As RelayCommand
    Public ReadOnly Property CommandTest() As RelayCommand
        Get
            If Me._CommandTest Is Nothing Then
                Me._CommandTest = New RelayCommand(Sub(obj)
                                                       Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "CommandTest")
                                                       Try
                                                           LogfileWriter.OpenLogfileFolder()
                                                       Catch ex As Exception
                                                           MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                       End Try
                                                   End Sub, Function() True)
            End If
            Return Me._CommandTest
        End Get
    End Property


    ''' <summary>
    ''' Handles Window.Closing  
    ''' evtl. für Bestätigungsdialog
    ''' </summary>
    ''' <returns>Parameter Cancel False löst das close aus,True stoppt es</returns>
    Private _Command_ClosingEvent As RelayCommand(Of CancelEventArgs)
    ''' <summary>
    ''' Created on the first read and cached. Its handler always sets Cancel to True, so a window
    ''' bound to it cannot be closed through this event. That window is closed or hidden by messages
    ''' instead.
    ''' </summary>
    Public ReadOnly Property Command_ClosingEvent As RelayCommand(Of CancelEventArgs)
        Get
            If Me._Command_ClosingEvent Is Nothing Then
                Me._Command_ClosingEvent = New RelayCommand(Of CancelEventArgs)(Sub(e As CancelEventArgs)
                                                                                    Dim sMessageHeader = String.Format("{0} - {1}", ConstClassName, "Command_ClosingEvent")
                                                                                    Try
                                                                                        e.Cancel = True
                                                                                    Catch ex As Exception
                                                                                        MessageBox.Show(ex.Message, sMessageHeader, MessageBoxButton.OK, MessageBoxImage.Error)
                                                                                        ' Ignore the exception
                                                                                    Finally
                                                                                        Trace.WriteLine("sMessageHeader Finally")
                                                                                    End Try
                                                                                End Sub, Function() True)
            End If
            Return Me._Command_ClosingEvent
        End Get
    End Property


#End Region 'Commands Setup Versions end

End Class
