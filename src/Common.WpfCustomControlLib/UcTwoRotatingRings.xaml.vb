' Code-behind of a user control that declares only two Brush dependency properties, AussenBrush
' and InnenBrush. Neither property registers a change callback, so this code reacts to no change,
' and their values take effect only where something reads or binds to them.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class UcTwoRotatingRings

	Public Sub New()

		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()

		' Fügen Sie Initialisierungen nach dem InitializeComponent() Aufruf hinzu
	End Sub

#Region "Control properties"
	' ===== Control properties =====


	Public Shared ReadOnly AussenBrushProperty As DependencyProperty =
	   DependencyProperty.Register(
		 NameOf(AussenBrush),
		 GetType(Brush),
		 GetType(UcTwoRotatingRings),
		 New PropertyMetadata(
			 New SolidColorBrush(Color.FromRgb(90, 255, 0))
		 )
	 )

	''' <summary>
	''' Returns the locally set brush, or else the default green brush (90, 255, 0) from the
	''' metadata.
	''' </summary>
	Public Property AussenBrush As Brush
		Get
			Return GetValue(AussenBrushProperty)
		End Get
		Set(value As Brush)
			SetValue(AussenBrushProperty, value)
		End Set
	End Property

	''' <summary>
	''' The metadata default is one brush instance, which every control that leaves the property
	''' unset shares.
	''' </summary>
	Public Shared ReadOnly InnenBrushProperty As DependencyProperty =
	   DependencyProperty.Register(
		 NameOf(InnenBrush),
		 GetType(Brush),
		 GetType(UcTwoRotatingRings),
		 New PropertyMetadata(
			 New SolidColorBrush(Color.FromRgb(253, 255, 30))
		 )
	 )

	Public Property InnenBrush As Brush
		Get
			Return GetValue(InnenBrushProperty)
		End Get
		Set(value As Brush)
			SetValue(InnenBrushProperty, value)
		End Set
	End Property

#End Region

End Class
