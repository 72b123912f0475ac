' Returns a frozen copy of a bound Brush whose Opacity is set from the converter parameter,
' clamped to 0..1, so the source brush is never changed.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Converter
    ''' <summary>
    ''' Erzeugt eine neue Brush-Instanz mit angepasster Opazität.
    ''' </summary>
    Public Class BrushOpacityConverter
        Implements IValueConverter

        ''' <summary>
        ''' Konvertiert Brush + Parameter (0..1) in neue Brush-Kopie.
        ''' </summary>
        Public Function Convert(value As Object,
                                targetType As Type,
                                parameter As Object,
                                culture As CultureInfo) As Object _
                                    Implements IValueConverter.Convert

            Dim baseBrush = TryCast(value, Brush)
            ' Non-brush values, including Nothing, pass through unchanged.
            If baseBrush Is Nothing Then Return value

            Dim factor As Double = 1.0
            Dim parsed As Double
            If parameter IsNot Nothing AndAlso
               Double.TryParse(parameter.ToString(),
                               NumberStyles.Any,
                               CultureInfo.InvariantCulture,
                               parsed) Then
                ' Invariant culture means "0.5" parses the same under any UI culture; "1.7"
                ' becomes 1.0, "-2" becomes 0.0, and a missing or unparsable parameter keeps 1.0.
                factor = Math.Max(0.0, Math.Min(1.0, parsed))
            End If

            ' Neue Instanz erzwingen
            Dim brushCopy = baseBrush.Clone()
            ' The opacity is replaced, not multiplied: a brush at 0.5 with parameter 0.4 ends at
            ' 0.4.
            brushCopy.Opacity = factor

            If brushCopy.CanFreeze Then
                brushCopy.Freeze()
            End If

            Return brushCopy
        End Function

        ''' <summary>
        ''' Keine Rückkonvertierung implementiert.
        ''' </summary>
        Public Function ConvertBack(value As Object,
                                    targetType As Type,
                                    parameter As Object,
                                    culture As CultureInfo) As Object _
                                        Implements IValueConverter.ConvertBack
            ' The binding leaves its source unchanged.
            Return Binding.DoNothing
        End Function
    End Class
End Namespace
