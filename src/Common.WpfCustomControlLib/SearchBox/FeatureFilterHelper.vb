Option Strict On
Option Explicit On

Imports System

Namespace SearchBox

  ''' <summary>
  ''' Gemeinsame Filter-Logik für FeatureSearchProvider und CompareFeatureSearchProvider.
  ''' </summary>
  Public NotInheritable Class FeatureFilterHelper
    ''' <summary>
    ''' Private constructor: the class only offers shared helpers and is never instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Prüft, ob mindestens ein Feldwert das Filterwort enthält (case-insensitive).
    ''' </summary>
    Public Shared Function MatchesField(ByVal value As String, ByVal filter As String) As Boolean
      ' A null or empty field never matches, so features with missing comment fields simply drop
      ' out.
      If String.IsNullOrEmpty(value) Then
        Return False
      End If
      If String.IsNullOrEmpty(filter) Then
        Return False
      End If
      ' Ordinal, case-insensitive substring test: "ab" matches "xAbc". Culture rules play no part.
      Return value.IndexOf(filter, StringComparison.OrdinalIgnoreCase) >= 0
    End Function

    ''' <summary>
    ''' Bewertet den Filter gegen alle Felder eines Features.
    ''' Ist SearchOnComments aktiv, werden auch T1..T3 durchsucht.
    ''' </summary>
    Public Shared Function Matches(ByVal id As String, ByVal t1 As String, ByVal t2 As String,
                                   ByVal t3 As String, ByVal filter As String, ByVal searchOnComments As Boolean) As Boolean
      If String.IsNullOrEmpty(filter) Then
        Return False
      End If
      If MatchesField(id, filter) Then
        Return True
      End If
      ' The ID is checked first. T1..T3 are searched only when searchOnComments is set.
      If Not searchOnComments Then
        Return False
      End If
      Return MatchesField(t1, filter) OrElse MatchesField(t2, filter) OrElse MatchesField(t3, filter)
    End Function
  End Class

End Namespace
