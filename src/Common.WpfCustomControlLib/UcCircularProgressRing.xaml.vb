Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes

''' <summary>
''' Dashed spinning ring. It animates only while IsActive is true and the control is visible, and it
''' restarts the storyboard whenever a visual property changes.
''' </summary>
Public Class UcCircularProgressRing
	' Circumference using reference diameter (constant) so StrokeThickness remains constant
	Private Const BaseDiameter As Double = 100.0
	''' <summary>
	''' The dash pattern is computed against this fixed circumference, about 314.16, rather than the
	''' ellipse's actual size. With the default 6 segments, one segment is 52.36, the same value the
	''' XAML animation uses.
	''' </summary>
	Private Shared ReadOnly BaseCircumference As Double = Math.PI * BaseDiameter
	Private _currentStoryboard As Storyboard

	Public Sub New()

		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()

		' Loaded applies the pattern and starts the animation. Unloaded stops it so a detached
		' control keeps no running storyboard. Visibility changes start or stop it.
		AddHandler Loaded, AddressOf OnLoaded
		AddHandler Unloaded, AddressOf OnUnloaded
		AddHandler IsVisibleChanged, AddressOf OnIsVisibleChanged
		' Fügen Sie Initialisierungen nach dem InitializeComponent() Aufruf hinzu
	End Sub

#Region "Dependency Properties"
	' ===== Visual dependency properties =====

	Public Shared ReadOnly RingThicknessProperty As DependencyProperty = DependencyProperty.Register(
    NameOf(RingThickness), GetType(Double), GetType(UcCircularProgressRing),
    New PropertyMetadata(6.0, AddressOf OnRenderAffectsChanged))

	Public Property RingThickness As Double
		Get
			Return GetValue(RingThicknessProperty)
		End Get
		Set(value As Double)
			SetValue(RingThicknessProperty, value)
		End Set
	End Property

	Public Shared ReadOnly IsActiveProperty As DependencyProperty = DependencyProperty.Register(
    NameOf(IsActive), GetType(Boolean), GetType(UcCircularProgressRing),
    New PropertyMetadata(True, AddressOf OnIsActiveChanged))

	Public Property IsActive As Boolean
		Get
			Return GetValue(IsActiveProperty)
		End Get
		Set(value As Boolean)
			SetValue(IsActiveProperty, value)
		End Set
	End Property

	Private Shared Sub OnIsActiveChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
		DirectCast(d, UcCircularProgressRing).UpdateAnimation()
	End Sub

	Public Shared ReadOnly RotationSpeedProperty As DependencyProperty = DependencyProperty.Register(
    NameOf(RotationSpeed), GetType(Double), GetType(UcCircularProgressRing),
    New PropertyMetadata(1.0, AddressOf OnRenderAffectsChanged))

	Public Property RotationSpeed As Double
		Get
			Return GetValue(RotationSpeedProperty)
		End Get
		Set(value As Double)
			SetValue(RotationSpeedProperty, value)
		End Set
	End Property

	Public Shared ReadOnly SegmentCountProperty As DependencyProperty = DependencyProperty.Register(
     NameOf(SegmentCount), GetType(Integer), GetType(UcCircularProgressRing),
     New PropertyMetadata(6, AddressOf OnRenderAffectsChanged))

	Public Property SegmentCount As Integer
		Get
			Return GetValue(SegmentCountProperty)
		End Get
		Set(value As Integer)
			SetValue(SegmentCountProperty, value)
		End Set
	End Property

	Public Shared ReadOnly SegmentFillRatioProperty As DependencyProperty = DependencyProperty.Register(
     NameOf(SegmentFillRatio), GetType(Double), GetType(UcCircularProgressRing),
     New PropertyMetadata(0.4, AddressOf OnRenderAffectsChanged)) ' fraction of each dash that is filled (0..1)

	Public Property SegmentFillRatio As Double
		Get
			Return GetValue(SegmentFillRatioProperty)
		End Get
		Set(value As Double)
			SetValue(SegmentFillRatioProperty, value)
		End Set
	End Property

	Public Shared ReadOnly IsClockwiseProperty As DependencyProperty = DependencyProperty.Register(
     NameOf(IsClockwise), GetType(Boolean), GetType(UcCircularProgressRing),
     New PropertyMetadata(True, AddressOf OnRenderAffectsChanged))

	Public Property IsClockwise As Boolean
		Get
			Return GetValue(IsClockwiseProperty)
		End Get
		Set(value As Boolean)
			SetValue(IsClockwiseProperty, value)
		End Set
	End Property
	''' <summary>
	''' Any visual property change redraws the dashes and restarts the storyboard, so the new
	''' lengths, durations and direction take effect.
	''' </summary>
	Private Shared Sub OnRenderAffectsChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
		Dim c = DirectCast(d, UcCircularProgressRing)
		c.UpdateDashPattern()
		c.UpdateAnimation()
	End Sub


#End Region

#Region "Event handler"
	Private Sub OnLoaded(sender As Object, e As RoutedEventArgs)
		UpdateDashPattern()
		UpdateAnimation()
	End Sub

#End Region

	Private Sub OnUnloaded(sender As Object, e As RoutedEventArgs)
		StopAnimation()
	End Sub

	Private Sub OnIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
		UpdateAnimation()
	End Sub

	Private Sub UpdateDashPattern()
		If ring Is Nothing Then Return
		' A SegmentCount below 1 is treated as 1.
		Dim segs As Integer = Math.Max(1, Me.SegmentCount)
		' Read raw ratio and guard against NaN/Infinity then clamp
		Dim rawRatio = Me.SegmentFillRatio
		If Double.IsNaN(rawRatio) OrElse Double.IsInfinity(rawRatio) Then rawRatio = 0.4
		' Clamping to 0.05..0.95 keeps both dash and gap non-zero. With 6 segments and ratio 0.4,
		' the dash is 20.94 and the gap is 31.42.
		Dim ratio As Double = Math.Max(0.05, Math.Min(0.95, rawRatio))

		Dim segLength As Double = BaseCircumference / segs
		Dim dashLength As Double = segLength * ratio
		Dim gapLength As Double = segLength - dashLength

		Dim dashArray As New DoubleCollection()
		dashArray.Add(dashLength)
		dashArray.Add(gapLength)

		ring.StrokeDashArray = dashArray
	End Sub

	Friend Sub UpdateAnimation()
		If IsActive AndAlso IsVisible Then
			StartOrUpdateStoryboard()
		Else
			StopAnimation()
		End If
	End Sub

	Private Sub StartOrUpdateStoryboard()
		' Find template Storyboard (template resource)
		Dim template = TryCast(Me.Resources("SpinStoryboard"), Storyboard)
		If template Is Nothing Then
			Return
		End If

		' Stop any previously running instance
		If _currentStoryboard IsNot Nothing Then
			' The previous clone is stopped before being replaced, so two clocks never drive the
			' same properties.
			_currentStoryboard.Stop(Me)
			_currentStoryboard = Nothing
		End If

		' Clone the template so we can modify the clone at runtime (templates are usually frozen)
		Dim sb As Storyboard = template.Clone()

		' Guard RotationSpeed against invalid or non-positive values
		Dim speed As Double = Me.RotationSpeed
		' A NaN, infinite, zero or negative speed falls back to 1.0.
		If Double.IsNaN(speed) OrElse Double.IsInfinity(speed) OrElse speed <= 0 Then speed = 1.0

		Dim segs As Integer = Math.Max(1, Me.SegmentCount)
		Dim rawRatio = Me.SegmentFillRatio
		If Double.IsNaN(rawRatio) OrElse Double.IsInfinity(rawRatio) Then rawRatio = 0.4
		Dim ratio As Double = Math.Max(0.05, Math.Min(0.95, rawRatio))

		Dim segLength As Double = BaseCircumference / segs
		Dim dashLength As Double = segLength * ratio
		Dim gapLength As Double = segLength - dashLength
		' This equals segLength. Shifting the offset by exactly one pattern length makes each
		' repeat line up seamlessly; with 6 segments that is 52.36.
		Dim totalPatternLength As Double = dashLength + gapLength

		' Determine direction: IsClockwise default = true
		Dim direction As Double = If(Me.IsClockwise, 1.0, -1.0)

		' Adjust durations according to RotationSpeed: durationSeconds / speed
		For Each child As Timeline In DirectCast(sb, TimelineGroup).Children
			Dim da = TryCast(child, DoubleAnimation)
			If da IsNot Nothing Then
				' Adjust duration (guard too-small durations)
				If da.Duration.HasTimeSpan Then
					Dim baseSec = da.Duration.TimeSpan.TotalSeconds
					Dim newSec = baseSec / speed
					' Durations are divided by speed with a floor of 0.02 s. At speed 2, 1 s
					' becomes 0.5 s and 1.5 s becomes 0.75 s. At speed 100, 0.01 s is raised to
					' 0.02 s.
					If newSec < 0.02 Then newSec = 0.02
					da.Duration = TimeSpan.FromSeconds(newSec)
				End If

				' Ensure the animation targets the intended element if the clone lost TargetName/TargetProperty
				Dim prop = Storyboard.GetTargetProperty(da)
				Dim tName = Storyboard.GetTargetName(da)
				' Only the ring's StrokeDashOffset animation and spin's Angle animation are
				' rewritten. Other children keep the template's values.
				If tName = "ring" Then
					If prop IsNot Nothing AndAlso Not String.IsNullOrEmpty(prop.Path) AndAlso prop.Path.Contains("StrokeDashOffset") Then
						' Set From explicitly and multiply 'To' by direction so negative increases produce counter-clockwise visual rotation
						da.From = 0.0
						' A negative To reverses the dash travel, which gives counter-clockwise
						' motion.
						da.To = totalPatternLength * direction
					End If
				End If

				If tName = "spin" Then
					If prop IsNot Nothing AndAlso Not String.IsNullOrEmpty(prop.Path) AndAlso prop.Path.Contains("Angle") Then
						' Ensure full-rotation animation uses direction so clockwise/counter-clockwise flips angle delta sign
						da.From = 0.0
						da.To = 360.0 * direction
					End If
				End If
			End If
		Next

		_currentStoryboard = sb
		' Begin as controllable so the running storyboard can be stopped later
		_currentStoryboard.Begin(Me, True)
	End Sub

	''' <summary>
	''' Stopping clears the animated values back to their base values. The template is stopped only
	''' when no clone is tracked.
	''' </summary>
	Private Sub StopAnimation()
		If _currentStoryboard IsNot Nothing Then
			_currentStoryboard.Stop(Me)
			_currentStoryboard = Nothing
			Return
		End If

		' Fallback: attempt to stop template if no running clone exists
		Dim template = TryCast(Me.Resources("SpinStoryboard"), Storyboard)
		If template IsNot Nothing Then
			template.Stop(Me)
		End If
	End Sub

End Class
