' Declares two attributes that carry ordering data: SwEnumSortOrderAttribute marks an enum with
' how its members are to be sorted, and SwDisplayOrder attaches a numeric position to any target.
Namespace Aldenor.Enums

	<System.AttributeUsage(System.AttributeTargets.Enum)>
	Public Class SwEnumSortOrderAttribute
		Inherits Attribute

		Private _SortOrder As SwEnumSortOrderTypes = SwEnumSortOrderTypes.Value 'Default is Value

		''' <summary>
		''' Shared ready-made instances, one per sort type; Default refers to the Value instance,
		''' which matches the field's initial value.
		''' </summary>
		Public Shared ReadOnly Value As New SwEnumSortOrderAttribute(SwEnumSortOrderTypes.Value)
		Public Shared ReadOnly Description As New SwEnumSortOrderAttribute(SwEnumSortOrderTypes.Description)
		Public Shared ReadOnly DisplayOrder As New SwEnumSortOrderAttribute(SwEnumSortOrderTypes.DisplayOrder)

		Public Shared ReadOnly [Default] As SwEnumSortOrderAttribute = Value

		Public Sub New(ByVal intSortOrder As SwEnumSortOrderTypes)
			_SortOrder = intSortOrder
		End Sub

		Public ReadOnly Property SortOrder As SwEnumSortOrderTypes
			Get
				Return _SortOrder
			End Get
		End Property
	End Class

	<AttributeUsage(AttributeTargets.All)>
	Public Class SwDisplayOrder
		Inherits Attribute

		''' <summary>
		''' A Double key lets an item sit between two others, e.g. 1.5 between 1 and 2.
		''' </summary>
		Private _DisplayOrder As Double = 0

		Public Shared ReadOnly [Default] As New SwDisplayOrder(0)

		Public Sub New(ByVal intDisplayOrder As Double)
			_DisplayOrder = intDisplayOrder
		End Sub

		Public ReadOnly Property DisplayOrder As Double
			Get
				Return _DisplayOrder
			End Get
		End Property
	End Class


End Namespace
