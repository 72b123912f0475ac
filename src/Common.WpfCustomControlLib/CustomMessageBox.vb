Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

''' <summary>
''' Modal message box in the caller's colours, with an image beside the text, the buttons that a
''' MessageBoxButton value names, and the whole content scaled. Closing it without a button gives
''' the last button's answer (No, Cancel or OK), as a system box does.
''' </summary>
Public Class CustomMessageBox
    Inherits Window

    Private _result As MessageBoxResult

    ''' <summary>
    ''' An image from this library's Assets folder, for example "Besen.png".
    ''' </summary>
    Public Shared Function Asset(fileName As String) As ImageSource
        Return New BitmapImage(New Uri($"pack://application:,,,/Common.WpfCustomControlLib;component/Assets/{fileName}", UriKind.Absolute))
    End Function

    Public Overloads Shared Function Show(message As String, caption As String, buttons As MessageBoxButton, image As ImageSource,
                                          foreground As Brush, background As Brush,
                                          Optional buttonForeground As Brush = Nothing, Optional buttonBackground As Brush = Nothing,
                                          Optional messageFontFamily As FontFamily = Nothing, Optional messageFontSize As Double? = Nothing,
                                          Optional windowIcon As ImageSource = Nothing, Optional owner As Window = Nothing,
                                          Optional scale As Double = 1.0) As MessageBoxResult
        Dim box As New CustomMessageBox With {.Title = caption, .Icon = windowIcon, .Owner = owner,
            .SizeToContent = SizeToContent.WidthAndHeight, .ResizeMode = ResizeMode.NoResize, .MaxWidth = 700 * scale,
            .WindowStartupLocation = If(owner Is Nothing, WindowStartupLocation.CenterScreen, WindowStartupLocation.CenterOwner)}
        If foreground IsNot Nothing Then box.Foreground = foreground
        If background IsNot Nothing Then box.Background = background

        Dim text As New TextBlock With {.Text = message, .TextWrapping = TextWrapping.Wrap, .Margin = New Thickness(10), .VerticalAlignment = VerticalAlignment.Center}
        If messageFontFamily IsNot Nothing Then text.FontFamily = messageFontFamily
        If messageFontSize.HasValue Then text.FontSize = messageFontSize.Value

        Dim buttonRow As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(10)}
        For Each answer In ButtonsFor(buttons)
            Dim button As New Button With {.Content = answer.ToString(), .MinWidth = 75, .Margin = New Thickness(5, 0, 0, 0), .IsCancel = answer = MessageBoxResult.Cancel}
            If buttonForeground IsNot Nothing Then button.Foreground = buttonForeground
            If buttonBackground IsNot Nothing Then button.Background = buttonBackground
            AddHandler button.Click, Sub()
                                         box._result = answer
                                         box.Close()
                                     End Sub
            buttonRow.Children.Add(button)
            box._result = answer
        Next

        Dim content As New DockPanel With {.LayoutTransform = New ScaleTransform(scale, scale)}
        DockPanel.SetDock(buttonRow, Dock.Bottom)
        content.Children.Add(buttonRow)
        If image IsNot Nothing Then content.Children.Add(New Image With {.Source = image, .Width = 48, .Height = 48, .Margin = New Thickness(10)})
        content.Children.Add(text)
        box.Content = content

        box.ShowDialog()
        Return box._result
    End Function

    Private Shared Function ButtonsFor(buttons As MessageBoxButton) As MessageBoxResult()
        Select Case buttons
            Case MessageBoxButton.OKCancel
                Return {MessageBoxResult.OK, MessageBoxResult.Cancel}
            Case MessageBoxButton.YesNo
                Return {MessageBoxResult.Yes, MessageBoxResult.No}
            Case MessageBoxButton.YesNoCancel
                Return {MessageBoxResult.Yes, MessageBoxResult.No, MessageBoxResult.Cancel}
            Case Else
                Return {MessageBoxResult.OK}
        End Select
    End Function

End Class
