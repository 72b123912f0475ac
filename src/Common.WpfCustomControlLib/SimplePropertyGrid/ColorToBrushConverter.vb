' Turns a Color into a brush for one-way bindings. A Color value gets a new SolidColorBrush of
' that color, and anything else, including Nothing, gets the transparent brush.
Imports System
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media

Namespace SimplePropertyGrid
''' <summary>
''' Color -> SolidColorBrush のコンバーター。
''' </summary>
Public NotInheritable Class ColorToBrushConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If TypeOf value Is Color Then
            Return New SolidColorBrush(CType(value, Color))
        End If
        Return Brushes.Transparent
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Converting back is not supported, so bindings that use this converter must be one-way.
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
