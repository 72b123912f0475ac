Imports System.Threading
Imports System.Windows

''' <summary>
''' Groups the translated texts by kind so screens can bind through one shared object with paths
''' such as Buttons.Close. The constructor puts this instance into the application resources under
''' "LocalizeResource". It does so only when a resource with that key can already be found. If no
''' entry for that key has been declared first, the instance is built but never registered.
''' Replacing the entry lets DynamicResource references pick up the new instance. StaticResource
''' references keep the instance they resolved first. None of these classes raise change
''' notifications. After CurrentUICulture changes, on-screen texts refresh only when a new Localize
''' is created and registered.
''' </summary>
Public Class Localize

    '| ----------------------------------------------------------------------------------------------- |
    '| ----------------------------------------------------------------------------------------------- |
    '| ----------------------------------------------------------------------------------------------- |
    Private _Buttons As LocalizeButtons
    ''' <summary>
    ''' Each group field stays Nothing until the constructor or its property setter assigns it. If
    ''' the constructor fails partway, the later fields remain Nothing.
    ''' </summary>
    Private _Progress As LocalizeProgress
    ''' <summary>
    ''' Backs Message. The constructor assigns the groups in a fixed order and this one comes third,
    ''' so a throw while building Buttons or Progress leaves this field Nothing.
    ''' </summary>
    Private _Message As LocalizeMessage
    ''' <summary>
    ''' Backs Title, assigned fourth. Title.SetupVersion reads the same resource key as
    ''' MenuItem.SetupStarter.
    ''' </summary>
    Private _Title As LocalizeTitle
    ''' <summary>
    ''' Backs MenuItem, assigned fifth, so it stays Nothing if any of the four earlier group
    ''' constructors throws.
    ''' </summary>
    Private _MenuItem As LocalizeMenuItem
    ''' <summary>
    ''' Backs FileDialog, assigned sixth. Its group has two properties, AllFiles and FilterAllFiles,
    ''' that read one key.
    ''' </summary>
    Private _FileDialog As LocalizeFileDialog
    ''' <summary>
    ''' Backs Header, assigned seventh. Its group holds the group-box captions and the color picker
    ''' captions.
    ''' </summary>
    Private _Header As LocalizeHeader
    ''' <summary>
    ''' Backs Text, assigned eighth. Bindings reach it through paths such as Text.Browse, and inside
    ''' this class the name Text means the group, not a string.
    ''' </summary>
    Private _Text As LocalizeText
    ''' <summary>
    ''' Backs Tooltip, assigned ninth. Only the constructor and the Tooltip setter write it.
    ''' </summary>
    Private _Tooltip As LocalizeTooltip
    ''' <summary>
    ''' Backs Validation, the last group assigned. If only the final constructor call fails, this is
    ''' the only field left Nothing.
    ''' </summary>
    Private _Validation As LocalizeValidation
    '| ----------------------------------------------------------------------------------------------- |
    Public Sub New()
        '
        Dim sProcedureName As String = String.Format("{0} - Sub New()", "Localize")
        '
        Try
            '
            Buttons = New LocalizeButtons()
            ' The group constructors fetch no texts; each text is read later, when a binding asks
            ' for it. The order of these assignments therefore does not affect what is shown.
            Progress = New LocalizeProgress()
            ' LocalizeMessage has an empty constructor, so this step does no resource work. Its
            ' texts are fetched only when something reads a Message property.
            Message = New LocalizeMessage()
            ' LocalizeTitle keeps no state. A second instance returns exactly the texts the first
            ' would return under the same UI culture.
            Title = New LocalizeTitle()
            ' The menu group carries the language entries and the log file entries. Each of them
            ' is looked up again on every getter call, not at this point.
            MenuItem = New LocalizeMenuItem()
            ' A fresh FileDialog group is built for each Localize. The group has no fields, so
            ' replacing an older one loses nothing.
            FileDialog = New LocalizeFileDialog()
            ' Header and Text read from the same ResourceManager. Texts in both groups therefore
            ' come from one set of resource files.
            Header = New LocalizeHeader()
            ' This assigns the LocalizeText group through the Text property. It is not a string
            ' assignment.
            Text = New LocalizeText()
            ' If building the tooltip group throws, Validation is skipped. The application
            ' resource entry then stays as it was.
            Tooltip = New LocalizeTooltip()
            ' The resource entry is considered only after this last step succeeds. An instance
            ' that gets registered therefore has all ten groups set at that moment.
            Validation = New LocalizeValidation()
            '
            ' Update the localized resource
            If Not Application.Current Is Nothing AndAlso Not Application.Current.TryFindResource("LocalizeResource") Is Nothing Then Application.Current.Resources("LocalizeResource") = Me

        Catch ex As Exception
            ' A failure is only shown, not rethrown, so the caller still receives an instance.
            ' Groups assigned after the failing step stay Nothing. The resource entry is also not
            ' replaced, so bindings stay on the previous instance.
            MessageBox.Show(ex.Message, sProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        '
    End Sub
    '| ----------------------------------------------------------------------------------------------- |
    '| ----------------------------------------------------------------------------------------------- |
    '| ----------------------------------------------------------------------------------------------- |
    Public Property Buttons() As LocalizeButtons
        Get
            ' Returns the stored reference, not a copy. A path such as Buttons.Close calls the
            ' getter on this very group object each time it is evaluated.
            Return _Buttons
        End Get
        Set(ByVal value As LocalizeButtons)
            ' Replacing a group through this setter raises no notification. Existing bindings keep
            ' the texts from the group they already read. Setting Nothing makes binding paths
            ' through this property produce no value.
            _Buttons = value
        End Set
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public Property Progress() As LocalizeProgress
        Get
            ' Returns Nothing if the setter was given Nothing, or if construction failed at the
            ' Buttons step before Progress was assigned.
            Return _Progress
        End Get
        Set(ByVal value As LocalizeProgress)
            ' Stores the reference as given. Nothing is not rejected, and no other field changes.
            _Progress = value
        End Set
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public Property Message() As LocalizeMessage
        Get
            ' A binding to a message text first resolves Message here and then calls the group's
            ' getter. Both steps run on every evaluation.
            Return _Message
        End Get
        Set(ByVal value As LocalizeMessage)
            ' Swapping the group does not touch the application resource entry. The same Localize
            ' object stays registered with the new group inside it.
            _Message = value
        End Set
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public Property Title() As LocalizeTitle
        Get
            ' Reached by paths such as Title.MainWindow. Returns whatever LocalizeTitle instance
            ' was stored last.
            Return _Title
        End Get
        Set(ByVal value As LocalizeTitle)
            ' LocalizeTitle has no state, so assigning another instance changes no returned text.
            ' Only Nothing changes what bindings through this property see.
            _Title = value
        End Set
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public Property MenuItem() As LocalizeMenuItem
        Get
            ' Returns the menu group. Each menu header bound through it gets its text when its
            ' binding evaluates.
            Return _MenuItem
        End Get
        Set(ByVal value As LocalizeMenuItem)
            ' A plain field store with no validation. A Nothing value leaves paths such as
            ' MenuItem.Deutsch without a value.
            _MenuItem = value
        End Set
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public Property FileDialog() As LocalizeFileDialog
        Get
            ' Code that reads FileDialog properties directly, rather than through a binding, gets
            ' the text for the UI culture of its own thread at the moment of reading.
            Return _FileDialog
        End Get
        Set(ByVal value As LocalizeFileDialog)
            ' Two Localize objects may hold the same LocalizeFileDialog. This is harmless because
            ' the group keeps no fields.
            _FileDialog = value
        End Set
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public Property Header() As LocalizeHeader
        Get
            ' Returns the header group with the group-box and color picker captions, or Nothing if
            ' construction stopped before the seventh assignment.
            Return _Header
        End Get
        Set(ByVal value As LocalizeHeader)
            ' Stores the reference only. The registered application resource is not touched.
            _Header = value
        End Set
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public Property Text() As LocalizeText
        Get
            ' Returns the LocalizeText group. The constructor's Text assignment goes through this
            ' property's setter.
            Return _Text
        End Get
        Set(ByVal value As LocalizeText)
            ' Stores the value unchanged. Nothing is accepted.
            _Text = value
        End Set
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public Property Tooltip() As LocalizeTooltip
        Get
            ' Returns the tooltip group as stored, or Nothing when construction failed before the
            ' ninth assignment.
            Return _Tooltip
        End Get
        Set(ByVal value As LocalizeTooltip)
            ' Stores the reference without checks. The constructor writes it only after the eight
            ' earlier groups succeed.
            _Tooltip = value
        End Set
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public Property Validation() As LocalizeValidation
        Get
            ' Nothing only if the constructor failed at its last step or the setter was given
            ' Nothing.
            Return _Validation
        End Get
        Set(ByVal value As LocalizeValidation)
            ' Stores the reference. This is the last group field the constructor writes.
            _Validation = value
        End Set
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    '| ----------------------------------------------------------------------------------------------- |
    '| ----------------------------------------------------------------------------------------------- |

End Class
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
Public Class LocalizeButtons

    ' ----------------------------------------------------------------------------------------------- 
    Public Sub New()
    End Sub
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Close As String
        Get
            ' Each getter reads the resource at the moment it is called, using the UI culture of
            ' the calling thread, and nothing is cached. ResourceManager falls back from a
            ' specific culture to its parent and then to the neutral resources. It returns Nothing
            ' only when no culture holds the key. A getter read from a background thread can
            ' return a different language than the UI thread would.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("btnCloseText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property Launch As String
        Get
            ' GetString throws MissingManifestResourceException when no usable resource set
            ' exists, and InvalidOperationException when the entry is not a string. Neither is
            ' caught in these getters, so the exception goes to whoever reads the property.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("btnLaunchText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property Cancel As String
        Get
            ' The property is called Cancel but the key is worded differently. Searching the
            ' resource file for the property name will not find this entry.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ButtonAbbruchContent", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    '| ----------------------------------------------------------------------------------------------- |
    '| ----------------------------------------------------------------------------------------------- |

End Class
''' <summary>
''' The language passed in always replaces the default "gb", and a Nothing argument is stored as
''' Nothing. The lookups in the other classes do not read this value; they use the thread's
''' CurrentUICulture. Storing a language here changes none of the returned texts.
''' </summary>
Public Class LocalizeElse
    '| ----------------------------------------------------------------------------------------------- |
    Private SelectedLanguage As String = "gb"
    '| ----------------------------------------------------------------------------------------------- |
    Public Sub New(_SelectedLanguage As String)
        '
        Dim sProcedureName As String = String.Format("{0} - Sub New()", "LocalizeElse")
        '
        Try
            '
            Me.SelectedLanguage = _SelectedLanguage
            '
        Catch ex As Exception
            ' // Show error
            MessageBox.Show(ex.Message, sProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
            '
            ' // Exit function
            Exit Sub
        End Try
        '
    End Sub
    '| ----------------------------------------------------------------------------------------------- |
End Class
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
Public Class LocalizeFileDialog

    ' ----------------------------------------------------------------------------------------------- 
    Public Sub New()
    End Sub
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property AllFiles As String
        Get
            ' Reads the same key as FilterAllFiles, so both properties always return the same
            ' text. Changing the key in only one of them makes the two differ.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("fileDialogAllFiles", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property Filter As String
        Get
            ' If this text is assigned to a file dialog's Filter, every translation must keep
            ' description|pattern pairs separated by "|". The dialog rejects other forms with an
            ' ArgumentException at assignment.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("filterFileDialog", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property FilterExecutableFiles As String
        Get
            ' Despite the similar name, this reads a different key from FilterExecutable. The two
            ' are separate entries and can hold different text.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("fileDialogExecutableFiles", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property FilterExecutable As String
        Get
            ' Like Filter, if used as a dialog filter this entry must keep the "|"-separated pair
            ' form in every culture. A bad form only fails when it is assigned.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("filterExecutableFileDialog", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property TitleSelectExecutableFile As String
        Get
            ' XAML bindings refer to the property names, while the resource file holds the key
            ' names. Rename either one only together with its counterpart, or the binding finds no
            ' property or the lookup returns Nothing.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionPCDLRNEXEFileDialogDescription", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property TitleSelectProbeFolder As String
        Get
            ' Code that reads this right before opening a dialog gets the language of the current
            ' UI culture, even though bound on-screen texts do not refresh by themselves.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionProbeDirFolderDialogDescription", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property TitleSelectMessprogrammFolder As String
        Get
            ' One of six TitleSelect properties whose keys start with ucPCDVersion and end in
            ' DialogDescription. Each of them maps to exactly one entry.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionPPDirFolderDialogDescription", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property TitleSelectUnterprogrammFolder As String
        Get
            ' Read on each access, so two dialogs opened under different UI cultures show
            ' different titles from this one entry.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionSubProgDirFolderDialogDescription", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property TitleSelectEinstellungenFolder As String
        Get
            ' The property name and the key share no wording. Keep this mapping when renaming
            ' either side.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionSettingsDirFolderDialogDescription", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property TitleSelectShellCommandFile As String
        Get
            ' The key ends in FolderDialogDescription while the property name mentions a file. The
            ' dialog showing it gets whatever text this entry holds.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionShellCommandFileDirFolderDialogDescription", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property FilterShellCommandFile As String
        Get
            ' Used together with TitleSelectShellCommandFile by name only. The two are separate
            ' keys, and if this one is used as a dialog filter it must keep the "|"-separated pair
            ' form.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("filterShellCommandFileDialog", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property FilterAllFiles As String
        Get
            ' Both this and AllFiles return the same resource entry. Editing that entry changes
            ' the text under either name.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("fileDialogAllFiles", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    '| ----------------------------------------------------------------------------------------------- |
    '| ----------------------------------------------------------------------------------------------- |

End Class
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
Public Class LocalizeHeader

    ' ----------------------------------------------------------------------------------------------- 
    Public Sub New()
    End Sub
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property PCDVersionGroupBox As String
        Get
            ' Caption for the directories group box. A missing key returns Nothing and the bound
            ' caption stays empty.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionGroupBox_DirectoriesText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property GroupBoxApplicationFoldersPCDVersion As String
        Get
            ' A second group-box caption whose key uses underscores, unlike most keys here. The
            ' key must still match its resource entry character for character.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersion_gbx_DestinationFolder_Text", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property VerfügbareFarben As String
        Get
            ' Both the property name and its key contain a non-ASCII letter. A binding path naming
            ' this property must use the same letter, and the file encoding must keep it in both
            ' places.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("XceedColorPicker_VerfügbareFarben", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property StandardFarben As String
        Get
            ' One of five Header properties whose keys share the color picker prefix. Each is
            ' looked up independently, so each can fall back to a different culture.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("XceedColorPicker_StandardFarben", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Standard As String
        Get
            ' Keys are matched exactly, including case by default. This name must stay identical
            ' to the entry in the resource file, even where it differs from the property name.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("XceedColorPicker_Standart", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Advanced As String
        Get
            ' The last color picker caption. Like the others in this group, it returns Nothing
            ' when no culture holds the key.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("XceedColorPicker_Advanced", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    '| ----------------------------------------------------------------------------------------------- |
    '| ----------------------------------------------------------------------------------------------- |
    '| ----------------------------------------------------------------------------------------------- |
End Class
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
Public Class LocalizeMenuItem

    ' ----------------------------------------------------------------------------------------------- 
    Public Sub New()
    End Sub
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property SetupStarter As String
        Get
            ' Shares its key with Title.SetupVersion, so the menu entry and the setup window title
            ' always carry the same text.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("frmSetupPCVDVersionText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property SettingsEditor As String
        Get
            ' Menu header for the settings editor. The key is read at each access, so the header
            ' follows the UI culture current when its binding evaluates.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("MenuItemSettingsEditorHeader", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property StandardFile As String
        Get
            ' First of the standard-file menu entries. The entries below it each read their own
            ' key.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("StandardDateiStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property SelectStandardFile As String
        Get
            ' Separate key from StandardFile and UseStandardFile. Changing one entry leaves the
            ' other two menu texts unchanged.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("StandardDateiFestlegenToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property UseStandardFile As String
        Get
            ' Independent of DoNotUseStandardFile. The two menu texts are never derived from each
            ' other.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("StandardDateiVerwendenToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property DoNotUseStandardFile As String
        Get
            ' The key starts with a different word than its two neighbours. Copy it exactly when
            ' editing, since keys must match in full.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("KeineStandardDateiVerwendenToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Sprache As String
        Get
            ' Header of the language menu. It is itself translated, so its wording follows the UI
            ' culture, not a fixed language.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("SpracheToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Deutsch As String
        Get
            ' Each language entry is looked up in the current UI culture, so its label is shown in
            ' the active language, not necessarily in the language it names.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("DeutschToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property Englisch As String
        Get
            ' The property name and the key are spelled differently. Bindings use the property
            ' name and the resource file uses the key.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("EnglishToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Italienisch As String
        Get
            ' Reads the entry for this language item under the current UI culture, with the usual
            ' fallback to parent and neutral resources.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ItalianToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Spanisch As String
        Get
            ' Key and property name use different words. Only the key string links this property
            ' to its resource entry.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("EspaniolaToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Portugiesisch As String
        Get
            ' The key name and the property name are independent; only the key decides which
            ' resource entry is returned.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("BrazilToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Tschechisch As String
        Get
            ' The last language entry. Adding a language needs a new property here and a matching
            ' resource key, because nothing enumerates the languages.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("TschechischToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Logfile As String
        Get
            ' This key has no Text suffix, unlike most menu keys. It must still match the resource
            ' entry exactly.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("LogfileToolStripMenuItem", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property LogfileOpen As String
        Get
            ' Menu text for opening the log file. It is read at binding time and does not change
            ' by itself when the culture changes later.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("OpenLogfileToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property LogfileOpenFolder As String
        Get
            ' Companion to LogfileOpen with its own key. The two texts can be changed
            ' independently.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("OpenLogfileFolderToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
End Class
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
Public Class LocalizeMessage

    ' ----------------------------------------------------------------------------------------------- 
    Public Sub New()
    End Sub
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property ErrorPCDIsRunningAlready As String
        Get
            ' A message text returned as is, with nothing appended. Any placeholders in the entry
            ' are left for the caller to fill.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("sErrorPCDIsRunningAlready", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property IsItSaveToCloseThisPCDInstance As String
        Get
            ' The property and the key share one name here, so a search for either finds the
            ' other.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("IsItSaveToCloseThisPCDInstance", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property PCDMISIsLaunchingPleaseWait As String
        Get
            ' Unlike Progress.PCDIsLaunchingPleaseWait, this appends "...". A resource text
            ' "Launching" comes back as "Launching...". The & operator treats Nothing as an empty
            ' string, so a missing key yields "..." here rather than Nothing.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("sPCDMISIsLaunchingPleaseWait", Thread.CurrentThread.CurrentUICulture) & "..."
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property ErrorSchreibenRegistryCaption As String
        Get
            ' Caption and body of this message are separate keys read in separate calls. If one is
            ' missing in a specific culture, it falls back on its own while the other may not.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("sErrorSchreibenRegistryCaption", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property ErrorSchreibenRegistry As String
        Get
            ' Body text paired with ErrorSchreibenRegistryCaption. This getter returns only the
            ' entry, with no caption and no formatting.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("sErrorSchreibenRegistry", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property ErrorRegistryKeyDoesntExist As String
        Get
            ' Returned unchanged. A missing key gives Nothing, so code showing it in a message box
            ' gets an empty body.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("sErrorRegistryKeyDoesntExist", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property MessageBenutzeStandardDatei As String
        Get
            ' The key is much longer than the property name. Only the key decides which entry is
            ' shown.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("sMsgZumBenutzenDerStandardDateiMenueintragselektieren", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property MessageErrorCopyUserFiles As String
        Get
            ' The error text for copying user files. It is read independently of the caption in
            ' CaptionCopyUserFiles.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("sErrorCopyUserFiles", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property CaptionCopyUserFiles As String
        Get
            ' The caption read from its own key. It may come from a different fallback culture
            ' than MessageErrorCopyUserFiles.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("sCaptionCopyUserFiles", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property UserFilesCopyFrom As String
        Get
            ' A text fragment returned on its own. How it is joined with paths or with
            ' UserFilesCopyTo is left to the caller.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("sFromCopyUserFiles", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property UserFilesCopyTo As String
        Get
            ' Counterpart of UserFilesCopyFrom, read from a separate key. Nothing is concatenated
            ' here.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("sToCopyUserFiles", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
End Class
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
Public Class LocalizeProgress

    ' ----------------------------------------------------------------------------------------------- 
    Public Sub New()
    End Sub
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property PCDIsLaunchingPleaseWait As String
        Get
            ' Reads the same key as Message.PCDMISIsLaunchingPleaseWait but adds no trailing
            ' "...". The two properties therefore show different text for one entry. This one
            ' returns Nothing when no culture has the key.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("sPCDMISIsLaunchingPleaseWait", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
End Class
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
Public Class LocalizeText

    ' ----------------------------------------------------------------------------------------------- 
    Public Sub New()
    End Sub
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Browse As String
        Get
            ' Label for a browse control. It is read per access, so each bound element gets its
            ' text when its binding evaluates.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionbtnBrowse", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Open As String
        Get
            ' This key contains a non-ASCII letter. The source file's encoding must preserve it,
            ' or the key no longer matches the resource entry.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ÖffnenToolStripButton", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property VersionName As String
        Get
            ' One of several ucPCDVersionlbl keys in this group. Each maps to one label and none
            ' of them share an entry.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionlblVersionNameText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property StartupOptions As String
        Get
            ' Unlike its neighbours, this key lacks the ucPCDVersion prefix. Copy it exactly when
            ' editing.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDlblStartupOptionsText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property InstallDir As String
        Get
            ' The property name drops the lbl and Text parts of the key. The mapping lives only in
            ' this getter.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionlblInstallDirText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property ProbeDir As String
        Get
            ' Reads the label entry for the probe directory and returns Nothing when no culture
            ' holds it.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionlblProbeDirText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Messprogramme As String
        Get
            ' The property name and the key use different words. Rename either one only together
            ' with its XAML or resource counterpart.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionlblPPDirText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Unterprogramme As String
        Get
            ' Like Messprogramme, the property name differs in wording from its key. This getter
            ' is the only link between them.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionlblSubProgDirText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Einstellungen As String
        Get
            ' Reads the settings directory label. Its key follows the same ucPCDVersionlbl...Text
            ' pattern as its neighbours.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionlblSettingsDirText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Befehlszeilendatei As String
        Get
            ' Label for the shell command file. It reads a key separate from the dialog title in
            ' FileDialog.TitleSelectShellCommandFile.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDVersionlblShellCommandFileText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property FarbnameOderHex As String
        Get
            ' The color text input label. This key, unlike the group's other label keys, has no
            ' control-name prefix.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("FarbnameOderHexText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    ' ----------------------------------------------------------------------------------------------- 
    ' ----------------------------------------------------------------------------------------------- 
End Class
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
Public Class LocalizeTitle
    ' ----------------------------------------------------------------------------------------------- 
    Public Sub New()
    End Sub
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Setup As String
        Get
            ' The Setup title reads a key shaped like a menu item text. The title shows whatever
            ' that entry holds.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("SetupToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    Public ReadOnly Property Color As String
        Get
            ' This window title reads a key whose wording matches a menu header. Editing that
            ' entry changes the title wherever Title.Color is bound.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("MenuItemColorToolHeader", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ''' <summary>
    ''' Declared directly after Color without a separator line. It reads its own key.
    ''' </summary>
    Public ReadOnly Property Hilfe As String
        Get
            ' Returns the entry for this title, or Nothing when no culture has it.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("HilfeToolStripMenuItemText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property MainWindow As String
        Get
            ' Main window title, read when its binding evaluates. A later culture change does not
            ' alter it by itself.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("frmMainText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ''' <summary>
    ''' Reached through the path Title.SetupVersion. The text comes from the entry it shares with
    ''' the setup menu item.
    ''' </summary>
    Public ReadOnly Property SetupVersion As String
        Get
            ' Uses the same key as MenuItem.SetupStarter. A title worded differently from the menu
            ' entry needs its own resource entry.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("frmSetupPCVDVersionText", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    '| ----------------------------------------------------------------------------------------------- |
    Public ReadOnly Property ColorPickerWindow As String
        Get
            ' Title for the color picker window. Its key is independent of the color picker
            ' captions in the header group.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ColorPickerWindowTitle", Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    ' ----------------------------------------------------------------------------------------------- 
    '| ----------------------------------------------------------------------------------------------- |
End Class
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
' ----------------------------------------------------------------------------------------------- 
