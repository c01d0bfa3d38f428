' Paper sizes: Unknown at 0, then Letter, Legal and Ledger.
Namespace Node.Reports
Public Enum VeltaLiaReportPaperSize
    Unknown = 0
    Letter
    Legal
    Ledger
End Enum
End Namespace
