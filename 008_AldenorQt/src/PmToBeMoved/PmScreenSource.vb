' Where a screen was made: Unknown at 0, then three sources after it.
Namespace PmToBeMoved
Public Enum PmScreenSource
    Unknown
    SignalMonitorFile
    PmPageGenerator
    GxPageImport
End Enum
End Namespace
