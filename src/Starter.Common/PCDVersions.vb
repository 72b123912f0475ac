Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The list of versions the user can launch, stored as a *.verxml file.
''' </summary>
Public Class PCDVersions
    Inherits List(Of PCDVersion)

    Private Shared ReadOnly Serializer As New XmlSerializer(GetType(PCDVersions))

    ''' <summary>
    ''' For the XML serializer.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(versions As List(Of PCDVersion))
        MyBase.New(versions)
    End Sub

    ''' <summary>
    ''' A file that was never written gives an empty list.
    ''' </summary>
    Public Shared Function XmlDeserialize(fileName As String) As PCDVersions
        If Not File.Exists(fileName) Then Return New PCDVersions
        Using reader As New StreamReader(fileName)
            Return CType(Serializer.Deserialize(reader), PCDVersions)
        End Using
    End Function

    Public Sub XMLSerialize(fileName As String)
        Using writer As New StreamWriter(fileName)
            Serializer.Serialize(writer, Me)
        End Using
    End Sub

End Class
