Option Strict On
Option Explicit On

Imports System

Namespace SimplePropertyGrid

  ''' <summary>
  ''' Schränkt den erlaubten Wertebereich einer numerischen Eigenschaft ein.
  ''' Cursor-Pfeiltasten verwenden den Min/Max-Grenzen; manuell eingegebene
  ''' Werte außerhalb des Bereichs werden beim Commit zurückgesetzt.
  ''' </summary>
  <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)>
  Public NotInheritable Class NumericRangeAttribute
    Inherits Attribute

    Private _Minimum As Double
    Private _Maximum As Double

    Public Sub New(ByVal minimum As Double, ByVal maximum As Double)
      ' Equal bounds such as (5, 5) are accepted and pin the value to one number. Only maximum <
      ' minimum throws.
      If maximum < minimum Then
        Throw New ArgumentException("maximum muss >= minimum sein.")
      End If
      _Minimum = minimum
      _Maximum = maximum
    End Sub

    Public ReadOnly Property Minimum() As Double
      Get
        Return _Minimum
      End Get
    End Property

    Public ReadOnly Property Maximum() As Double
      Get
        Return _Maximum
      End Get
    End Property

  End Class

End Namespace
