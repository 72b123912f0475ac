' Carries a requested WPF SizeToContent mode together with the StarterViewModel that sends it. The
' constructor stores both values and records the chosen mode in the trace output.
Imports System.Windows

Namespace Messages

    Namespace StarterWindow

        ''' <summary>
        ''' Message, um die SizeToContent-Eigenschaft des WPF-Fensters zu ändern
        ''' </summary>
        ''' <remarks>s. auch: StarterWindow.xaml.vb</remarks>
        Public Class SizeToContentMessage

            Public Property SizeToContent As SizeToContent
            Public Property StarterPresenter As StarterViewModel

            Public Sub New(_SizeToContent As SizeToContent, _StarterPresenter As StarterViewModel)
                Me.SizeToContent = _SizeToContent
                Me.StarterPresenter = _StarterPresenter
                ' Trace output only appears where a trace listener is configured.
                Trace.WriteLine("SizeToContentMessage created with SizeToContent: " & Me.SizeToContent.ToString())
            End Sub

        End Class

    End Namespace

End Namespace
