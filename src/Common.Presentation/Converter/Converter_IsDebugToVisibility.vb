' Provides a WPF value converter that turns a bound value into a Visibility. It is created either
' by XAML as a plain resource or by the markup extension, which passes in the service provider.
' Convert starts from Collapsed and returns that value. Errors are shown in a warning box rather
' than passed to the binding engine.
Imports System.Windows
Imports System.Windows.Data

Namespace Converter
Public Class Converter_IsDebugToVisibility
    Implements IValueConverter

    Private _ServiceProvider As IServiceProvider

    ''' <summary>
    ''' Needed so XAML can create the converter as a resource; ServiceProvider then stays Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Called from the markup extension with the provider that WPF hands to ProvideValue.
    ''' </summary>
    Public Sub New(_serviceProvider As IServiceProvider)

        Const ConstProcedureName As String = "Sub New()"
        Dim ProcedureName As String = $"{NameOf(Converter_IsDebugToVisibility)} - {ConstProcedureName}"
        Try

            Me.ServiceProvider = _serviceProvider

        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Public Property ServiceProvider As IServiceProvider
        Get
            Return _ServiceProvider
        End Get
        Set(value As IServiceProvider)
            _ServiceProvider = value
        End Set
    End Property

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

        Dim result As Object = Visibility.Collapsed

        Const ConstProcedureName As String = NameOf(Convert)
        Dim ProcedureName As String = $"{NameOf(Converter_IsDebugToVisibility)} - {ConstProcedureName}"
        Try

            Dim parameterString As String = String.Empty

            If parameter IsNot Nothing Then
                ' CStr throws on a parameter that cannot become a String; the catch shows the
                ' message and Collapsed is still returned.
                parameterString = CStr(parameter)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, ProcedureName, MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

        Return result
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Binding.DoNothing makes WPF skip the source update, so the binding only works one way.
        Return Binding.DoNothing
    End Function
End Class
End Namespace
