Option Strict On
Option Explicit On

Imports System

Namespace SimplePropertyGrid

  ''' <summary>
  ''' Weist einer Eigenschaft ein benutzerdefiniertes DataTemplate zu (NA von Integrator).
  ''' Jeder String (TemplateKey) wird über <see cref="CustomEditorTemplateRegistry.GetTemplate"/>
  ''' in ein DataTemplate aufgelöst.
  ''' </summary>
  <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)>
  Public NotInheritable Class CustomEditorTemplateAttribute
    Inherits Attribute

    ''' <summary>
    ''' AllowMultiple is False: a property carries at most one template key.
    ''' </summary>
    Private _TemplateKey As String

    Public Sub New(ByVal templateKey As String)
      ' Null, empty or whitespace-only keys fail at construction, so TemplateKey always holds
      ' visible text.
      If String.IsNullOrWhiteSpace(templateKey) Then
        Throw New ArgumentException("templateKey darf nicht leer sein.", NameOf(templateKey))
      End If
      _TemplateKey = templateKey
    End Sub

    Public ReadOnly Property TemplateKey() As String
      Get
        Return _TemplateKey
      End Get
    End Property

  End Class

End Namespace
