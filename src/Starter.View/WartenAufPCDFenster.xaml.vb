' Asks the Desktop Window Manager to draw this waiting window with rounded corners once its native
' handle exists.
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Interop
Public Class WartenAufPCDFenster

    Private Const DWMWA_WINDOW_CORNER_PREFERENCE As Integer = 33

    ' Fenster-Borders mit abgerundeten Ecken
    <DllImport("dwmapi.dll", EntryPoint:="DwmSetWindowAttribute")>
    Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer
    End Function

    Private Enum DWM_WINDOW_CORNER_PREFERENCE
        DWMWCP_DEFAULT = 0
        DWMWCP_DONOTROUND = 1
        DWMWCP_ROUND = 2
        DWMWCP_ROUNDSMALL = 3
    End Enum

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        AddHandler Me.SourceInitialized, AddressOf WartenAufPCDFenster_SourceInitialized

    End Sub

#Region "Rounded window corners"

    ''' <summary>
    ''' SourceInitialized is the first point where the window has an HWND, so the DWM attribute
    ''' cannot be set earlier, for example in the constructor.
    ''' </summary>
    Private Sub WartenAufPCDFenster_SourceInitialized(sender As Object, e As EventArgs)
        Dim interopHelper As WindowInteropHelper = New WindowInteropHelper(Me)
        Dim hwnd As IntPtr = interopHelper.Handle
        If hwnd = IntPtr.Zero Then
            ' handle nicht gesetzt
        Else
            ' handle gesetzt
            Try
                Dim attribute As Integer
                attribute = DWM_WINDOW_CORNER_PREFERENCE.DWMWCP_ROUND
                ' The value is passed ByRef together with its size of 4 bytes. The returned
                ' HRESULT is not checked and any exception is swallowed, so the window keeps its
                ' default corners if the call fails.
                DwmSetWindowAttribute(hwnd, DWMWA_WINDOW_CORNER_PREFERENCE, attribute, Marshal.SizeOf(GetType(Integer)))
            Catch
            End Try
        End If
    End Sub
#End Region
End Class
