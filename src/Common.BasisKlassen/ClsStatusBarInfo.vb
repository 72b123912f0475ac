Imports System.Windows

''' <summary>
''' Status bar update: the main activity text and the state of a progress bar. ForProgressbar
''' names the bar the update is meant for; a Hauptaktivität of Nothing keeps the current text.
''' </summary>
Public Class ClsStatusBarInfo

    Public Enum ENUM_PROGRESSBAR
        ONE
        TWO
    End Enum

    Public Property ForProgressbar As ENUM_PROGRESSBAR = ENUM_PROGRESSBAR.ONE
    Public Property Hauptaktivität As String
    Public Property Visibility As Visibility = Visibility.Hidden
    Public Property Text As String
    Public Property IsIndeterminate As Boolean
    Public Property PGBMaximum As Double
    Public Property Value As Double
    Public Property ProgressbarOne As New ClsProgressbar
End Class
