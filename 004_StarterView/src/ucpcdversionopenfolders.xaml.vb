''' <summary>
''' Partial class for ucpcdversionopenfolders.xaml; its two buttons declare no Click handler or
''' command.
''' </summary>
Public Class UcPCDVersionOpenFolders

End Class
