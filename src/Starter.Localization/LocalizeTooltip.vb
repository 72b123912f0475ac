''' <summary>
''' Supplies tooltip texts for toolbar actions, with each read-only property fetching one string
''' from the shared PCDStarter resource manager. The class holds no state and caches nothing: every
''' read does a fresh lookup with the calling thread's current UI culture, so switching that culture
''' changes the next result without creating a new instance.
''' </summary>
Public Class LocalizeTooltip
    Public Sub New()
    End Sub
    Public ReadOnly Property Öffnen As String
        Get
            ' The lookup runs on every access. If the key is missing for the culture and its
            ' fallbacks, GetString returns Nothing rather than throwing.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ÖffnenToolStripButton", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    Public ReadOnly Property SpeichernUnter As String
        Get
            ' This property returns the text stored under the Speichern button key, so any save-as
            ' wording must live in that resource entry.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("SpeichernToolStripButton", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    Public ReadOnly Property NachLinks As String
        Get
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("MoveLeftToolStripButton", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    Public ReadOnly Property NachRechts As String
        Get
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("MoveRightToolStripButton", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    Public ReadOnly Property AddNew As String
        Get
            ' AddNew and Delete read German keys (Neu, Löschen) even though their property names
            ' are English. Renaming either side must leave the key string unchanged.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("NeuToolStripButton", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    Public ReadOnly Property Delete As String
        Get
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("LöschenToolStripButton", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    Public ReadOnly Property Ausschneiden As String
        Get
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("AusschneidenToolStripButton", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    Public ReadOnly Property Kopieren As String
        Get
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("KopierenToolStripButton", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    Public ReadOnly Property Einfügen As String
        Get
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("EinfügenToolStripButton", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
End Class
