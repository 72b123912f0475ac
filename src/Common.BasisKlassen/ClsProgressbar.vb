Imports System.Windows

''' <summary>
''' State of one progress bar, handed to the status bar presenter. A Text of Nothing keeps the
''' text the bar shows.
''' </summary>
Public Class ClsProgressbar
    Public Property Visibility As Visibility = Visibility.Hidden
    Public Property Text As String
    Public Property Maximum As Double
    Public Property Value As Double
End Class
