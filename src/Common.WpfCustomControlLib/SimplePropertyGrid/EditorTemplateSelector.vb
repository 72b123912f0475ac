' Chooses the DataTemplate used to edit each PropertyEntry. SelectTemplate walks a fixed priority
' chain: a custom attribute key, then the read-only flag, then a Type-keyed template in
' EditorTemplates, then an items source, and last a Key* constant picked from the property's type.
' LookupTemplate resolves string keys by trying EditorTemplates, then resources reachable from the
' container, then application resources, so templates can be supplied at any of those levels.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Namespace SimplePropertyGrid
''' <summary>
''' PropertyEntry の型情報に応じて、適切な編集用 DataTemplate を選択するセレクター。
''' 優先順位: カスタムテンプレート(属性キー) > 読み取り専用 > 型キー(EditorTemplates) > ItemsSource > 型別キー の順で解決する。
''' </summary>
Public NotInheritable Class EditorTemplateSelector
    Inherits DataTemplateSelector

    ''' <summary>本パッケージが提供するエディタ用テンプレートキー定数。</summary>
    Public Const KeyBoolean As String = "SimplePropertyGrid.Editor.Boolean"
    Public Const KeyString As String = "SimplePropertyGrid.Editor.String"
    Public Const KeyMultilineString As String = "SimplePropertyGrid.Editor.MultilineString"
    Public Const KeyInteger As String = "SimplePropertyGrid.Editor.Integer"
    Public Const KeyNumber As String = "SimplePropertyGrid.Editor.Number"
    Public Const KeyEnum As String = "SimplePropertyGrid.Editor.Enum"
    Public Const KeyItemsSource As String = "SimplePropertyGrid.Editor.ItemsSource"
    Public Const KeyDateTime As String = "SimplePropertyGrid.Editor.DateTime"
    Public Const KeyColor As String = "SimplePropertyGrid.Editor.Color"
    Public Const KeyReadOnly As String = "SimplePropertyGrid.Editor.ReadOnly"

    ''' <summary>
    ''' エディタテンプレート集。
    ''' キーは本クラスの Key* 定数 (例: "SimplePropertyGrid.Editor.String")、
    ''' <see cref="CustomEditorTemplateAttribute.TemplateKey"/> に指定された値、またはプロパティの型。
    ''' 値は DataTemplate。
    ''' </summary>
    Public Property EditorTemplates As ResourceDictionary

    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        Dim entry = TryCast(item, PropertyEntry)
        If entry Is Nothing Then Return MyBase.SelectTemplate(item, container)

        ' The container may be Nothing or not a FrameworkElement; LookupTemplate then skips the
        ' element-resource step.
        Dim fe = TryCast(container, FrameworkElement)

        ' カスタムテンプレート指定があれば最優先
        Dim customAttr = entry.GetAttribute(Of CustomEditorTemplateAttribute)()
        If customAttr IsNot Nothing AndAlso Not String.IsNullOrEmpty(customAttr.TemplateKey) Then
            Dim tpl = LookupTemplate(customAttr.TemplateKey, fe)
            ' If the custom key resolves to nothing, selection goes on down the chain instead of
            ' stopping.
            If tpl IsNot Nothing Then Return tpl
        End If

        ' [ReadOnly] はプロパティの PropertyType に関わらず常に読み取り専用テンプレートを採用する
        If entry.IsReadOnly Then
            ' Returns whatever LookupTemplate finds, possibly Nothing; no later rule is tried for
            ' read-only entries.
            Return LookupTemplate(KeyReadOnly, fe)
        End If

        ' Nullable(Of T) の場合は基になる型でテンプレートキーを決定する
        Dim t = entry.PropertyType
        ' Example: an Integer? property has underlying type Int32, so both the type-key lookup and
        ' IsIntegerType see Int32, and it gets the KeyInteger template.
        Dim targetType = If(Nullable.GetUnderlyingType(t), t)

        ' EditorTemplates(ResourceDictionary) に型キーでテンプレートが登録されていればそれを優先（ユーザー上書き）
        If EditorTemplates IsNot Nothing AndAlso EditorTemplates.Contains(targetType) Then
            Dim tpl = TryCast(EditorTemplates(targetType), DataTemplate)
            If tpl IsNot Nothing Then Return tpl
        End If

        ' ItemsSource を持つプロパティはプロパティ型に関わらず ComboBox テンプレートを採用する。
        If entry.HasItemsSource Then
            Return LookupTemplate(KeyItemsSource, fe)
        End If

        ' Maps the underlying type to a built-in key. Any enum type goes to KeyEnum, and a type
        ' that matches no branch, such as a user class, gets the read-only template.
        Dim key As String
        If targetType Is GetType(Boolean) Then
            key = KeyBoolean
        ElseIf targetType.IsEnum Then
            key = KeyEnum
        ElseIf targetType Is GetType(String) Then
            Dim multiline = entry.GetAttribute(Of MultilineAttribute)()
            key = If(multiline IsNot Nothing, KeyMultilineString, KeyString)
        ElseIf targetType Is GetType(DateTime) Then
            key = KeyDateTime
        ElseIf targetType Is GetType(Color) Then
            key = KeyColor
        ElseIf IsIntegerType(targetType) Then
            key = KeyInteger
        ElseIf IsFloatingType(targetType) Then
            key = KeyNumber
        Else
            key = KeyReadOnly
        End If

        Return LookupTemplate(key, fe)
    End Function

    ''' <summary>
    ''' テンプレートキーを解決する。EditorTemplates(ResourceDictionary)> FrameworkElement リソース > Application リソース の順で探索する。
    ''' いずれにも見つからない場合は Nothing を返す。
    ''' </summary>
    Private Function LookupTemplate(key As Object, element As FrameworkElement) As DataTemplate
        ' Contains is checked first so that a missing key is not treated as a hit; an entry that
        ' is not a DataTemplate is ignored and the search moves on.
        If EditorTemplates IsNot Nothing AndAlso EditorTemplates.Contains(key) Then
            Dim tpl = TryCast(EditorTemplates(key), DataTemplate)
            If tpl IsNot Nothing Then Return tpl
        End If

        If element IsNot Nothing Then
            Dim tpl = TryCast(element.TryFindResource(key), DataTemplate)
            If tpl IsNot Nothing Then Return tpl
        End If

        If Application.Current IsNot Nothing Then
            Dim tpl = TryCast(Application.Current.TryFindResource(key), DataTemplate)
            If tpl IsNot Nothing Then Return tpl
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Covers the eight built-in integral types; Char is not among them, so it falls to the
    ''' read-only template.
    ''' </summary>
    Private Shared Function IsIntegerType(t As Type) As Boolean
        Return t Is GetType(Byte) OrElse
               t Is GetType(SByte) OrElse
               t Is GetType(Int16) OrElse
               t Is GetType(UInt16) OrElse
               t Is GetType(Int32) OrElse
               t Is GetType(UInt32) OrElse
               t Is GetType(Int64) OrElse
               t Is GetType(UInt64)
    End Function

    ''' <summary>
    ''' Decimal is grouped with Single and Double, so it also uses the KeyNumber template.
    ''' </summary>
    Private Shared Function IsFloatingType(t As Type) As Boolean
        Return t Is GetType(Single) OrElse
               t Is GetType(Double) OrElse
               t Is GetType(Decimal)
    End Function
End Class
End Namespace
