' Holds one category heading and its PropertyEntry items for the grouped view. It notifies
' bindings when the group is expanded or collapsed.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace SimplePropertyGrid
''' <summary>
''' PropertyGrid の表示用グルーピングを表すクラス。
''' GroupedByCategory モードの場合、同じ Category を持つ PropertyEntry はこのグループに集約され、
''' PropertyGrid 上では Category 見出しの下にまとめて表示される。
''' </summary>
Public NotInheritable Class PropertyCategoryGroup
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Groups start expanded.
    ''' </summary>
    Private _isExpanded As Boolean = True

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New(name As String)
        ' The backing fields are assigned directly because Name and Items are read-only; a Nothing
        ' name becomes an empty string.
        Me._Name = If(name, String.Empty)
        Me._Items = New ObservableCollection(Of PropertyEntry)
    End Sub

    Public ReadOnly Property Name As String

    Public ReadOnly Property Items As ObservableCollection(Of PropertyEntry)

    Public ReadOnly Property HasItems As Boolean
        Get
            ' Computed from Items on each read; no PropertyChanged is raised for it when Items
            ' changes.
            Return Me.Items.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' グループ (Category 見出し + 配下項目) の展開/折りたたみ状態。
    ''' </summary>
    Public Property IsExpanded As Boolean
        Get
            Return _isExpanded
        End Get
        Set(value As Boolean)
            ' The event fires only on an actual change, so setting the current value again sends
            ' no notification.
            If value <> _isExpanded Then
                _isExpanded = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsExpanded"))
            End If
        End Set
    End Property

End Class
End Namespace
