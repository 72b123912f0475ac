' Attribute that holds a minimum and maximum line count for a multiline string editor.
' Out-of-range arguments are corrected rather than rejected.
Option Strict On
Option Explicit On

Imports System

Namespace SimplePropertyGrid

  ''' <summary>
  ''' Fordert für eine string-Eigenschaft einen vertikal wachsenden Multiline-Editor
  ''' an (z.B. Kommentare). MaxLines muss immer >= MinLines sein; beide müssen >=1 sein.
  ''' </summary>
  <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)>
  Public NotInheritable Class MultilineAttribute
    Inherits Attribute

    Private _MinLines As Integer
    Private _MaxLines As Integer

    Public Sub New()
      Me.New(3, 8)
    End Sub

    Public Sub New(ByVal minLines As Integer)
      ' The maximum grows with the minimum. New(2) gives 2..8, and New(12) gives 12..12.
      Me.New(minLines, Math.Max(minLines, 8))
    End Sub

    Public Sub New(ByVal minLines As Integer, ByVal maxLines As Integer)
      ' Bad values are clamped instead of raising an exception. New(0, 5) becomes 1..5, and New(5,
      ' 2) becomes 5..5.
      If minLines < 1 Then
        minLines = 1
      End If
      If maxLines < minLines Then
        maxLines = minLines
      End If
      _MinLines = minLines
      _MaxLines = maxLines
    End Sub

    Public ReadOnly Property MinLines() As Integer
      Get
        Return _MinLines
      End Get
    End Property

    Public ReadOnly Property MaxLines() As Integer
      Get
        Return _MaxLines
      End Get
    End Property

  End Class

End Namespace
