' PDF file kinds and vendor price methods. Other is fixed at 99, apart from the run 0 to 4.
Namespace Pz
Public Enum PzPdfFileType
    Unknown
    Submittal
    Installation
    Programming
    Reference
    Other = 99
End Enum

Public Enum PzVendorPriceMethod
    Unknown
    DiscountOfMfgListPrice
    DiscountOfVendorListPrice
End Enum
End Namespace
