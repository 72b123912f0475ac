' A XAML markup extension that gives each use a new debug-visibility converter holding the
' caller's service provider.
Imports System.Windows.Markup

Namespace Converter
Public Class DebugConfigBindingExtension
    Inherits MarkupExtension

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return New Converter_IsDebugToVisibility(serviceProvider)
    End Function
End Class
End Namespace
