' Plain storage for a node's name, value, child collection and parent, with overridable properties
' and no logic. Children stays Nothing here until the DseXNode constructor assigns a collection.
Namespace Aldenor.Office.DseReports

	Public Class DseXNodeGeneratedBase
		Private mvarName As String
		Private mvarValue As String
		Private mvarChildren As DseXNodeCollection
		Private mvarParent As DseXNode


		Public Overridable Property Name() As String
			Get
				Return mvarName
			End Get
			Set(ByVal value As String)
				mvarName = value
			End Set
		End Property
		Public Overridable Property Value() As String
			Get
				Return mvarValue
			End Get
			Set(ByVal value As String)
				mvarValue = value
			End Set
		End Property
		Public Overridable Property Children() As DseXNodeCollection
			Get
				Return mvarChildren
			End Get
			Set(ByVal value As DseXNodeCollection)
				mvarChildren = value
			End Set
		End Property
		Public Overridable Property Parent() As DseXNode
			Get
				Return mvarParent
			End Get
			Set(ByVal value As DseXNode)
				mvarParent = value
			End Set
		End Property

	End Class

End Namespace
