Option Strict On
Option Explicit On

Imports System

Namespace SimplePropertyGrid

  ''' <summary>
  ''' Legt die Basis-Reihenfolge einer Eigenschaft im generischen Editor fest.
  ''' Der Default-Order-Parameter wird vom aufrufenden <see cref="IEditor"/>
  ''' übergeben; nicht annotierte Eigenschaften fallen auf "große Werte" und
  ''' werden alphabetisch nach hinten gereiht.
  ''' </summary>
  <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)>
  Public NotInheritable Class PropertyOrderAttribute
    Inherits Attribute

    Private _Order As Integer

    Public Sub New(ByVal order As Integer)
      ' Any integer is accepted, including negatives. There is no uniqueness check across
      ' properties.
      _Order = order
    End Sub

    Public ReadOnly Property Order() As Integer
      Get
        Return _Order
      End Get
    End Property

  End Class

End Namespace
