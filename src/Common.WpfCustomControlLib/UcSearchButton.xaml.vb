''' <summary>
''' Button whose only content is one glyph from the Segoe MDL2 Assets font.
''' </summary>
Public Class UcSearchButton
	Public Sub New()

		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()

		' Fügen Sie Initialisierungen nach dem InitializeComponent() Aufruf hinzu
	End Sub
End Class
