' Shared enumerations for labor code fields, company types, group moves and estimate tax rate
' categories.
Option Explicit On
Option Strict On
Option Compare Binary

Public Enum VeltaLiaLaborCodeFields
    Unknown
    AllFields
    SubContractorFields
    TravelFields
End Enum

Public Enum VeltaLiaPzQLibPropertyCompanyTypes
    None
    Mfg
    Vendor
End Enum

''' <summary>
''' No member is 0, so a default MoveGroupDirection value is neither Up nor Down.
''' </summary>
Public Enum MoveGroupDirection
    Up = 1
    Down = 2
End Enum

Public Enum VeltaLiaEstimateTaxRateCategory
    Unknown
    Material
    Labor
    SubContractor
    Expenses
End Enum
