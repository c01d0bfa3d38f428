' Designer-side part of a Windows Forms form: it declares the form's split containers, list boxes,
' labels, check boxes, buttons, layout panel and some private fields, calls InitializeComponent on
' construction, and releases the designer component container on disposal. Declaring the controls
' Friend WithEvents lets handlers elsewhere in the partial class attach to their events through
' Handles clauses.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Diagnostics
Imports Aldenor.Data
Imports Aldenor.Files
Imports Aldenor.Qt.Urs
Imports Aldenor.Qt.Web
Imports Aldenor.Data.Hash
Imports Aldenor.Math
Imports Aldenor.Devices.Ead
Imports Aldenor.Oa.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Forms
Imports Aldenor.Qt.Node.Graph

Namespace Node.Devices.Signal
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class VeltaLiaFormSignalDatabase
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new control to one detaches its
    ''' Handles-bound handlers from the old instance and attaches them to the new one.
    ''' </summary>
    Friend WithEvents spcProjectTree2 As System.Windows.Forms.SplitContainer
    Friend WithEvents spcProjectTree3 As System.Windows.Forms.SplitContainer
    Friend WithEvents spcProjectTree4 As System.Windows.Forms.SplitContainer
    Friend WithEvents lbxProjectList As System.Windows.Forms.ListBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lbxSiteList As System.Windows.Forms.ListBox
    Friend WithEvents lblGatewayList As System.Windows.Forms.Label
    Friend WithEvents lbxGatewayList As System.Windows.Forms.ListBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lbxPanelList As System.Windows.Forms.ListBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lbxPointList As System.Windows.Forms.ListBox
    Friend WithEvents panProjectTree As System.Windows.Forms.Panel
    Friend WithEvents panProjectTreeRecord As System.Windows.Forms.Panel
    Friend WithEvents tpanProjectTreeRecord As Aldenor.Qt.UI.Application.VeltaLiaTableLayoutPanel
    Friend WithEvents chkGenerateGxPagesCopyToEs As System.Windows.Forms.CheckBox
    Friend WithEvents lblGenerateGxPagesCopyToEs As System.Windows.Forms.Label
    Friend WithEvents lbxImportMonitorFileList As System.Windows.Forms.ListBox
    Friend WithEvents chkBlockReportOnlyExceptions As System.Windows.Forms.CheckBox
    Friend WithEvents chkBlockReportOnlyPoints As System.Windows.Forms.CheckBox
    Friend WithEvents btnImportDsList As System.Windows.Forms.Button
    Friend WithEvents chkShowAllSsfFiles As System.Windows.Forms.CheckBox
    Friend WithEvents btnGeneratePointExceptionSummary As System.Windows.Forms.Button

    Private mvarQtNode As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode
    Private mvarSignalDatabaseConnection As Aldenor.Data.SwDbConnection
    Private mvarDataGridManager As VeltaLiaDataGridViewManager
    Private mvarShowAllSsfFile_CheckedChanged_Ignore As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run before any control field is touched, since each WithEvents
    ''' field stays Nothing until it is assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block ensures the base Form disposal still runs if disposing the component
        ' container throws.
        Try
            ' The container is released only on an explicit Dispose (disposing is True), not
            ' during finalization, and only if it was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
End Namespace
