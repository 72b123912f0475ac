Option Strict On
Option Explicit On

Namespace Starter.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Public Class PCDStarter
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Starter.Localization.PCDStarter", GetType(PCDStarter).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to All Processors.
        '''</summary>
        Public Shared ReadOnly Property AllProcessors() As String
            Get
                Return ResourceManager.GetString("AllProcessors", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Anchor lösen.
        '''</summary>
        Public Shared ReadOnly Property AnchorAusStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("AnchorAusStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Anchor setzen.
        '''</summary>
        Public Shared ReadOnly Property AnchorEinStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("AnchorEinStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Anchor.
        '''</summary>
        Public Shared ReadOnly Property AnchorStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("AnchorStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Ausschneiden.
        '''</summary>
        Public Shared ReadOnly Property AusschneidenToolStripButton() As String
            Get
                Return ResourceManager.GetString("AusschneidenToolStripButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Português.
        '''</summary>
        Public Shared ReadOnly Property BrazilToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("BrazilToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Schließen.
        '''</summary>
        Public Shared ReadOnly Property btnCloseText() As String
            Get
                Return ResourceManager.GetString("btnCloseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to PC-DMIS starten.
        '''</summary>
        Public Shared ReadOnly Property btnLaunchText() As String
            Get
                Return ResourceManager.GetString("btnLaunchText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Starten abbrechen.
        '''</summary>
        Public Shared ReadOnly Property ButtonAbbruchContent() As String
            Get
                Return ResourceManager.GetString("ButtonAbbruchContent", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Eine Farbe auswählen.
        '''</summary>
        Public Shared ReadOnly Property ColorPickerWindowTitle() As String
            Get
                Return ResourceManager.GetString("ColorPickerWindowTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Deutsch.
        '''</summary>
        Public Shared ReadOnly Property DeutschToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("DeutschToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Einfügen.
        '''</summary>
        Public Shared ReadOnly Property EinfügenToolStripButton() As String
            Get
                Return ResourceManager.GetString("EinfügenToolStripButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to English.
        '''</summary>
        Public Shared ReadOnly Property EnglishToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("EnglishToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fehler.
        '''</summary>
        Public Shared ReadOnly Property ErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Español.
        '''</summary>
        Public Shared ReadOnly Property EspaniolaToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("EspaniolaToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Farbname oder Hex (mit führendem #, also #RRGGBB oder #AARRGGBB).
        '''</summary>
        Public Shared ReadOnly Property FarbnameOderHexText() As String
            Get
                Return ResourceManager.GetString("FarbnameOderHexText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to All Files (*.*).
        '''</summary>
        Public Shared ReadOnly Property fileDialogAllFiles() As String
            Get
                Return ResourceManager.GetString("fileDialogAllFiles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Executable Files (*.exe).
        '''</summary>
        Public Shared ReadOnly Property fileDialogExecutableFiles() As String
            Get
                Return ResourceManager.GetString("fileDialogExecutableFiles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Die angegebene Datei ist nicht vorhanden..
        '''</summary>
        Public Shared ReadOnly Property FileDoesntExist() As String
            Get
                Return ResourceManager.GetString("FileDoesntExist", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Executable Files.
        '''</summary>
        Public Shared ReadOnly Property filterExecutableFileDialog() As String
            Get
                Return ResourceManager.GetString("filterExecutableFileDialog", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Version Files.
        '''</summary>
        Public Shared ReadOnly Property filterFileDialog() As String
            Get
                Return ResourceManager.GetString("filterFileDialog", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Shell Command Files.
        '''</summary>
        Public Shared ReadOnly Property filterShellCommandFileDialog() As String
            Get
                Return ResourceManager.GetString("filterShellCommandFileDialog", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Der angegebene Ordner ist nicht vorhanden..
        '''</summary>
        Public Shared ReadOnly Property FolderDoesntExist() As String
            Get
                Return ResourceManager.GetString("FolderDoesntExist", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to PCD-Starter oder Kommandozeile - Rev 1.
        '''</summary>
        Public Shared ReadOnly Property frmMainText() As String
            Get
                Return ResourceManager.GetString("frmMainText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Setup PC-DMIS Versions.
        '''</summary>
        Public Shared ReadOnly Property frmSetupPCVDVersionText() As String
            Get
                Return ResourceManager.GetString("frmSetupPCVDVersionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hilfe.
        '''</summary>
        Public Shared ReadOnly Property HilfeToolStripButton() As String
            Get
                Return ResourceManager.GetString("HilfeToolStripButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &Hilfe.
        '''</summary>
        Public Shared ReadOnly Property HilfeToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("HilfeToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Es liegen ungespeicherte Inhalte vor. Soll das Programm dennoch beendet werden?.
        '''</summary>
        Public Shared ReadOnly Property IsItSaveToCloseThisPCDInstance() As String
            Get
                Return ResourceManager.GetString("IsItSaveToCloseThisPCDInstance", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Italian.
        '''</summary>
        Public Shared ReadOnly Property ItalianToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("ItalianToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Keine Standard-Datei verwenden.
        '''</summary>
        Public Shared ReadOnly Property KeineStandardDateiVerwendenToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("KeineStandardDateiVerwendenToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Kopieren.
        '''</summary>
        Public Shared ReadOnly Property KopierenToolStripButton() As String
            Get
                Return ResourceManager.GetString("KopierenToolStripButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Logfile.
        '''</summary>
        Public Shared ReadOnly Property LogfileToolStripMenuItem() As String
            Get
                Return ResourceManager.GetString("LogfileToolStripMenuItem", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Löschen.
        '''</summary>
        Public Shared ReadOnly Property LöschenToolStripButton() As String
            Get
                Return ResourceManager.GetString("LöschenToolStripButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Zusätzliche Tools.
        '''</summary>
        Public Shared ReadOnly Property MenuItemColorToolHeader() As String
            Get
                Return ResourceManager.GetString("MenuItemColorToolHeader", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Einstellungs-Editor.
        '''</summary>
        Public Shared ReadOnly Property MenuItemSettingsEditorHeader() As String
            Get
                Return ResourceManager.GetString("MenuItemSettingsEditorHeader", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Nach links.
        '''</summary>
        Public Shared ReadOnly Property MoveLeftToolStripButton() As String
            Get
                Return ResourceManager.GetString("MoveLeftToolStripButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Nach rechts.
        '''</summary>
        Public Shared ReadOnly Property MoveRightToolStripButton() As String
            Get
                Return ResourceManager.GetString("MoveRightToolStripButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Neu.
        '''</summary>
        Public Shared ReadOnly Property NeuToolStripButton() As String
            Get
                Return ResourceManager.GetString("NeuToolStripButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Die Anmeldungen ist nur Mitgliedern der PC-DMIS Administrator Gruppe gestattet..
        '''</summary>
        Public Shared ReadOnly Property NurMitgliederDerAdministratorGruppe() As String
            Get
                Return ResourceManager.GetString("NurMitgliederDerAdministratorGruppe", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Öffnen.
        '''</summary>
        Public Shared ReadOnly Property ÖffnenToolStripButton() As String
            Get
                Return ResourceManager.GetString("ÖffnenToolStripButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Logfile öffnen.
        '''</summary>
        Public Shared ReadOnly Property OpenLogfileFolderToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("OpenLogfileFolderToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Logfile öffnen.
        '''</summary>
        Public Shared ReadOnly Property OpenLogfileToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("OpenLogfileToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to PC-EXEC accepts an 64-bit ProcessorAffinity mask
        '''  For each bit on the mask a processor can be is set
        '''  For each bit..
        '''</summary>
        Public Shared ReadOnly Property ProcessorAffinity_Description_1() As String
            Get
                Return ResourceManager.GetString("ProcessorAffinity_Description_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to For each bit on the mask a processor can be is set in which the
        '''  application may or should run..
        '''</summary>
        Public Shared ReadOnly Property ProcessorAffinity_Description_2() As String
            Get
                Return ResourceManager.GetString("ProcessorAffinity_Description_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to ProcessorAffinity-mask.
        '''</summary>
        Public Shared ReadOnly Property ProcessorAffinity_Title() As String
            Get
                Return ResourceManager.GetString("ProcessorAffinity_Title", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Processors.
        '''</summary>
        Public Shared ReadOnly Property Processors() As String
            Get
                Return ResourceManager.GetString("Processors", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Dateien kopieren.
        '''</summary>
        Public Shared ReadOnly Property sCaptionCopyUserFiles() As String
            Get
                Return ResourceManager.GetString("sCaptionCopyUserFiles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Es ist ein Fehler aufgetreten.
        '''</summary>
        Public Shared ReadOnly Property sCaptionsErrorStartingPCD() As String
            Get
                Return ResourceManager.GetString("sCaptionsErrorStartingPCD", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to für das Beenden der gestarteten Shell-Scripte.
        '''</summary>
        Public Shared ReadOnly Property sCbx_PrePCDMIS_ForTheTerminationOfTheShellCommands() As String
            Get
                Return ResourceManager.GetString("sCbx_PrePCDMIS_ForTheTerminationOfTheShellCommands", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Millisekunde(n).
        '''</summary>
        Public Shared ReadOnly Property sCbx_PrePCDMIS_Milliseconds() As String
            Get
                Return ResourceManager.GetString("sCbx_PrePCDMIS_Milliseconds", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unbegrenzt.
        '''</summary>
        Public Shared ReadOnly Property sCbx_PrePCDMIS_Unlimited() As String
            Get
                Return ResourceManager.GetString("sCbx_PrePCDMIS_Unlimited", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Auf Shell-Skript warten bevor PC-DMIS startet für maximal.
        '''</summary>
        Public Shared ReadOnly Property sCbx_PrePCDMIS_Wait() As String
            Get
                Return ResourceManager.GetString("sCbx_PrePCDMIS_Wait", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Der Befehl aus Zeile &apos;{0}&apos; der Datei &apos;{1}&apos; kann nicht ausgeführt werden. Die nächste Zeile wird gleich ausgeführt. (Grund: {2}).
        '''</summary>
        Public Shared ReadOnly Property sErrorBefehlzeile() As String
            Get
                Return ResourceManager.GetString("sErrorBefehlzeile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Beim kopieren der Dateien ist ein Fehler aufgetreten.
        '''Die IO-Operation wurde abgebrochen weil eine Ausnahmefehler festgestellt wurde.
        '''{0}.
        '''</summary>
        Public Shared ReadOnly Property sErrorCopyUserFiles() As String
            Get
                Return ResourceManager.GetString("sErrorCopyUserFiles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Es ist ein Fehler in der Befehlszeilendatei &apos;{0}&apos; im folgenden Befehl aufgetreten: &apos;{1}&apos; (Grund: {2}).
        '''</summary>
        Public Shared ReadOnly Property sErrorInBefehlszeilenDatei() As String
            Get
                Return ResourceManager.GetString("sErrorInBefehlszeilenDatei", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} ist bereits ausgeführt.
        '''</summary>
        Public Shared ReadOnly Property sErrorPCDIsRunningAlready() As String
            Get
                Return ResourceManager.GetString("sErrorPCDIsRunningAlready", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Die Datei &apos;pcdlrn.exe&apos; wurde nicht gefunden. Der angegebene Pfad lautet:
        '''&apos;{0}&apos;
        '''.
        '''</summary>
        Public Shared ReadOnly Property sErrorPCDLRNEXE() As String
            Get
                Return ResourceManager.GetString("sErrorPCDLRNEXE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Der Registry-Key &apos;{0}&apos; existiert nicht im UnterKey &apos;{1}&apos;. Das Schreiben dieses Wertes wird übersprungen..
        '''</summary>
        Public Shared ReadOnly Property sErrorRegistryKeyDoesntExist() As String
            Get
                Return ResourceManager.GetString("sErrorRegistryKeyDoesntExist", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fehler beim schreiben des Registry-Wertes &apos;{0}&apos;. ({1}).
        '''</summary>
        Public Shared ReadOnly Property sErrorSchreibenRegistry() As String
            Get
                Return ResourceManager.GetString("sErrorSchreibenRegistry", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fehler beim schreiben des Registry-Wertes.
        '''</summary>
        Public Shared ReadOnly Property sErrorSchreibenRegistryCaption() As String
            Get
                Return ResourceManager.GetString("sErrorSchreibenRegistryCaption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Beim Start der Anwendung ist ein Fehler aufgetreten: &apos;{0}&apos; (Grund: {1}).
        '''</summary>
        Public Shared ReadOnly Property sErrorStartingPCD() As String
            Get
                Return ResourceManager.GetString("sErrorStartingPCD", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Setup.
        '''</summary>
        Public Shared ReadOnly Property SetupToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("SetupToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Setup PC-DMIS Versions.
        '''</summary>
        Public Shared ReadOnly Property SetupVersionsToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("SetupVersionsToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to von.
        '''</summary>
        Public Shared ReadOnly Property sFromCopyUserFiles() As String
            Get
                Return ResourceManager.GetString("sFromCopyUserFiles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Die Datei &apos;{0}&apos; kann nicht gelesen werden..
        '''</summary>
        Public Shared ReadOnly Property sMsgFehlerBeimLesenStandarddatei_DieDatei() As String
            Get
                Return ResourceManager.GetString("sMsgFehlerBeimLesenStandarddatei_DieDatei", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fehler beim Lesen der Datei.
        '''</summary>
        Public Shared ReadOnly Property sMsgFehlerBeimLesenStandarddatei_Fehler() As String
            Get
                Return ResourceManager.GetString("sMsgFehlerBeimLesenStandarddatei_Fehler", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Die PC-DMIS Standarddatei konnte nicht gelesen werden..
        '''</summary>
        Public Shared ReadOnly Property sMsgFehlerBeimLesenStandarddatei_KannNicht() As String
            Get
                Return ResourceManager.GetString("sMsgFehlerBeimLesenStandarddatei_KannNicht", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Die PC-Dmis Standarddatei wurde nicht geladen.
        '''</summary>
        Public Shared ReadOnly Property sMsgFehlerBeimLesenStandarddatei_LesenWirdDeaktiviert() As String
            Get
                Return ResourceManager.GetString("sMsgFehlerBeimLesenStandarddatei_LesenWirdDeaktiviert", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Zum Benutzung der Standard-Datei kann man im Setup-Dialog den Eintrag &apos;Standard-Datei Festlegen&apos; aufrufen..
        '''</summary>
        Public Shared ReadOnly Property sMsgZumBenutzenDerStandardDateiMenueintragselektieren() As String
            Get
                Return ResourceManager.GetString("sMsgZumBenutzenDerStandardDateiMenueintragselektieren", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to PC-DMIS wird gestartet, bitte warten Sie...
        '''.
        '''</summary>
        Public Shared ReadOnly Property sPCDMISIsLaunchingPleaseWait() As String
            Get
                Return ResourceManager.GetString("sPCDMISIsLaunchingPleaseWait", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Speichern.
        '''</summary>
        Public Shared ReadOnly Property SpeichernToolStripButton() As String
            Get
                Return ResourceManager.GetString("SpeichernToolStripButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sprache.
        '''</summary>
        Public Shared ReadOnly Property SpracheToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("SpracheToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Standard-Datei festlegen.
        '''</summary>
        Public Shared ReadOnly Property StandardDateiFestlegenToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("StandardDateiFestlegenToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Standard-Datei.
        '''</summary>
        Public Shared ReadOnly Property StandardDateiStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("StandardDateiStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Standard-Datei verwenden.
        '''</summary>
        Public Shared ReadOnly Property StandardDateiVerwendenToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("StandardDateiVerwendenToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to nach.
        '''</summary>
        Public Shared ReadOnly Property sToCopyUserFiles() As String
            Get
                Return ResourceManager.GetString("sToCopyUserFiles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to nur Dateien mit der Endung .exe/.cmd/.bat/.com/.pif sind als Befehlsdatei erlaubt. Der Datei / Ordnername ist unzulässig..
        '''</summary>
        Public Shared ReadOnly Property sUnzulässigeEXE() As String
            Get
                Return ResourceManager.GetString("sUnzulässigeEXE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Český.
        '''</summary>
        Public Shared ReadOnly Property TschechischToolStripMenuItemText() As String
            Get
                Return ResourceManager.GetString("TschechischToolStripMenuItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Starteinstellungen.
        '''</summary>
        Public Shared ReadOnly Property ucPCDlblStartupOptionsText() As String
            Get
                Return ResourceManager.GetString("ucPCDlblStartupOptionsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Bitte korrigieren Sie den Datei- bzw. Ordnerpfad um fortzufahren.
        '''</summary>
        Public Shared ReadOnly Property ucPCDValidatingTabPage() As String
            Get
                Return ResourceManager.GetString("ucPCDValidatingTabPage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Zielordner.
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersion_gbx_DestinationFolder_Text() As String
            Get
                Return ResourceManager.GetString("ucPCDVersion_gbx_DestinationFolder_Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to ...
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionbtnBrowse() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionbtnBrowse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Verzeichnisse.
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionGroupBox_DirectoriesText() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionGroupBox_DirectoriesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Installationsverzeichnis.
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionlblInstallDirText() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionlblInstallDirText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to PART Programm-Verzeichnis.
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionlblPPDirText() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionlblPPDirText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Aufnahmen-Verzeichnis.
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionlblProbeDirText() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionlblProbeDirText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Einstellungs-Verzeichnis.
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionlblSettingsDirText() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionlblSettingsDirText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Befehlsdateien (shell scripts):.
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionlblShellCommandFileText() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionlblShellCommandFileText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unterprogramm-Verzeichnis.
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionlblSubProgDirText() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionlblSubProgDirText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Versionsname.
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionlblVersionNameText() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionlblVersionNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Bitte wählen Sie die ausführbare Datei..
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionPCDLRNEXEFileDialogDescription() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionPCDLRNEXEFileDialogDescription", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Bitte wählen Sie das PART Programm-Verzeichnis..
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionPPDirFolderDialogDescription() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionPPDirFolderDialogDescription", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Bitte wählen Sie das Probe-Verzeichnis..
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionProbeDirFolderDialogDescription() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionProbeDirFolderDialogDescription", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Bitte wählen Sie das Einstellungs-Verzeichnis..
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionSettingsDirFolderDialogDescription() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionSettingsDirFolderDialogDescription", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Bitte wählen Sie das Befehlsdateien-Verzeichnis..
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionShellCommandFileDirFolderDialogDescription() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionShellCommandFileDirFolderDialogDescription", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Bitte wählen Sie das SubProgramm-Verzeichnis..
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersionSubProgDirFolderDialogDescription() As String
            Get
                Return ResourceManager.GetString("ucPCDVersionSubProgDirFolderDialogDescription", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Neue Version....
        '''</summary>
        Public Shared ReadOnly Property ucPCDVersiontbxNeueVersionText() As String
            Get
                Return ResourceManager.GetString("ucPCDVersiontbxNeueVersionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Erweitert.
        '''</summary>
        Public Shared ReadOnly Property XceedColorPicker_Advanced() As String
            Get
                Return ResourceManager.GetString("XceedColorPicker_Advanced", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Standardfarben.
        '''</summary>
        Public Shared ReadOnly Property XceedColorPicker_StandardFarben() As String
            Get
                Return ResourceManager.GetString("XceedColorPicker_StandardFarben", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Standard.
        '''</summary>
        Public Shared ReadOnly Property XceedColorPicker_Standart() As String
            Get
                Return ResourceManager.GetString("XceedColorPicker_Standart", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Verfügbare Farben.
        '''</summary>
        Public Shared ReadOnly Property XceedColorPicker_VerfügbareFarben() As String
            Get
                Return ResourceManager.GetString("XceedColorPicker_VerfügbareFarben", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
