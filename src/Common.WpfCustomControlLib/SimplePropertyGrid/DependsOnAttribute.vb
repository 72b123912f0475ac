Option Strict On
Option Explicit On

Imports System

Namespace SimplePropertyGrid

  ''' <summary>
  ''' Zeichnet eine Eigenschaft als weiche Abhängigkeit von einer anderen
  ''' Eigenschaft innerhalb derselben Kartengruppe (NA von Integrator).
  ''' Die abhängige Eigenschaft bleibt vollständig editierbar, kann also
  ''' den ausgewerteten Wert ohne Reset überschreiben. Der Umschalter
  ''' ist für UX-/Projekt-Configoptionen vorgesehen und wird im
  ''' generischen Editor standardmäßig als Checkbox gerendert,
  ''' sofern kein fester Editor per Attribut vorgegeben ist.
  ''' </summary>
  <AttributeUsage(AttributeTargets.Property, AllowMultiple:=True, Inherited:=True)>
  Public NotInheritable Class DependsOnAttribute
    Inherits Attribute

    ''' <summary>
    ''' AllowMultiple is True, so one property can carry several dependencies.
    ''' </summary>
    Private _PropertyName As String
    Private _InvertCondition As Boolean

    Public Sub New(ByVal propertyName As String)
      ' Only blank text is rejected here. Whether the name refers to an existing property is not
      ' checked.
      If String.IsNullOrWhiteSpace(propertyName) Then
        Throw New ArgumentException("propertyName darf nicht leer sein.", NameOf(propertyName))
      End If
      _PropertyName = propertyName
      _InvertCondition = False
    End Sub

    ''' <summary>
    ''' Validation runs through the one-argument constructor. invertCondition then replaces the
    ''' False that constructor set.
    ''' </summary>
    Public Sub New(ByVal propertyName As String, ByVal invertCondition As Boolean)
      Me.New(propertyName)
      _InvertCondition = invertCondition
    End Sub

    Public ReadOnly Property PropertyName() As String
      Get
        Return _PropertyName
      End Get
    End Property

    Public ReadOnly Property InvertCondition() As Boolean
      Get
        Return _InvertCondition
      End Get
    End Property

  End Class

End Namespace
