Namespace Converter

    ''' <summary>
    ''' Converter CultureInfo ==> Boolean
    ''' </summary>
    Public Class Converter_CultureToBoolean
        Implements System.Windows.Data.IValueConverter

        ''' <summary>
        ''' Convert CultureInfo ==> Boolean
        ''' </summary>
        ''' <param name="value">The source object being passed to the target that is to be converted</param>
        ''' <param name="targetType">The type of object or property that is to receive the passed value object</param>
        ''' <param name="parameter">An optional parameter to be used in the converter logic</param>
        ''' <param name="culture">The culture of the conversion</param>
        ''' <returns>An object that represents the converted value</returns>
        Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
            ' False is the result on every path that does not match, including caught exceptions.
            Dim re As Object = False
            Dim sErg As String = String.Format("{0} - {1}", "Converter_CultureToBoolean", "Convert")
            Try

                ' Parameter required
                Dim para As String = String.Empty
                If parameter IsNot Nothing Then
                    ' CStr throws for parameters that cannot convert to String. The catch block
                    ' then shows a message and the result stays False.
                    para = CStr(parameter)
                Else
                    ' Without a parameter there is no name to compare, so the result is False.
                    Return False
                End If

                ' ObjectValue required
                Dim valueCulture As Global.System.Globalization.CultureInfo = TryCast(value, Globalization.CultureInfo)
                If valueCulture Is Nothing Then
                    ' Only CultureInfo values can match. Any other value, or Nothing, gives False.
                    Return False
                End If

                ' Ausgabe
                ' Ordinal, case-sensitive comparison with the culture name. "de-DE" matches
                ' "de-DE", but "de-de" and "de" do not.
                If String.Equals(para, valueCulture.Name) Then
                    re = True
                End If

            Catch ex As Exception
                ' The error is shown to the user as a warning dialog titled with the class and
                ' method. Binding then still receives False.
                System.Windows.MessageBox.Show(ex.Message, sErg, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            End Try
            Return re
        End Function

        ''' <summary>
        ''' ConvertBack Boolean ==> String (nicht implementiert)
        ''' </summary>
        ''' <returns>Immer Exception</returns>
        Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
            Throw New NotImplementedException("Converter_CultureToBoolean - ConvertBack()")
        End Function
    End Class
End Namespace
