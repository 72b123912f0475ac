Imports System.Windows

Public Partial Class ColorPickerWindow
    Inherits Window

    Public Sub New()
        InitializeComponent()
    End Sub

    ' Positioniert das Fenster neben dem Owner
    Private Sub ColorPickerWindow_Loaded(sender As Object, e As RoutedEventArgs)
        ' Runs on Loaded so that ActualWidth and ActualHeight hold the measured size. Any
        ' exception leaves the window at its default position.
        Try
            Dim owner = Me.Owner
            Dim screen = SystemParameters.WorkArea
            Dim x, y As Double

            ' Horizontal neben Owner platzieren
            If owner IsNot Nothing Then
                x = owner.Left + owner.ActualWidth
                y = owner.Top

                ' Falls Rechts nicht mehr im Screen-Bereich -> links davon platzieren
                If x + ActualWidth > screen.Right Then
                    ' If the window would overflow the right edge of the work area, it is
                    ' placed against the owner's left edge. Example: owner Left 100, width
                    ' 300, window 200, screen.Right 500 gives 600 > 500, so x = -100.
                    x = owner.Left - ActualWidth
                End If
            Else
                ' Kein Owner: Oben links innerhalb Arbeitsbereich
                x = screen.Left
                y = screen.Top
            End If

            ' Ränder absichern
            If x < screen.Left Then x = screen.Right - ActualWidth
            If x < screen.Left Then x = screen.Left
            ' The top check runs after the bottom check, so a window taller than the work area
            ' keeps its top edge visible.
            If y + ActualHeight > screen.Bottom Then y = screen.Bottom - ActualHeight
            If y < screen.Top Then y = screen.Top

            ' Setzen
            Me.Left = x
            Me.Top = y

        Catch
            ' Positionsfehler still ignorieren
        End Try
    End Sub
End Class
