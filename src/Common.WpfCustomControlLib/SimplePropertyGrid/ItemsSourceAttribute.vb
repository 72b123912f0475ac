' Attribute that names a type implementing IItemsSource for a property. The type is checked when
' the attribute is constructed.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel

Namespace SimplePropertyGrid

  ''' <summary>
  ''' Weist einer Eigenschaft einen <see cref="IItemsSource"/> zu.
  ''' </summary>
  <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)>
  Public NotInheritable Class ItemsSourceAttribute
    Inherits Attribute

    Private _ItemsSourceType As Type

    Public Sub New(ByVal itemsSourceType As Type)
      If itemsSourceType Is Nothing Then
        Throw New ArgumentNullException(NameOf(itemsSourceType))
      End If
      ' IsAssignableFrom also accepts IItemsSource itself, derived interfaces and abstract
      ' classes, so this check does not prove the type can be instantiated.
      If Not GetType(IItemsSource).IsAssignableFrom(itemsSourceType) Then
        Throw New ArgumentException("Der Typ muss IItemsSource implementieren.", NameOf(itemsSourceType))
      End If
      _ItemsSourceType = itemsSourceType
    End Sub

    Public ReadOnly Property ItemsSourceType() As Type
      Get
        Return _ItemsSourceType
      End Get
    End Property

  End Class

End Namespace
