Public Class DateHelper

    ''' <summary>
    ''' The text behind the current local time, for trace lines.
    ''' </summary>
    Public Shared Function GetTimeStampedString(text As String) As String
        Return $"{DateTime.Now:yyyy-MM-dd HH:mm:ss.fff} {text}"
    End Function

End Class
