' Supplies the list of enum values for an enum editor ComboBox. It takes the property's Type as
' the binding value, not a property value.
Imports System
Imports System.Globalization
Imports System.Windows.Data

Namespace SimplePropertyGrid
''' <summary>
''' Enum 型 PropertyType を受け取り、その Enum 値一覧を返すコンバーター。
''' ComboBox の ItemsSource にバインドするために使う。
''' </summary>
Public NotInheritable Class EnumValuesConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim propertyType = TryCast(value, Type)
        ' A value that is not a Type yields an empty array, and so does a non-enum type below.
        If propertyType Is Nothing Then Return Array.Empty(Of Object)()

        ' A Nullable enum such as DayOfWeek? is unwrapped to DayOfWeek, so its values are still
        ' listed.
        Dim underlying = If(Nullable.GetUnderlyingType(propertyType), propertyType)
        If Not underlying.IsEnum Then Return Array.Empty(Of Object)()

        Return System.Enum.GetValues(underlying)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
