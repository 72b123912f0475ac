Option Strict On
Option Explicit On

Imports System

Namespace SimplePropertyGrid

  ''' <summary>
  ''' Hebt die Schrittweite des <see cref="System.Windows.Input.ComponentCommands.IncreaseCommand"/>-
  ''' Commands. Fehlt dieses Attribut, wird eine typ-abhängige Default-Schrittweite verwendet
  ''' (siehe <see cref="SimplePropertyGridRegion.GetControl"/>).
  ''' </summary>
  <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)>
  Public NotInheritable Class NumericIncrementAttribute
    Inherits Attribute

    Private _Increment As Double

    Public Sub New(ByVal increment As Double)
      ' Stored as given, with no check for zero or negative steps.
      _Increment = increment
    End Sub

    Public ReadOnly Property Increment() As Double
      Get
        Return _Increment
      End Get
    End Property

  End Class

End Namespace
