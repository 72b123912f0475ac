' Stand-in for VistaFolderBrowserDialog of the NuGet package Ookii.Dialogs.Wpf, which the package
' registry does not serve. Only the members that this project calls are declared; the work is
' handed on to WPF's own Microsoft.Win32.OpenFolderDialog. Compiled into Starter.Presentation; the
' Global namespace keeps the package's own full name.
Namespace Global.Ookii.Dialogs.Wpf

    Public Class VistaFolderBrowserDialog

        Public Property Description As String
        ''' <summary>
        ''' Shows Description as the dialog's title. The folder dialog has no other place for it.
        ''' </summary>
        Public Property UseDescriptionForTitle As Boolean
        ''' <summary>
        ''' The folder shown first; after OK, the chosen folder.
        ''' </summary>
        Public Property SelectedPath As String

        Public Function ShowDialog() As Boolean?
            Dim dialog As New Microsoft.Win32.OpenFolderDialog With {.InitialDirectory = SelectedPath}
            If UseDescriptionForTitle Then dialog.Title = Description
            Dim result = dialog.ShowDialog()
            If result = True Then SelectedPath = dialog.FolderName
            Return result
        End Function

    End Class

End Namespace
