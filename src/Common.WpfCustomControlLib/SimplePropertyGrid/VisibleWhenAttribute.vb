Option Strict On
Option Explicit On

Imports System

Namespace SimplePropertyGrid

  ''' <summary>
  ''' Blendet eine Eigenschaft selektiv ein oder aus, abhängig vom Wert einer
  ''' anderen Property (aus dem Integrator-NA-Konzept übernommen). Attribut
  ''' ist stackbar: mehrere Instanzen definieren eine UND-Verknüpfung über
  ''' alle Bedingungen.
  ''' </summary>
  <AttributeUsage(AttributeTargets.Property, AllowMultiple:=True, Inherited:=True)>
  Public NotInheritable Class VisibleWhenAttribute
    Inherits Attribute

    Private _PropertyName As String
    Private _ExpectedValue As Object
    Private _Match As VisibleWhenMatch

    ''' <summary>
    ''' Konstruktor für Gleichheitsvergleiche. Integriertes Marshalling
    ''' auf enum, int oder string. Für bool bitte <see cref="VisibleWhenMatch.Truthy"/>
    ''' via zweier Parameter verwenden.
    ''' </summary>
    Public Sub New(ByVal propertyName As String, ByVal expectedValue As Object)
      ' Uses VisibleWhenMatch.Equal.
      Me.New(propertyName, expectedValue, VisibleWhenMatch.Equal)
    End Sub

    Public Sub New(ByVal propertyName As String, ByVal expectedValue As Object, ByVal match As VisibleWhenMatch)
      If String.IsNullOrWhiteSpace(propertyName) Then
        Throw New ArgumentException("propertyName darf nicht leer sein.", NameOf(propertyName))
      End If
      _PropertyName = propertyName
      ' expectedValue may be Nothing and is stored without conversion.
      _ExpectedValue = expectedValue
      _Match = match
    End Sub

    ''' <summary>
    ''' Convenience-Factory für truthy-Bedingungen (true, !=0, !="").
    ''' </summary>
    Public Shared Function Truthy(ByVal propertyName As String) As VisibleWhenAttribute
      ' No expected value is needed, because a truthy condition tests only the property's own
      ' value.
      Return New VisibleWhenAttribute(propertyName, Nothing, VisibleWhenMatch.Truthy)
    End Function

    Public ReadOnly Property PropertyName() As String
      Get
        Return _PropertyName
      End Get
    End Property

    Public ReadOnly Property ExpectedValue() As Object
      Get
        Return _ExpectedValue
      End Get
    End Property

    Public ReadOnly Property Match() As VisibleWhenMatch
      Get
        Return _Match
      End Get
    End Property

    ''' <summary>
    ''' TypeId überschreiben, da mehrere Instanzen vorliegen können.
    ''' </summary>
    Public Overrides ReadOnly Property TypeId() As Object
      Get
        ' Attribute.TypeId defaults to the attribute type. TypeDescriptor keeps only one attribute
        ' per TypeId, so stacked instances would collapse to one. Including name, match and value
        ' keeps distinct conditions apart, while identical conditions still merge.
        Return Tuple.Create(GetType(VisibleWhenAttribute), PropertyName, Match, ExpectedValue)
      End Get
    End Property

  End Class

End Namespace
