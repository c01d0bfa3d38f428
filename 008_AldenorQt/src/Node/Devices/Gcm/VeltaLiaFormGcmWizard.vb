' Declares the designer-side part of a Windows Forms wizard form. The constructor calls
' InitializeComponent, and Dispose releases the designer's component container before the base
' form. The fields hold the wizard's controls, a public data view and a private graph-node
' reference shared with the rest of the partial class.
Imports Aldenor.Qt.Node.Graph

Namespace Node.Devices.Gcm
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class VeltaLiaFormGcmWizard
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the container
        ' throws.
        Try
            ' The container is released only on an explicit Dispose call, and it stays Nothing
            ' when no components were added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these WithEvents lets Handles clauses elsewhere in the class bind to their events.
    ''' </summary>
    Friend WithEvents nudReportCodeSpecific As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkReportSave As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnLoadLonProfileInformation As System.Windows.Forms.Button
    Friend WithEvents cbxLonStationFileName As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents optReportShowAttributesWithExceptionBrief As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents lblBlockErrorCount As System.Windows.Forms.Label
    Friend WithEvents lblAttributeErrorCount As System.Windows.Forms.Label

    Public DevicesDataView As DataView
    Private mvarQtNode As VeltaLiaGraphNode
End Class
End Namespace
