''' <summary>
''' Tab page section kind where None is 0 and the default, and xpModules is 1.
''' </summary>
Public Enum DsUcTabPageSectionType
  None
  xpModules
End Enum
