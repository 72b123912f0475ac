' Attached property that, when set to True on a GridSplitter, handles DragCompleted. After each
' drag it reads the splitter's parent Grid's first column width, raises it to the enclosing
' SimplePropertyGrid's MinNameColumnWidth and writes the result into NameColumnWidth. The splitter
' must sit directly in a Grid and somewhere below a SimplePropertyGrid; otherwise the drag result
' is left untouched. Clamp applies the same lower bound to a proposed width.
Option Strict On
Option Explicit On

Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Namespace SimplePropertyGrid

  ''' <summary>
  ''' Behavior, das einen <see cref="GridSplitter"/> im SimplePropertyGrid so
  ''' anpasst, dass die Namensspalte nicht unter einen vom Owner konfigurierbaren
  ''' Minimalwert fällt. Das Ergebnis wird in die semantische
  ''' <see cref="SimplePropertyGrid.NameColumnWidth"/> zurückgeschrieben.
  ''' </summary>
  Public NotInheritable Class NameColumnResizeBehavior

    Public Shared ReadOnly IsAttachedProperty As DependencyProperty =
        DependencyProperty.RegisterAttached(
        "IsAttached", GetType(Boolean), GetType(NameColumnResizeBehavior),
        New PropertyMetadata(False, AddressOf OnIsAttachedChanged))

    Public Shared Function GetIsAttached(ByVal d As DependencyObject) As Boolean
      Return CBool(d.GetValue(IsAttachedProperty))
    End Function

    Public Shared Sub SetIsAttached(ByVal d As DependencyObject, ByVal value As Boolean)
      d.SetValue(IsAttachedProperty, value)
    End Sub

    Private Shared Sub OnIsAttachedChanged(ByVal d As DependencyObject,
                                           ByVal e As DependencyPropertyChangedEventArgs)
      Dim splitter = TryCast(d, GridSplitter)
      If splitter Is Nothing Then
        Return
      End If
      ' Removing first means setting True twice still leaves a single handler, and setting False
      ' leaves none.
      RemoveHandler splitter.DragCompleted, AddressOf OnDragCompleted
      If CBool(e.NewValue) Then
        AddHandler splitter.DragCompleted, AddressOf OnDragCompleted
      End If
    End Sub

    Private Shared Sub OnDragCompleted(ByVal sender As Object,
                                       ByVal e As DragCompletedEventArgs)
      Dim splitter = TryCast(sender, GridSplitter)
      If splitter Is Nothing Then
        Return
      End If

      Dim parentGrid = FindParent(Of SimplePropertyGrid)(splitter)
      If parentGrid Is Nothing Then
        Return
      End If

      ' Uses the logical parent, so the splitter must be a direct child of the Grid whose column 0
      ' is the name column.
      Dim owner = TryCast(splitter.Parent, Grid)
      If owner Is Nothing OrElse owner.ColumnDefinitions.Count = 0 Then
        Return
      End If

      ' Example: after a drag, column 0 is 60 px wide and MinNameColumnWidth is 80, so
      ' NameColumnWidth becomes 80 px. The result is always an absolute pixel GridLength, which
      ' replaces any star or Auto sizing.
      Dim newWidth As Double = Math.Max(owner.ColumnDefinitions(0).ActualWidth,
                                        parentGrid.MinNameColumnWidth)
      parentGrid.NameColumnWidth = New GridLength(newWidth)
    End Sub

    Public Shared Function Clamp(ByVal grid As SimplePropertyGrid,
                                 ByVal proposed As Double) As Double
      If grid Is Nothing Then
        ' With no grid there is no minimum, so the proposed value passes through unchanged.
        Return proposed
      End If
      Return Math.Max(proposed, grid.MinNameColumnWidth)
    End Function

    ''' <summary>
    ''' The start element itself is tested first. When an element has no visual parent, the walk
    ''' falls back to its logical parent, so it can cross from detached or logical-only content up
    ''' to the owner.
    ''' </summary>
    Private Shared Function FindParent(Of T As DependencyObject)(ByVal start As DependencyObject) As T
      Dim current = start
      Do While current IsNot Nothing
        Dim found = TryCast(current, T)
        If found IsNot Nothing Then
          Return found
        End If
        Dim parent = VisualTreeHelper.GetParent(current)
        If parent Is Nothing Then
          Dim fe = TryCast(current, FrameworkElement)
          If fe IsNot Nothing Then
            parent = fe.Parent
          End If
        End If
        ' Guards against an element reporting itself as its own parent, which would otherwise loop
        ' forever.
        If parent Is current Then
          Exit Do
        End If
        current = parent
      Loop
      Return Nothing
    End Function

  End Class

End Namespace
