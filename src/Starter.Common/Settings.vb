''' <summary>
''' The Starter's settings, kept between runs. A new object holds the defaults: the neutral
''' language of the resources (German), no colour, no standard versions file, no last-used version.
''' </summary>
Public Class Settings
    Public Property CultureInfoName As String = "de-DE"
    Public Property Language As String = "de"
    ''' <summary>
    ''' #AARRGGBB, or empty for the default background.
    ''' </summary>
    Public Property SelectedColorHex As String = String.Empty
    Public Property IsReadFromStandardVersionsFile As Boolean
    Public Property StandardVersionsFile As String = String.Empty
    Public Property IndexLastUsedRadiobutton As Integer = -1
    ''' <summary>
    ''' Milliseconds the launch waits after starting the program, before the post commands.
    ''' </summary>
    Public Property CurrentTimeoutPCDMIS As Integer = 10000
    ''' <summary>
    ''' Milliseconds each post command may run.
    ''' </summary>
    Public Property CurrentTimeoutPostPCDMIS As Integer = 5000
End Class
