' Supplies the property grid's four UI strings from a ResourceManager, looking each one up in the
' current UI culture every time it is read and falling back to a built-in English text. One shared
' instance is exposed and all bindings use it. After changing CultureInfo.CurrentUICulture, call
' Refresh so that bindings on these properties read them again and show the new language.
Imports System
Imports System.ComponentModel
Imports System.Globalization
Imports System.Resources

Namespace SimplePropertyGrid
''' <summary>
''' Singleton exposing property grid UI strings and supporting dynamic culture switching.
''' </summary>
Public NotInheritable Class SpgStrings
	Implements INotifyPropertyChanged

	''' <summary>
	''' The shared field initializer creates the instance eagerly, and the private constructor keeps
	''' it the only one.
	''' </summary>
	Private Shared ReadOnly _instance As New SpgStrings()
	Public Shared ReadOnly Property Instance As SpgStrings
		Get
			Return _instance
		End Get
	End Property

	Private ReadOnly _rm As ResourceManager

	Private Sub New()
		_rm = New ResourceManager("Common.WpfCustomControlLib.SpgStrings", GetType(SpgStrings).Assembly)
	End Sub

	' Localizable Strings
	Public ReadOnly Property SearchPlaceholder As String
		Get
			Return GetString("SearchPlaceholder", "Search")
		End Get
	End Property

	Public ReadOnly Property GroupByCategory As String
		Get
			Return GetString("GroupByCategory", "Group by category")
		End Get
	End Property
	Public ReadOnly Property SortAlphabetically As String
		Get
			Return GetString("SortAlphabetically", "Sort alphabetically")
		End Get
	End Property
	Public ReadOnly Property ClearSearch As String
		Get
			Return GetString("ClearSearch", "Clear search")
		End Get
	End Property

	''' <summary>Refreshes all string outputs with regard to the current culture.</summary>
	Public Sub Refresh()
		OnAllChanged()
	End Sub

	''' <summary>
	''' Returns the resource value only when it is non-empty. A missing key, a null or empty value,
	''' or any exception thrown by the lookup yields the fallback instead. Nothing is cached, so
	''' each read reflects the culture in effect at that moment.
	''' </summary>
	Private Function GetString(key As String, fallback As String) As String
		Try
			Dim s = _rm.GetString(key, CultureInfo.CurrentUICulture)
			If Not String.IsNullOrEmpty(s) Then Return s
		Catch
			' ignore
		End Try
		Return fallback
	End Function

	' INotifyPropertyChanged
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Only these four names are notified, so any further string property needs its own line here
	''' for Refresh to update its bindings.
	''' </summary>
	Private Sub OnAllChanged()
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(SearchPlaceholder)))
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(GroupByCategory)))
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(SortAlphabetically)))
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(ClearSearch)))
	End Sub

End Class
End Namespace
