Imports System.Globalization
Imports System.IO
Imports System.Windows.Data

Namespace Converter

    ''' <summary>
    ''' Converter file path ==> the folder that holds it, for example the folder of a version's
    ''' executable. An empty path gives an empty folder.
    ''' </summary>
    Public Class Converter_PathToFolder
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            Dim filePath = TryCast(value, String)
            If String.IsNullOrWhiteSpace(filePath) Then Return String.Empty
            Return Path.GetDirectoryName(filePath)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotSupportedException()
        End Function

    End Class

End Namespace
