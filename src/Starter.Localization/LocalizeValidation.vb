''' <summary>
''' Supplies validation messages, with each read-only property looking up one string from the same
''' PCDStarter resource manager. The lookup uses the calling thread's current UI culture at the
''' moment of the read, so nothing is cached between reads.
''' </summary>
Public Class LocalizeValidation
    Public Sub New()
    End Sub
    Public ReadOnly Property FührendeLeerzeichenNichtZulässig As String
        Get
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("LeadingSpacesNotAllowed", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    Public ReadOnly Property DateiNichtVorhanden As String
        Get
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("FileDoesntExist", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    Public ReadOnly Property OrdnerNichtVorhanden As String
        Get
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("FolderDoesntExist", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    Public ReadOnly Property Fehler As String
        Get
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ErrorText", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
    Public ReadOnly Property PleaseCorrecFileOrPathname As String
        Get
            ' This message is stored under a key named after the validating tab page, so the key
            ' string, not the property name, decides which text appears.
            Return Starter.Resources.PCDStarter.ResourceManager.GetString("ucPCDValidatingTabPage", Threading.Thread.CurrentThread.CurrentUICulture)
        End Get
    End Property
End Class
