' Declares the controls and state fields of a valve part search form derived from frmDsPartFind,
' together with its constructor and disposal. Construction runs the base form's constructor before
' InitializeComponent, and disposal releases the components container before handing off to the
' base class. The fields hold image display settings, the grid content mode with its table styles,
' a calculator form reference and two merged field lists.
Imports Aldenor.Data
Imports Aldenor.Utilities
Imports System.Data.Odbc
Imports System.Runtime.InteropServices.Marshal
Imports Aldenor.dbManager.DbManager

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDsPartFindValve
	Inherits frmDsPartFind

	''' <summary>
	''' Base construction comes first, so anything the inherited form sets up already exists when
	''' InitializeComponent runs.
	''' </summary>
	Public Sub New()
		MyBase.New()

		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' The container is released only on an explicit Dispose call (disposing True), while the
		' base Dispose runs in every case so the inherited form can release its own resources.
		If disposing Then
			' components stays Nothing until a container is assigned, so this check avoids a
			' NullReferenceException.
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' WithEvents lets Handles clauses attach to these controls' events, and Friend makes them
	''' reachable from other code in the same assembly.
	''' </summary>
	Friend WithEvents cbxType As System.Windows.Forms.ComboBox

	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents cbxSignal As System.Windows.Forms.ComboBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents cbxAuxSwitches As System.Windows.Forms.ComboBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents cbxPositionFeedback As System.Windows.Forms.ComboBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents cbxStrokeMovement As System.Windows.Forms.ComboBox
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents chkHasFailSafe As System.Windows.Forms.CheckBox
	Friend WithEvents chkHasFeedback As System.Windows.Forms.CheckBox
	Friend WithEvents chkHasPositioner As System.Windows.Forms.CheckBox
	Friend WithEvents cbxSignalSubType As System.Windows.Forms.ComboBox
	Friend WithEvents cbxPowerSource As System.Windows.Forms.ComboBox
	Friend WithEvents cbxSubType As System.Windows.Forms.ComboBox
	Friend WithEvents cbxProductLine As System.Windows.Forms.ComboBox
	Friend WithEvents lblProductLine As System.Windows.Forms.Label
	Friend WithEvents optValveAssemblies As System.Windows.Forms.RadioButton
	Friend WithEvents optValveBodies As System.Windows.Forms.RadioButton
	Friend WithEvents grpActuatorProperties As System.Windows.Forms.GroupBox
	Friend WithEvents grpValveBodyProperties As System.Windows.Forms.GroupBox
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents cbxBodyStyle As System.Windows.Forms.ComboBox
	Friend WithEvents cbxBodyMaterial As System.Windows.Forms.ComboBox
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents cbxConnection As System.Windows.Forms.ComboBox
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents cbxPattern As System.Windows.Forms.ComboBox
	Friend WithEvents cbxBodyRating As System.Windows.Forms.ComboBox
	Friend WithEvents cbxBodySize As System.Windows.Forms.ComboBox
	Friend WithEvents Label13 As System.Windows.Forms.Label
	Friend WithEvents cbxFlowCharacteristics As System.Windows.Forms.ComboBox
	Friend WithEvents Label14 As System.Windows.Forms.Label
	Friend WithEvents Label15 As System.Windows.Forms.Label
	Friend WithEvents optMediumSteam As System.Windows.Forms.RadioButton
	Friend WithEvents optMediumLiquid As System.Windows.Forms.RadioButton

#Region "Class Data Members"

	'## Valve application flag
	Dim mvarStandAloneValveSizer As Boolean

	Dim mvarShowImages As Boolean
	Dim mvarImagePath As String
	''' <summary>
	''' A new form starts in the ValveAssemblies state until this value is changed.
	''' </summary>
	Dim mvarDataGridContains As DataGridContainsType = DataGridContainsType.ValveAssemblies
	''' <summary>
	''' The declared upper bound of 3 gives four slots, indices 0 to 3, and each holds Nothing until
	''' it is assigned.
	''' </summary>
	Dim mvarDataGridTableStyles(3) As DataGridTableStyle

	Private frmCvCalc As frmValveCvCalculator

	''' <summary>
	''' Each form instance creates its own two lists, and because they are Public, code outside the
	''' class can read or replace them.
	''' </summary>
	Public mvarEntryListMaster As New MergedFieldList
	Public mvarEntryListCurrent As New MergedFieldList

#End Region

End Class
