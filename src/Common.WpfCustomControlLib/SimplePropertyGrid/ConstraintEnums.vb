Namespace SimplePropertyGrid
''' <summary>
''' Defines behavior of <see cref="PropertyItemAttribute.VisibleWhen"/>.
''' </summary>
Public Enum VisibleWhenMatch
	''' <summary>
	''' Members take the implicit values 0, 1 and 2 in declaration order. Reordering them changes
	''' any numeric value already stored.
	''' </summary>
	Equal
	NotEqual
	Truthy
End Enum

''' <summary>
''' Determines how observable property streams are ordered in the PG.
''' </summary>
Public Enum PropertyOrderSource
	''' <summary>
	''' If <see cref="AttributeOrderAttribute"/> is defined, it defines the order. Otherwise property order is determined by declaration order.
	''' </summary>
	AttributeThenDeclaration

	''' <summary>
	''' Property order is determined by declaration order.
	''' </summary>
	Declaration

	''' <summary>
	''' Property order is determined alphabetically.
	''' </summary>
	Alphabetical

	''' <summary>
	''' Property order is the declaration order reversed.
	''' </summary>
	ReverseDeclaredOrder
End Enum
End Namespace
