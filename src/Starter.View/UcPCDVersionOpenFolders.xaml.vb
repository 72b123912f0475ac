''' <summary>
''' Partial class for UcPCDVersionOpenFolders.xaml; its two buttons open the part programs and the
''' user files folder of the selected version through CommandOpenFolder.
''' </summary>
Public Class UcPCDVersionOpenFolders

End Class
