Imports Common.WpfCustomControlLib.SearchBox
Imports Xunit

' SearchProviderBase.GetSuggestions reads Application.Current (WPF) on every call, so it cannot
' run on this machine; these tests cover the filter rules it applies to each feature.
Public Class FeatureFilterHelperTests

    <Fact>
    Public Sub Matches_IdCaseInsensitive_CommentsOnlyWithSearchOnComments()
        Assert.True(FeatureFilterHelper.Matches("CIR1", Nothing, Nothing, Nothing, "ir", False))
        Assert.False(FeatureFilterHelper.Matches("CIR1", "Bohrung", Nothing, Nothing, "bohr", False))
        Assert.True(FeatureFilterHelper.Matches("CIR1", Nothing, Nothing, "Bohrung", "bohr", True))
    End Sub

    <Fact>
    Public Sub Matches_EmptyFilterOrFieldNeverMatches()
        Assert.False(FeatureFilterHelper.Matches("CIR1", "x", "x", "x", "", True))
        Assert.False(FeatureFilterHelper.MatchesField(Nothing, "x"))
    End Sub

End Class
