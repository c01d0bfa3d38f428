' Declares a Windows form's controls and the fields that hold a loaded system document's state,
' and handles the form's construction and disposal. The state includes file paths, user settings,
' data-binding lists, part-list editing flags and satellite point control sets. Several Boolean
' flags here are meant to suppress control event processing while the form is being filled or
' edited. Construction builds the controls before anything else runs, and Dispose releases the
' component container before the base form.
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports Microsoft.mshtml
Imports Aldenor.QtClasses
Imports Aldenor.QtClasses.PartDaClasses
Imports Aldenor.Applications.DesignerSuite
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Device.Vendor
Imports Aldenor.Device
Imports Aldenor.Math
Imports Aldenor.Math.UnitConversion
Imports Aldenor.Math.UnitConversion.Converters
Imports Aldenor.Utilities
Imports Aldenor.Data.Btrieve.ExpressionComponents
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports Aldenor.Device.Natural
Imports Aldenor.QtClasses.VeltaLiaBasicPartListItem
Imports Aldenor.Graphics

Namespace Prometheus
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class VeltaLiaFormPrometheus
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses on this class attach event handlers to these controls, and
    ''' assigning a new control to one of these fields moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents txtPartListBomTag As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkPartListShowOnBom As System.Windows.Forms.CheckBox
    Friend WithEvents chkPartListIsNotTypical As System.Windows.Forms.CheckBox
    Friend WithEvents btnPartListDetailsCancel As System.Windows.Forms.Button
    Friend WithEvents btnPartListDetailsOK As System.Windows.Forms.Button
    Friend WithEvents btnPartListDetailsBrowse As System.Windows.Forms.Button
    Friend WithEvents btnPartListEditPart As System.Windows.Forms.Button
    Friend WithEvents btnPartListDeletePart As System.Windows.Forms.Button
    Friend WithEvents grpSatellitePoints As System.Windows.Forms.GroupBox
    Friend WithEvents panSatellitePoints As System.Windows.Forms.Panel
    Friend WithEvents txtSatPtsPointName1 As System.Windows.Forms.TextBox
    Friend WithEvents cbxSatPtsEnabledType1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblSatPtsPointName1 As System.Windows.Forms.Label
    Friend WithEvents cbxSatPtsEnabledType2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblSatPtsHeading1 As System.Windows.Forms.Label
    Friend WithEvents lblSatPtsHeading3 As System.Windows.Forms.Label
    Friend WithEvents lblSatPtsHeading2 As System.Windows.Forms.Label
    Friend WithEvents txtSatPtsPointDescription1 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblPartListTypicalOf As System.Windows.Forms.Label
    Friend WithEvents lblPartListTotalTypical As System.Windows.Forms.Label
    Friend WithEvents cbxPartListMfgPartNumber As System.Windows.Forms.ComboBox
    Friend WithEvents optDrawImageNew As System.Windows.Forms.RadioButton
    Friend WithEvents optDrawImageOld As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' This is a ToolStripStatusLabel, so it sits in a status strip rather than directly on the
    ''' form.
    ''' </summary>
    Friend WithEvents lblRedrawError As System.Windows.Forms.ToolStripStatusLabel

    'prometheus document control
    Private mvarSystemID As String
    ''' <summary>
    ''' Holds the engineering system node that the document describes, alongside the separate string
    ''' identifier above.
    ''' </summary>
    Private mvarSystem As Aldenor.Qt.Node.Engineering.VeltaLiaSystemNode
    Private mvarSaveFileFullPath As String
    Private mvarResourcesPath As String
    Private mvarPdfPath As String
    Private mvarTempFilePath As String 'used to store images and other temporary documents
    Private mvarSystemDataXlsFile As String
    Private mvarCommonDataXlsFile As String
    Private mvarPartsDatabaseFile As String
    Private mvarIniFile As SwIniFile 'user settings
    Private mvarEnableRecalc As Boolean
    Private mvarQuestionGroupSet As QuestionGroupSet
    Private mvarControllers As VeltaLiaPrometheusControllerInfoList
    'Data Binding Sources
    Private mvarSLinks As VeltaLiaPrometheusSLinkInfoList
    Private mvarConfigurations As ConfigurationInfoList
    Private mvarPoints As LogicalPointInfoList
    Private mvarGraphicImageCommands As GraphicImageCommandList

    'form control
    Private mboolBuildingQuestionForm As Boolean 'if true, then no recalcs should happen when pulldowns are changed


    'Part Findinfg routines are stored in a dll so during the question evaluations,
    'this variable needs to be set so that the parts library is only accessed once...
    Private mvarCurrentConfiguration As ConfigurationInfo
    ''' <summary>
    ''' These are public fields with no property wrapper, so any code holding the form can change
    ''' them directly and nothing is notified when it does.
    ''' </summary>
    Public DiscountMultiplier As Double
    Public SequenceOfOperationsDocumentTree As VeltaLiaPrometheusDocumentTree
    Public PartsList As VeltaLiaPrometheusPartList
    Public mvarPartListEditMode As Boolean 'should be set true during edit process
    ''' <summary>
    ''' The type of this field is declared inside VeltaLiaPrometheusPartListItem.
    ''' </summary>
    Public PartListEditPartClass As VeltaLiaPrometheusPartListItem.PartClassTypes
    Private PartListDisableEvents As Boolean 'prevents the datagridview selected events from being processed during the edit process

#Region "Satellite Point Controls"
    ''' <summary>
    ''' Created when the form is constructed, so the list is never Nothing unless it is reassigned.
    ''' </summary>
    Private PictureBoxes As New List(Of PictureBox)
    ''' <summary>
    ''' Both size fields start at 0 until an original picture box size is stored in them.
    ''' </summary>
    Private PbxOriginalWidth As Integer = 0
    Private PbxOriginalHeight As Integer = 0
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is assigned or ReDim'd, and
    ''' indexing it before then throws a NullReferenceException.
    ''' </summary>
    Public SatellitePointControls() As SatellitePointControlSet
    Private mintSatellitePointControlsDeltaY As Integer
    Private mintSatellitePointMaxInConfigurations As Integer
    Private mvarSatellitePointDisableControlEvents As Boolean
#End Region

    ''' <summary>
    ''' InitializeComponent runs first so that every control field is created before any other code
    ''' uses it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not during
        ' finalization, and only if a container was ever created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths so the form's own window resources are always released.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
