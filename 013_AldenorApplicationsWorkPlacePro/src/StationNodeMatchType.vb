' Nine station node match outcomes, numbered implicitly from zero, with None first.
Imports Microsoft.VisualBasic
Imports System

Public Enum StationNodeMatchType
    None
    NameOnly
    Full
    Added
    SwidOnly
    NameAndClassOnly
    Deleted
    Unchanged
    Warning
End Enum
