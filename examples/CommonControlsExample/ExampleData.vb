Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports Common.WpfCustomControlLib.SearchBox
Imports Common.WpfCustomControlLib.SimplePropertyGrid

''' <summary>
''' The object that the property grid shows: a few of the grid's attributes at work.
''' </summary>
Public Class Measurement
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _isCircle As Boolean = True
    <Category("Form"), PropertyOrder(1), Description("Kreis oder Rechteck")>
    Public Property IsCircle As Boolean
        Get
            Return _isCircle
        End Get
        Set(value As Boolean)
            _isCircle = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(IsCircle)))
        End Set
    End Property

    <Category("Form"), PropertyOrder(2), VisibleWhen(NameOf(IsCircle), True), NumericRange(0, 100), NumericIncrement(0.5)>
    Public Property Radius As Double = 10

    <Category("Form"), PropertyOrder(3), VisibleWhen(NameOf(IsCircle), False)>
    Public Property Width As Integer = 20

    <Category("Allgemein"), DependsOn(NameOf(IsCircle)), Multiline(2, 4)>
    Public Property Comment As String = "Bohrung"

    <Category("Allgemein")>
    Public Property Day As DayOfWeek = DayOfWeek.Monday
End Class

''' <summary>
''' One entry the search box can find.
''' </summary>
Public Class ExampleFeature
    Implements ISearchableFeature

    Public Sub New(id As String, t1 As String, t2 As String)
        Me.ID = id
        Me.T1 = t1
        Me.T2 = t2
    End Sub

    Public ReadOnly Property ID As String Implements ISearchableFeature.ID
    Public ReadOnly Property T1 As String Implements ISearchableFeature.T1
    Public ReadOnly Property T2 As String Implements ISearchableFeature.T2
    Public ReadOnly Property T3 As String Implements ISearchableFeature.T3
End Class

''' <summary>
''' Hands a snapshot of a small feature list to SearchProviderBase, which filters it.
''' </summary>
Public Class ExampleFeatureSearchProvider
    Inherits SearchProviderBase(Of ExampleFeature)

    Private ReadOnly _features As New ObservableCollection(Of ExampleFeature) From {
        New ExampleFeature("CIR1", "Bohrung links", "Ø 10"),
        New ExampleFeature("CIR2", "Bohrung rechts", "Ø 12"),
        New ExampleFeature("PLN1", "Auflagefläche", "Ebene")}

    Protected Overrides Function BuildSnapshot(ByRef changeNotifier As INotifyCollectionChanged) As List(Of ExampleFeature)
        changeNotifier = _features
        Return _features.ToList()
    End Function
End Class
