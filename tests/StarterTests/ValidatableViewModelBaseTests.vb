Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.IO
Imports Common.Presentation.ViewModel
Imports Xunit

''' <summary>
''' Tests how ValidatableViewModelBase validates through its setters. SetProperty checks the data
''' annotations and raises PropertyChanged and ErrorsChanged. SetFilenameProperty also needs the
''' file to exist. Person declares one Required property for each setter.
''' </summary>
Public Class ValidatableViewModelBaseTests

    Private Class Person
        Inherits ValidatableViewModelBase

        Private _name As String
        <Required(ErrorMessage:="Name fehlt")>
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                SetProperty(_name, value)
            End Set
        End Property

        Private _file As String
        <Required(ErrorMessage:="Datei fehlt")>
        Public Property File As String
            Get
                Return _file
            End Get
            Set(value As String)
                ' Unlike SetProperty, this setter also checks that the named file exists.
                SetFilenameProperty(_file, value)
            End Set
        End Property
    End Class

    <Fact>
    Public Sub SetProperty_ErrorsAppearAndClear_WithEvents()
        Dim vm As New Person
        Dim changed As New List(Of String)
        Dim errorsChanged As New List(Of String)
        AddHandler vm.PropertyChanged, Sub(s, e) changed.Add(e.PropertyName)
        AddHandler vm.ErrorsChanged, Sub(s, e) errorsChanged.Add(e.PropertyName)

        ' An empty string fails Required, so the error appears right away without a separate
        ' validate call.
        vm.Name = ""
        Assert.True(vm.HasErrors)
        Assert.Equal({"Name fehlt"}, vm.GetErrors("Name").Cast(Of String)())

        vm.Name = "Anna"
        Assert.False(vm.HasErrors)
        ' With no errors left, GetErrors gives Nothing for the property, not an empty list.
        Assert.Null(vm.GetErrors("Name"))
        Assert.Equal("Anna", vm.Name)
        ' Each set raises PropertyChanged once, and ErrorsChanged fires twice: once when the error
        ' is added and once when it is cleared.
        Assert.Equal({"Name", "Name"}, changed)
        Assert.Equal({"Name", "Name"}, errorsChanged)
    End Sub

    <Fact>
    Public Sub SetFilenameProperty_MissingFileIsAnError()
        Dim vm As New Person
        ' A new GUID name in the temp folder names a file that does not exist.
        vm.File = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Assert.True(vm.HasErrors)

        ' GetTempFileName creates an empty file, so the path exists; Finally deletes it again.
        Dim existing = Path.GetTempFileName()
        Try
            vm.File = existing
            Assert.False(vm.HasErrors)
        Finally
            IO.File.Delete(existing)
        End Try

        ' A cleared field runs the attribute validation instead of failing.
        vm.File = Nothing
        Assert.Equal({"Datei fehlt"}, vm.GetErrors("File").Cast(Of String)())
    End Sub

End Class
