Imports System.ComponentModel
Imports Common.WpfCustomControlLib.SimplePropertyGrid
Imports Xunit

''' <summary>
''' Tests how PropertyEntryCollection orders, groups and filters the entries built from Sample's
''' four properties. The attributes are picked for the test: two category spellings differ only in
''' case, two properties carry PropertyOrder, one has a Description and one is read-only.
''' </summary>
Public Class PropertyEntryCollectionTests

    Public Class Sample
        <PropertyOrder(2), Category("Maße")>
        Public Property Zeta As Integer
        <PropertyOrder(1), Category("allgemein"), Description("Kennung des Teils")>
        Public Property Alpha As Integer
        <Category("Allgemein")>
        Public Property Mid As Integer
        <Category("Maße")>
        Public ReadOnly Property Fixed As Integer
    End Class

    Private Shared Function NamesIn(order As PropertyOrderSource) As String()
        Using entries As New PropertyEntryCollection(New Sample)
            ' The order is set after construction, so AllEntries must re-sort when the property
            ' changes.
            entries.PropertyOrderSource = order
            Return entries.AllEntries.Select(Function(e) e.PropertyName).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub PropertyOrderSource_OrdersEntries()
        Dim declared = NamesIn(PropertyOrderSource.Declaration)
        ' Reverse order must be exactly the declared order turned around, whatever that order is.
        Assert.Equal(declared.Reverse(), NamesIn(PropertyOrderSource.ReverseDeclaredOrder))
        Assert.Equal({"Alpha", "Fixed", "Mid", "Zeta"}, NamesIn(PropertyOrderSource.Alphabetical))
        ' The PropertyOrder values 1 and 2 put Alpha and Zeta first; Mid and Fixed have none and
        ' follow in declared order.
        Assert.Equal({"Alpha", "Zeta", "Mid", "Fixed"}, NamesIn(PropertyOrderSource.AttributeThenDeclaration))
    End Sub

    <Fact>
    Public Sub Groups_MergeCategoriesIgnoringCase_SortedByName()
        Using entries As New PropertyEntryCollection(New Sample)
            ' "allgemein" and "Allgemein" count as one group, so there are 2, and "allgemein"
            ' sorts before "Maße".
            Assert.Equal(2, entries.Groups.Count)
            Assert.Equal({"Alpha", "Mid"}, entries.Groups(0).Items.Select(Function(e) e.PropertyName))
            Assert.Equal("Maße", entries.Groups(1).Name)
        End Using
    End Sub

    <Fact>
    Public Sub Filter_SearchTextDescriptionAndReadOnly()
        Using entries As New PropertyEntryCollection(New Sample)
            entries.SearchText = "maß"
            ' No property name contains "maß", so the search matches the category "Maße"
            ' regardless of case.
            Assert.Equal({"Zeta", "Fixed"}, entries.FilteredEntries.Select(Function(e) e.PropertyName))

            entries.SearchText = "kennung"
            ' "kennung" appears only in Alpha's description, which is not searched until
            ' SearchInDescription is set.
            Assert.Empty(entries.FilteredEntries)
            entries.SearchInDescription = True
            Assert.Equal({"Alpha"}, entries.FilteredEntries.Select(Function(e) e.PropertyName))

            entries.SearchText = ""
            entries.ShowReadOnly = False
            ' Fixed has no setter, so turning ShowReadOnly off drops it even with an empty search.
            Assert.DoesNotContain(entries.FilteredEntries, Function(e) e.PropertyName = "Fixed")
        End Using
    End Sub

End Class
