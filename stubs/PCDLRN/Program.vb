' Stand-in for PCDLRN.EXE, the measuring program that the Starter launches and that is not
' rebuilt here. It only shows a window and carries version information (company, product, file
' version in PCDLRN.vbproj), so that a launch can be tried end to end and ClsPCDInfo has a real
' file to read.
Imports System.Windows.Forms

Module Program
    Sub Main(args As String())
        Application.Run(New Form With {.Text = "PCDLRN stand-in " & String.Join(" ", args)})
    End Sub
End Module
