Imports System.IO

''' <summary>
''' Writes the program's Trace output to Starter.log in the Starter's folder of the user's
''' application data. The file is opened for appending and shared, so a later writer (a language
''' switch builds one) and a viewer can open it too.
''' </summary>
Public Class LogfileWriter
    Implements ILogfileReader

    Private ReadOnly _folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Starter")
    Private ReadOnly _file As String = Path.Combine(_folder, "Starter.log")
    Private ReadOnly _listener As TextWriterTraceListener

    Public Sub New()
        Directory.CreateDirectory(_folder)
        Dim stream As New FileStream(_file, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
        _listener = New TextWriterTraceListener(New StreamWriter(stream) With {.AutoFlush = True})
        Trace.Listeners.Add(_listener)
    End Sub

    ''' <summary>
    ''' Stops logging through this writer and releases the file.
    ''' </summary>
    Public Sub CloseOpenFileStream() Implements ILogfileReader.CloseOpenFileStream
        Trace.Listeners.Remove(_listener)
        _listener.Close()
    End Sub

    Public Sub OpenLogfile() Implements ILogfileReader.OpenLogfile
        Process.Start(New ProcessStartInfo(_file) With {.UseShellExecute = True})
    End Sub

    Public Sub OpenLogfileFolder() Implements ILogfileReader.OpenLogfileFolder
        Process.Start(New ProcessStartInfo(_folder) With {.UseShellExecute = True})
    End Sub

End Class
