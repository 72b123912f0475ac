Namespace SearchBox
''' <summary>
''' Contract for entries a search box can list. Only T1 is meant for highlighting; T2 and T3 are
''' shown as plain text.
''' </summary>
Public Interface ISearchableFeature
	''' <summary>
	'''The unique identifier of the searchable feature.
	''' </summary>
	ReadOnly Property ID As String

	''' <summary>
	''' The main display text of the searchable feature. This text will be highlighted in search results.
	''' </summary>
	ReadOnly Property T1 As String

	''' <summary>
	''' Additional display text for the searchable feature. This text will NOT be highlighted in search results.
	''' </summary>
	ReadOnly Property T2 As String

	''' <summary>
	''' Additional display text for the searchable feature. This text will NOT be highlighted in search results.
	''' </summary>
	ReadOnly Property T3 As String

End Interface
End Namespace
