' Page orientation, with Unknown at 0, Portrait at 1 and Landscape at 2.
Namespace Node.Reports
Public Enum VeltaLiaReportPageOrientation
    Unknown = 0
    Portrait
    Landscape
End Enum
End Namespace
