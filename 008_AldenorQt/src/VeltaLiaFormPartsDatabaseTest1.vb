' Designer half of a partial Windows Form that holds form-level DataTables and a lookup table
' alongside a set of WithEvents controls; the constructor builds the controls, and Dispose
' releases the component container before the base form cleans up.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports system.Data
Imports Aldenor.CellValues
Imports Aldenor.IO
Imports Aldenor.Data
Imports System.Collections.Generic
Imports Aldenor.Utilities
Imports Aldenor.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class VeltaLiaFormPartsDatabaseTest1
    Inherits System.Windows.Forms.Form

#Region " Declarations "

   Dim mvarImportFromExcel_ImportedDataTable As DataTable    ' table used to hold the columns read from the spreadsheet
   Dim mvarImportFromExcel_PreviewDataTable As DataTable     ' temporary staging table
   Dim mvarImportFromExcel_ImportColumnList As List(Of String)

   ''' <summary>
   ''' Form-level fields keep their contents for the life of this form instance and stay Nothing
   ''' until assigned.
   ''' </summary>
   Dim IxvotoParts As DataTable
   Dim IxvotoValveBodies As DataTable
   Dim IxvotoActuators As DataTable
   Dim IxvotoValveAssemblies As DataTable
   Dim IxvotoPartUIDs As SwLookupTable

#End Region

    ''' <summary>
    ''' The controls declared below stay Nothing until InitializeComponent creates them, so it must
    ''' run first.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees MyBase.Dispose runs even if releasing components throws.
        Try
            ' The components container is released only on explicit disposal, and only if the form
            ' ever created it.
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
    ''' WithEvents lets Handles clauses attach event handlers to these controls.
    ''' </summary>
    Friend WithEvents btnImportFromExcel_Preview As System.Windows.Forms.Button
    Friend WithEvents txtImportFromExcel_PrimaryKey As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lbxImportFromExcel_ColumnsToPreview As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnImportFromExcel_Update As System.Windows.Forms.Button

End Class
