Imports System.Windows.Controls

''' <summary>
''' Partial class for UcPCDVersion.xaml; its bindings resolve against whatever DataContext the host
''' assigns.
''' </summary>
Public Class UcPCDVersion

End Class
