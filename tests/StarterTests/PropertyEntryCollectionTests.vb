Imports Common.WpfCustomControlLib.SimplePropertyGrid
Imports Xunit

Public Class PropertyEntryCollectionTests

    Public Class Sample
        <PropertyOrder(2)>
        Public Property Zeta As Integer
        <PropertyOrder(1)>
        Public Property Alpha As Integer
        Public Property Mid As Integer
    End Class

    Private Shared Function NamesIn(order As PropertyOrderSource) As String()
        Using entries As New PropertyEntryCollection(New Sample)
            entries.PropertyOrderSource = order
            Return entries.AllEntries.Select(Function(e) e.PropertyName).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub PropertyOrderSource_OrdersEntries()
        Dim declared = NamesIn(PropertyOrderSource.Declaration)
        Assert.Equal(declared.Reverse(), NamesIn(PropertyOrderSource.ReverseDeclaredOrder))
        Assert.Equal({"Alpha", "Mid", "Zeta"}, NamesIn(PropertyOrderSource.Alphabetical))
        Assert.Equal({"Alpha", "Zeta", "Mid"}, NamesIn(PropertyOrderSource.AttributeThenDeclaration))
    End Sub

End Class
