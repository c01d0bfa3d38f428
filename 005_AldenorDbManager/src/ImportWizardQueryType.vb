''' <summary>
''' Picks the import query kind, Table or SqlQuery; None is value 0, the unset default.
''' </summary>
Public Enum ImportWizardQueryType
	None
	Table
	SqlQuery
End Enum
