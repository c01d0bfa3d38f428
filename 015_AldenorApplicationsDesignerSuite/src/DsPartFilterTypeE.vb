''' <summary>
''' Values of a shape's Prop.DsPartFilterType cell, as frmDsPartFindSmartClone.SetPartFilterParameters
''' reads them: 0 no filter, 1 the part-number fields (e.g. the part class), 2 a filter query.
''' </summary>
Public Enum DsPartFilterTypeE
    NotAssigned = 0
    FindPartsOfClass = 1
    AdvancedFilter = 2
End Enum
