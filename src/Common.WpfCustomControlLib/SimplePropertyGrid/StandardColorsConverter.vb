' One-way converter that ignores its input and returns every static Color property of
' System.Windows.Media.Colors as an array, collected once by reflection.
Option Strict On
Option Explicit On

Imports System
Imports System.Globalization
Imports System.Linq
Imports System.Windows.Data
Imports System.Windows.Media

Namespace SimplePropertyGrid

  ''' <summary>
  ''' Liefert die Standard-Farbenliste für SimplePropertyGrid-Farbfelder.
  ''' </summary>
  Public NotInheritable Class StandardColorsConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
      ' Each call returns the same shared array instance, so a caller that writes into it changes
      ' the list for every binding.
      Return _values
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
      ' Intended only for one-way bindings; any write-back throws.
      Throw New NotSupportedException
    End Function

    ''' <summary>
    ''' Built once, before the type is first used. The order is whatever reflection reports, not
    ''' sorted by name or hue.
    ''' </summary>
    Private Shared ReadOnly _values As Color() = GetType(Colors).GetProperties(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static).
        Where(Function(p) p.PropertyType Is GetType(Color)).
        Select(Function(p) CType(p.GetValue(Nothing), Color)).ToArray

  End Class

End Namespace
