Namespace SimplePropertyGrid
''' <summary>
''' Enables providing property value options (Textbox, dropdown, emoji picker, ...)
''' </summary>
Public Interface IItemsSource
	''' <summary>
	''' Returns the options offered for one property value.
	''' </summary>
	Function GetValues() As IEnumerable(Of ItemDescriptor)
End Interface
End Namespace
