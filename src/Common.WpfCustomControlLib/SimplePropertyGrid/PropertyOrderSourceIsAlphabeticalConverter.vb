' Converter that maps a PropertyOrderSource to True only for Alphabetical, and maps a Boolean back
' to Alphabetical or ReverseDeclaredOrder.
Option Strict On
Option Explicit On

Imports System
Imports System.Globalization
Imports System.Windows.Data

Namespace SimplePropertyGrid

  ''' <summary>
  ''' Bool-Binding-Konverter, um ein CheckBox-Widget auf den
  ''' <see cref="PropertyOrderSource.Alphabetical"/>-Flag zu binden.
  ''' </summary>
  Public NotInheritable Class PropertyOrderSourceIsAlphabeticalConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
      ' The type test runs before CInt, so Nothing or any non-enum value yields False instead of
      ' throwing.
      Return TypeOf value Is PropertyOrderSource AndAlso CInt(value) = CInt(PropertyOrderSource.Alphabetical)
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
      ' Only two outcomes exist. Any value other than a boxed True, including Nothing, becomes
      ' ReverseDeclaredOrder, so other enum members can never be produced by unchecking.
      Return If(TypeOf value Is Boolean AndAlso CBool(value), PropertyOrderSource.Alphabetical, PropertyOrderSource.ReverseDeclaredOrder)
    End Function

  End Class

End Namespace
