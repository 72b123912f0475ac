' Attached properties that make a TextBlock show Text with each case-insensitive, culture-aware
' occurrence of HighlightText drawn as its own run in the highlight brushes. A change to any of
' the four properties on a TextBlock goes through OnAnyChanged to Rebuild, which recreates all
' inlines from scratch. On element types other than TextBlock the values are stored but nothing is
' drawn.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media

Namespace SimplePropertyGrid
''' <summary>
''' Hebt in einem <see cref="TextBlock"/> den gesuchten Text farbig hervor.
''' </summary>
Public NotInheritable Class TextHighlightBehavior
	''' <summary>
	''' The class is never instantiated; it only hosts shared attached-property members.
	''' </summary>
	Private Sub New()
	End Sub

	' Master-Text (Display value)
	Public Shared ReadOnly TextProperty As DependencyProperty =
       DependencyProperty.RegisterAttached("Text", GetType(String), GetType(TextHighlightBehavior),
			   New PropertyMetadata(String.Empty, AddressOf OnAnyChanged))

	Public Shared Function GetText(d As DependencyObject) As String
		Return CStr(d.GetValue(TextProperty))
	End Function

	Public Shared Sub SetText(d As DependencyObject, value As String)
		d.SetValue(TextProperty, value)
	End Sub

	' Suchstring
	Public Shared ReadOnly HighlightTextProperty As DependencyProperty =
         DependencyProperty.RegisterAttached("HighlightText", GetType(String), GetType(TextHighlightBehavior),
           New PropertyMetadata(String.Empty, AddressOf OnAnyChanged))

	Public Shared Function GetHighlightText(d As DependencyObject) As String
		Return CStr(d.GetValue(HighlightTextProperty))
	End Function

	Public Shared Sub SetHighlightText(d As DependencyObject, value As String)
		d.SetValue(HighlightTextProperty, value)
	End Sub

	' Highlight-Hintergrund
	Public Shared ReadOnly HighlightBackgroundProperty As DependencyProperty =
           DependencyProperty.RegisterAttached("HighlightBackground", GetType(Brush), GetType(TextHighlightBehavior),
             New PropertyMetadata(New SolidColorBrush(Color.FromRgb(255, 241, 122)), AddressOf OnAnyChanged))

	Public Shared Sub SetHighlightBackground(d As DependencyObject, value As Brush)
		d.SetValue(HighlightBackgroundProperty, value)
	End Sub

	Public Shared Function GetHighlightBackground(d As DependencyObject) As Brush
		Return CType(d.GetValue(HighlightBackgroundProperty), Brush)
	End Function

	' Highlight-Vordergrund
	Public Shared ReadOnly HighlightForegroundProperty As DependencyProperty =
          DependencyProperty.RegisterAttached("HighlightForeground", GetType(Brush), GetType(TextHighlightBehavior),
                  New PropertyMetadata(Brushes.Black, AddressOf OnAnyChanged))

	Public Shared Function GetHighlightForeground(d As DependencyObject) As Brush
		Return CType(d.GetValue(HighlightForegroundProperty), Brush)
	End Function

	Public Shared Sub SetHighlightForeground(d As DependencyObject, value As Brush)
		d.SetValue(HighlightForegroundProperty, value)
	End Sub

	''' <summary>
	''' All four attached properties share this callback, so changing a brush redraws the runs just
	''' as changing the text does.
	''' </summary>
	Private Shared Sub OnAnyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
		Dim tb = TryCast(d, TextBlock)
		If tb IsNot Nothing Then Rebuild(tb)
	End Sub

	Private Shared Sub Rebuild(tb As TextBlock)
		Dim text = GetText(tb)
		Dim search = GetHighlightText(tb)

		' Clearing first makes the inlines reflect only the latest values, so an empty Text leaves
		' the TextBlock blank.
		tb.Inlines.Clear()

		If String.IsNullOrEmpty(text) Then Return

		If String.IsNullOrEmpty(search) Then
			tb.Inlines.Add(New Run(text))
			Return
		End If

		Dim bg = GetHighlightBackground(tb)
		Dim fg = GetHighlightForeground(tb)
		' Example: text "xAbyab" with search "ab" gives a plain "x", a highlighted "Ab" (idx 3), a
		' plain "y", then a highlighted "ab" (idx 6), and the loop ends.
		Dim comp = StringComparison.CurrentCultureIgnoreCase

		Dim idx = 0
		While idx < text.Length
			Dim i = text.IndexOf(search, idx, comp)
			If i < 0 Then
				tb.Inlines.Add(New Run(text.Substring(idx)))
				Exit While
			End If

			' A plain run is emitted only when text lies between the previous match's end and this
			' match.
			If i > idx Then tb.Inlines.Add(New Run(text.Substring(idx, i - idx)))

			' The culture-aware match can differ in length from the search, for example a
			' precomposed "é" against "e" and a combining accent, so it is measured in the text.
			Dim matchLength = 1
			' If no prefix compares equal before the end of the text, the loop stops there and the
			' highlighted run reaches to the end of the text.
			While i + matchLength < text.Length AndAlso Not String.Equals(text.Substring(i, matchLength), search, comp)
				matchLength += 1
			End While

			' The highlight brushes apply only to matched runs; plain runs inherit the TextBlock's
			' own brushes.
			Dim r As New Run(text.Substring(i, matchLength)) With {.Background = bg, .Foreground = fg}
			tb.Inlines.Add(r)
			' The match is at least one character long, so idx always advances and the loop ends. A
			' match at the very end leaves no trailing plain run.
			idx = i + matchLength
		End While
	End Sub
End Class
End Namespace
