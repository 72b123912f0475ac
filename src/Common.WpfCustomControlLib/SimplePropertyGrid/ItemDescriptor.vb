' Pairs a value with the text shown for it, for choice lists built in code.
Namespace SimplePropertyGrid
''' <summary>
''' ComboBox の ItemsSource に設定する、コード上で生成した選択肢の定番表現。
''' 実データ値と、その表示文字列を保持する。
''' </summary>
Public NotInheritable Class ItemDescriptor
    Public Sub New(value As Object, displayName As String)
        Me.Value = value
        ' A Nothing display name is stored as an empty string, so ToString never returns Nothing.
        Me.DisplayName = If(displayName, String.Empty)
    End Sub

    ''' <summary>実データ値。PropertyEntry の現在値と比較される。</summary>
    Public ReadOnly Property Value As Object

    ''' <summary>ComboBox 上の表示文字列。</summary>
    Public ReadOnly Property DisplayName As String

    Public Overrides Function ToString() As String
        Return DisplayName
    End Function
End Class
End Namespace
