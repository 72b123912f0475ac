' Attached behavior for TextBox that rejects typed or pasted text when the resulting text would
' not be an optional culture minus sign followed by digits, plus an optional single decimal
' separator and digits when AllowDecimal is True. Setting IsAttached to True hooks text input, key
' and paste handlers. Setting it to False unhooks them. AllowDecimal is read on every input, so it
' can change while the behavior is attached.
Option Strict On
Option Explicit On

Imports System
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace SimplePropertyGrid

  ''' <summary>
  ''' Attached Behavior für numerische Eingabefelder
  ''' </summary>
  Public NotInheritable Class NumericInputBehavior

    Public Shared ReadOnly IsAttachedProperty As DependencyProperty =
      DependencyProperty.RegisterAttached("IsAttached", GetType(Boolean), GetType(NumericInputBehavior),
      New PropertyMetadata(False, AddressOf OnIsAttachedChanged))

    ''' <summary>
    ''' Defaults to True, so decimals are accepted unless a TextBox sets this to False.
    ''' </summary>
    Public Shared ReadOnly AllowDecimalProperty As DependencyProperty =
      DependencyProperty.RegisterAttached("AllowDecimal", GetType(Boolean), GetType(NumericInputBehavior),
      New PropertyMetadata(True))

    Private Sub New()
    End Sub

    Public Shared Function GetIsAttached(ByVal obj As DependencyObject) As Boolean
      Return CBool(obj.GetValue(IsAttachedProperty))
    End Function

    Public Shared Sub SetIsAttached(ByVal obj As DependencyObject, ByVal value As Boolean)
      obj.SetValue(IsAttachedProperty, value)
    End Sub

    Private Shared Sub OnIsAttachedChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
      Dim tb = TryCast(d, TextBox)
      If tb Is Nothing Then
        Return
      End If

      If CBool(e.NewValue) Then
        AddHandler tb.PreviewTextInput, AddressOf OnPreviewTextInput
        AddHandler tb.PreviewKeyDown, AddressOf OnPreviewKeyDown
        DataObject.AddPastingHandler(tb, AddressOf OnPaste)
      Else
        RemoveHandler tb.PreviewTextInput, AddressOf OnPreviewTextInput
        RemoveHandler tb.PreviewKeyDown, AddressOf OnPreviewKeyDown
        DataObject.RemovePastingHandler(tb, AddressOf OnPaste)
      End If
    End Sub

    Public Shared Function GetAllowDecimal(ByVal obj As DependencyObject) As Boolean
      Return CBool(obj.GetValue(AllowDecimalProperty))
    End Function

    Public Shared Sub SetAllowDecimal(ByVal obj As DependencyObject, ByVal value As Boolean)
      obj.SetValue(AllowDecimalProperty, value)
    End Sub

    Private Shared Sub OnPreviewTextInput(ByVal sender As Object, ByVal e As TextCompositionEventArgs)
      Dim tb = DirectCast(sender, TextBox)
      Dim allowDecimal = GetAllowDecimal(tb)
      ' Marking the event handled stops the characters from being inserted.
      If Not IsValidInsert(tb, e.Text, allowDecimal) Then
        e.Handled = True
      End If
    End Sub

    Private Shared Sub OnPreviewKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
      ' Space is blocked at the key level, independent of the text-input check.
      If e.Key = Key.Space Then
        e.Handled = True
      End If
    End Sub

    Private Shared Sub OnPaste(ByVal sender As Object, ByVal e As DataObjectPastingEventArgs)
      ' Anything that cannot be supplied as text, for example an image, is refused outright. The
      ' True argument also accepts data that can be converted to text.
      If Not e.SourceDataObject.GetDataPresent(DataFormats.Text, True) Then
        e.CancelCommand()
        Return
      End If

      Dim tb = DirectCast(sender, TextBox)
      Dim text = CStr(e.SourceDataObject.GetData(DataFormats.Text, True))
      Dim allowDecimal = GetAllowDecimal(tb)
      If Not IsValidInsert(tb, text, allowDecimal) Then
        e.CancelCommand()
      End If
    End Sub

    ''' <summary>
    ''' Validates the text as it would look after the insert, not the inserted characters alone. The
    ''' insert replaces the current selection. Example with a German culture: for "12" with the
    ''' caret at 1 and no selection, inserting "," gives "1,2", which is accepted, while inserting
    ''' "-" gives "1-2", which is rejected.
    ''' </summary>
    Private Shared Function IsValidInsert(ByVal tb As TextBox, ByVal insert As String, ByVal allowDecimal As Boolean) As Boolean
      If String.IsNullOrEmpty(insert) Then
        Return False
      End If

      ' The separator and minus sign come from the current culture at each call, so "." is
      ' accepted under en-US and "," under de-DE.
      Dim current = CultureInfo.CurrentCulture
      Dim decSep = current.NumberFormat.NumberDecimalSeparator
      Dim minus = current.NumberFormat.NegativeSign

      Dim currentText = If(tb.Text, String.Empty)
      Dim selStart = tb.SelectionStart
      Dim selLength = tb.SelectionLength
      ' Deletions do not pass through here, so this check limits only what is added.
      Dim newText = currentText.Substring(0, selStart) & insert & currentText.Substring(selStart + selLength)

      Dim pattern As String

      ' Every part is optional, so intermediate states such as "", "-", "," or "-," are accepted
      ' while typing. Regex.Escape is needed because "." would otherwise match any character. \d
      ' also matches non-ASCII Unicode digits.
      If allowDecimal Then
        ' Optional Minus + digits + optional (Trennzeichen + digits)
        pattern = "^" & Regex.Escape(minus) & "?\d*(" & Regex.Escape(decSep) & "\d*)?$"
      Else
        ' Optional Minus + digits
        pattern = "^" & Regex.Escape(minus) & "?\d*$"
      End If

      Return Regex.IsMatch(newText, pattern)
    End Function

  End Class

End Namespace
