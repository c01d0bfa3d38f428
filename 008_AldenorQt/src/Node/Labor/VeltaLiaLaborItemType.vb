' Labor item kinds: typical or not typical, for material and for points, plus line item labor.
Namespace Node.Labor
Public Enum VeltaLiaLaborItemType
    Unknown
    MaterialTypical
    MaterialNotTypical
    PointsTypical
    PointsNotTypical
    LineItemLabor
End Enum
End Namespace
