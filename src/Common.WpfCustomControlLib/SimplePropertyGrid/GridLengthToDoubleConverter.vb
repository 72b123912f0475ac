' Bridges a GridLength, such as a column width, to a Double so that it can be bound to numeric
' controls, and turns the number back into a pixel GridLength.
Imports System
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace SimplePropertyGrid

''' <summary>
''' GridLength(Absolute値) -> Double のコンバーター。
''' </summary>
Public NotInheritable Class GridLengthToDoubleConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If TypeOf value Is GridLength Then
            Dim gl = CType(value, GridLength)
            If gl.IsAbsolute Then
                Return gl.Value
            End If
        End If

        ' Star and Auto lengths and non-GridLength values give NaN; for example, 2* gives NaN
        ' while 120 pixels gives 120.
        Return Double.NaN
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        If value Is Nothing Then Return New GridLength(0)

        Dim dbl As Double
        If TypeOf value Is Double Then
            dbl = CDbl(value)
        Else
            ' Input that is not a Double is parsed with the binding culture, so "1,5" becomes 1.5
            ' under a culture that uses a comma as the decimal separator.
            If Not Double.TryParse(value.ToString(), NumberStyles.Float, culture, dbl) Then
                Return New GridLength(0)
            End If
        End If

        ' NaN and infinity become zero, as do Nothing and unparseable text, so the result is
        ' always a finite pixel length.
        If Double.IsNaN(dbl) OrElse Double.IsInfinity(dbl) Then Return New GridLength(0)

        Return New GridLength(dbl)
    End Function
End Class

End Namespace
