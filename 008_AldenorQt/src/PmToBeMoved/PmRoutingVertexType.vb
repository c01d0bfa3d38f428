' Routing vertex kinds: Unknown at 0, then attribute, avenue and off-page arrow points.
Namespace PmToBeMoved
Public Enum PmRoutingVertexType
    Unknown = 0
    AttributeOnLeft
    AttributeOnRight
    AvenueAtAttribute
    AvenueAtStreet
    OffPageArrowToRight
    OffPageArrowToLeft
End Enum
End Namespace
