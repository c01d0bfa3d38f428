' Holds the fixed display strings that identify each kind of file as Public Const members of one
' class, with no methods or state; every value here is distinct, so each string can stand for only
' one kind.
Namespace Node.Files

  ''' -------------------------------------------------------------------------------
  ''' <summary>
  ''' Unique names that a VeltaLiaFile can have
  ''' </summary>
  ''' -------------------------------------------------------------------------------
  Public Class VeltaLiaFileTypeNames

    ''' <summary>
    ''' These six name general document formats; being Const, each value is copied into calling code
    ''' at compile time, so changing a string means rebuilding the code that uses it.
    ''' </summary>
    Public Const TextFile As String = "Text File"
    Public Const XmlFile As String = "Xml File"
    Public Const ExcelWorkbook As String = "Excel Workbook"
    Public Const WordDocument As String = "Word Document"
    Public Const AccessDatabase As String = "Access Database"
    Public Const VisioDrawing As String = "Visio Drawing"

    ''' <summary>
    ''' From here the names cover files of particular application software rather than general
    ''' documents.
    ''' </summary>
    Public Const WorkPlaceTechProject As String = "WorkPlace Tech Project"
    Public Const WorkPlaceTechApplication As String = "WorkPlace Tech Application"
    Public Const WorkPlaceTechCompilerFile As String = "WorkPlace Tech Compiler File"
    Public Const DesignerSuiteProject As String = "Designer Suite Project"
    Public Const DesignerSuiteDrawing As String = "Designer Suite Drawing"
    Public Const ConcertoSuiteEstimate As String = "Concerto Suite Estimate"
    Public Const MicrozoneApplication As String = "Microzone Application"
    Public Const PemApplication As String = "PEM Application"
    Public Const NiagaraStationBackup As String = "Niagara Station Backup"
    Public Const SignalBackup As String = "SIGNAL Backup"
    Public Const GcmDeviceBackup As String = "GCM-Type Device Backup"
    Public Const Nw8kBlockDatabase As String = "NW8000 Block Database"
    Public Const MicronetApplication As String = "Micronet Application"
    Public Const PrometheusSystem As String = "Prometheus System"
    ''' <summary>
    ''' Unlike the others, this value names no single format.
    ''' </summary>
    Public Const AnySoftwareFile As String = "Any Software File"

  End Class

End Namespace
