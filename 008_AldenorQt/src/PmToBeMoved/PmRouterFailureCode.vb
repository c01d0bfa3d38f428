Namespace PmToBeMoved
Public Enum PmRouterFailureCode
    ''' <summary>
    ''' Success is 0, so an unset code reads as success.
    ''' </summary>
    Success            ' No error
    AvenuesTooTight    ' Too many avenues in one space
    HLanesDontFit      ' Insufficient space for required horizontal paths
    BlockHeightBelowMinimum
    BlockWidthBelowMinimum
End Enum
End Namespace
