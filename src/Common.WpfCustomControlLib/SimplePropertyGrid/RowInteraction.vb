Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media

Namespace SimplePropertyGrid

    ''' <summary>
    ''' Attached property <c>RowInteraction.IsAttached</c>.
    ''' When set to <c>True</c>: on <c>PreviewMouseDown</c> or on <c>GotKeyboardFocus</c> -
    ''' walks up the VisualTree to the <see cref="SimplePropertyGrid"/> and calls
    ''' <see cref="SimplePropertyGrid.SetSelectedPropertyItem"/> with the
    ''' <see cref="PropertyEntry"/> from <c>fe.DataContext</c>.
    ''' </summary>
    Public NotInheritable Class RowInteraction

        ''' <summary>
        ''' Defaults to False. Only FrameworkElement targets get handlers; other objects are
        ''' ignored.
        ''' </summary>
        Public Shared ReadOnly IsAttachedProperty As DependencyProperty =
            DependencyProperty.RegisterAttached(
                "IsAttached",
                GetType(Boolean),
                GetType(RowInteraction),
                New PropertyMetadata(False, AddressOf OnIsAttachedChanged))

        Public Shared Function GetIsAttached(d As DependencyObject) As Boolean
            Return CBool(d.GetValue(IsAttachedProperty))
        End Function

        Public Shared Sub SetIsAttached(d As DependencyObject, value As Boolean)
            d.SetValue(IsAttachedProperty, value)
        End Sub

        Private Shared Sub OnIsAttachedChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim lElement = TryCast(d, FrameworkElement)
            If lElement Is Nothing Then
                Return
            End If

            ' Always detach first - defensive against multiple attach calls.
            RemoveHandler lElement.PreviewMouseDown, AddressOf OnPreviewMouseDown
            RemoveHandler lElement.GotKeyboardFocus, AddressOf OnGotKeyboardFocus

            ' Setting False leaves the element with no handlers, because both were just removed.
            If CBool(e.NewValue) Then
                AddHandler lElement.PreviewMouseDown, AddressOf OnPreviewMouseDown
                AddHandler lElement.GotKeyboardFocus, AddressOf OnGotKeyboardFocus
            End If
        End Sub

        Private Shared Sub OnPreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
            ' PreviewMouseDown fires even if the inner Button responds to the click
            ' (ButtonBase handles MouseLeftButtonDown internally, not on PreviewMouseDown).
            ' Setting SelectedItem here is immediate - before the button click invokes further code.
            UpdateSelection(TryCast(sender, FrameworkElement))
        End Sub

        ''' <summary>
        ''' GotKeyboardFocus bubbles, so focus moving into any child editor of the row also selects
        ''' that row.
        ''' </summary>
        Private Shared Sub OnGotKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs)
            UpdateSelection(TryCast(sender, FrameworkElement))
        End Sub

        Private Shared Sub UpdateSelection(fe As FrameworkElement)
            If fe Is Nothing Then Return
            ' Only works when the row's DataContext is the PropertyEntry; otherwise the event is
            ' ignored.
            Dim lEntry = TryCast(fe.DataContext, PropertyEntry)
            If lEntry Is Nothing Then Return

            ' The nearest enclosing grid wins, so a nested grid selects in itself rather than in
            ' the outer one. With no grid, nothing happens.
            Dim lGrid = FindGrid(fe)
            lGrid?.SetSelectedPropertyItem(lEntry)
        End Sub

        Private Shared Function FindGrid(start As DependencyObject) As SimplePropertyGrid
            Dim d As DependencyObject = start
            While d IsNot Nothing
                Dim lGrid = TryCast(d, SimplePropertyGrid)
                If lGrid IsNot Nothing Then
                    Return lGrid
                End If
                ' Only the visual parent chain is walked. If it ends before a grid, Nothing is
                ' returned.
                d = VisualTreeHelper.GetParent(d)
            End While
            Return Nothing
        End Function
    End Class
End Namespace
