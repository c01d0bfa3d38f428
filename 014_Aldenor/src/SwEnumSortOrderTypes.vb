''' <summary>
''' Three sort keys numbered 0 to 2, with Value as the zero default.
''' </summary>
Public Enum SwEnumSortOrderTypes
	Value = 0
	Description = 1
	DisplayOrder = 2
End Enum
