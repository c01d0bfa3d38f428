''' <summary>
''' Picks the target an import applies to; None is value 0, the default for any unset variable.
''' </summary>
Public Enum ImportWizardApplyWhichType
	None
	ApplyToCurrent
	ApplyToAnother
End Enum
