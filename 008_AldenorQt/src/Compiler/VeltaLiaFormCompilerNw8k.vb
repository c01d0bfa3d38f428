' Declares the designer-managed controls of a form, along with state the form keeps at runtime.
' The form has four tabs: convert, flowchart, object parameters and reports. The flowchart state
' has source and destination device lists, a link list, layout sizes and coordinates, and the
' currently selected source and destination controls. A Boolean flag, false at start, is kept for
' the GCM exception report.
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Graph
Imports Microsoft.VisualBasic.PowerPacks


Namespace Compiler
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class VeltaLiaFormCompilerNw8k
    Inherits Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent must run first so that every WithEvents control field below is assigned
    ''' before any other code reads it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Releases designer components only on an explicit Dispose, not during finalization.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Form is disposed even if disposing the container
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Holds designer-created components that need disposal and may be Nothing, which is why
    ''' Dispose checks it first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls, and assigning a new control to a
    ''' field moves those handlers to it.
    ''' </summary>
    Friend WithEvents pbStatus As ProgressBar
    Friend WithEvents chkGenerateSetpointReport As CheckBox
    Friend WithEvents txtMessages As TextBox
    Friend WithEvents txtMarkers As TextBox
    Friend WithEvents btnClearLogs As Button
    Friend WithEvents txtStatusMessage As TextBox
    Friend WithEvents chkSaveAsdBlockDatabases As CheckBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents tbpFlowchart As TabPage
    Friend WithEvents tbpConvert As TabPage
    Friend WithEvents btnFlowchartClearLinks As Button
    Friend WithEvents btnFlowchartAutoLinkByOrder As Button
    Friend WithEvents btnFlowchartAutoLinkByNumber As Button
    Friend WithEvents lblFlowchartPlaceholder As Label
    Friend WithEvents btnConvertProject As Button
    Friend WithEvents cbxRelease As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents chkGenerateStations As CheckBox
    Friend WithEvents chkUpdateSignalBlockDatabase As CheckBox
    Friend WithEvents btnLogToNotepad As Button
    Friend WithEvents chkForceRegenerationOfImages As CheckBox
    Friend WithEvents cbxTemplateName As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents optConvertTypeFull As RadioButton
    Friend WithEvents optConvertTypeGcmsOnly As RadioButton
    Friend WithEvents optConvertTypeLoadedUnc As RadioButton
    Friend WithEvents grpFlowchart As GroupBox
    Friend WithEvents chkGenerateSignalLcmPointReport As CheckBox
    Friend WithEvents tbpObjectParameters As TabPage
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents chkLogArchivePolled As CheckBox
    Friend WithEvents chkLogArchiveDaily As CheckBox
    Friend WithEvents chkLogArchiveNearFull As CheckBox
    Friend WithEvents Label5 As Label
    Friend WithEvents optLogCollectionCov As RadioButton
    Friend WithEvents optLogCollectionInterval As RadioButton
    Friend WithEvents nudLogInterval As NumericUpDown
    Friend WithEvents nudLogBufferSize As NumericUpDown
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label7 As Label
    Friend WithEvents nudAlarmNotificationClass As NumericUpDown
    Friend WithEvents pnlFlowchart As Panel
    Friend WithEvents tbpReports As TabPage
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents pbGcmExceptionReport As ProgressBar
    Friend WithEvents btnGcmExceptionReportRun As Button
    Friend WithEvents btnGcmExceptionReportCancel As Button
    Friend WithEvents lbxGcmReportDevices As CheckedListBox
    Friend WithEvents btnGcmReportUnselectAll As Button
    Friend WithEvents btnGcmReportSelectAll As Button
    Friend WithEvents pbGcmExceptionReport2 As ProgressBar
    Friend WithEvents lblBlockErrorCount As Label
    Friend WithEvents lblAttributeErrorCount As Label
    Friend WithEvents txtGcmExceptionReportSummary As TextBox
    Friend WithEvents txtGcmExceptionReportStatus As TextBox
    Friend WithEvents optGcmExceptionReportBrief As RadioButton
    Friend WithEvents optGcmExceptionReportAllBlocks As RadioButton


#End Region

    ''' <summary>
    ''' The graph node and the Niagara flag are private backing fields, and the flag defaults to
    ''' False.
    ''' </summary>
    Private mvarQtNode As VeltaLiaGraphNode
    Private mvarNiagaraInstalled As Boolean
    ''' <summary>
    ''' Public, so callers can read or replace the compiler parameters, which are created eagerly
    ''' with a Nothing argument.
    ''' </summary>
    Public PmcParams As New VeltaLiaCompilerParameters(Nothing)

    ''' <summary>
    ''' PowerPacks container that hosts shape objects on a control surface.
    ''' </summary>
    Private shpContainer As ShapeContainer


  
    ''' <summary>
    ''' The device lists and the link list are created with the form, so they are never Nothing
    ''' before use.
    ''' </summary>
    Private FlowchartSourceDeviceList As New VeltaLiaDeviceList
    Private FlowchartDestDeviceList As New VeltaLiaDeviceList
    Private FlowchartLinks As New FlowchartLinkList
    ''' <summary>
    ''' Default flowchart control size and vertical gap, in pixels.
    ''' </summary>
    Private intFlowchartControlWidth As Integer = 125
    Private intFlowchartControlHeight As Integer = 23
    Private intFlowchartControlVerticalSpacing As Integer = 20
    ''' <summary>
    ''' Left and top positions for the source and destination columns, which start at 0 until
    ''' assigned.
    ''' </summary>
    Private intSourceLeft As Integer
    Private intDestLeft As Integer
    Private intSourceTop As Integer
    Private intDestTop As Integer
    ''' <summary>
    ''' Nothing means no source or destination control is currently selected.
    ''' </summary>
    Private FlowchartSelectedSource As Control = Nothing
    Private FlowchartSelectedDest As Control = Nothing

    ''' <summary>
    ''' Starts False for each new form instance.
    ''' </summary>
    Private GcmReportAbort As Boolean = False

End Class
End Namespace
