Imports System.Globalization
Imports System.Windows.Data

Namespace SimplePropertyGrid

    ''' <summary>
    ''' MultiValueConverter: values(0) = DataContext (the PropertyEntry of this row),
    ''' values(1) = SelectedItem of the outer SimplePropertyGrid - returns bool IsSelected, which drives
    ''' the ToolBar visibility of this row.
    ''' </summary>
    Public NotInheritable Class RowIsSelectedConverter
        Implements IMultiValueConverter

        Public Function Convert(values As Object(), targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
            ' A binding that supplies fewer than two values is treated as not selected.
            If values Is Nothing OrElse values.Length < 2 Then
                Return False
            End If

            ' Uses reference identity rather than Equals, so only the exact selected instance is
            ' shown as selected. A null DataContext is never selected, even when SelectedItem is
            ' also Nothing.
            Return values(0) IsNot Nothing _
                AndAlso ReferenceEquals(values(0), values(1))
        End Function

        Public Function ConvertBack(value As Object, targetTypes As Type(), parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
            ' One-way only; the selection state cannot be written back through this converter.
            Throw New NotSupportedException()
        End Function
    End Class
End Namespace
