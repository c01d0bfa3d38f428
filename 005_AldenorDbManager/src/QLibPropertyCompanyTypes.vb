''' <summary>
''' Picks a company type, Mfg or Vendor; None is value 0, the unset default.
''' </summary>
Public Enum QLibPropertyCompanyTypes
	None
	Mfg
	Vendor
End Enum
