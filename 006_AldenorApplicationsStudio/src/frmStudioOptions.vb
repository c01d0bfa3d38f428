' Declares the instance fields of a Windows Forms options dialog: one TabControl with its tab
' pages, and the group boxes, labels, text boxes, check boxes, radio buttons, combo boxes,
' spinners, link labels, buttons, a progress bar and folder and file browsers, all held
' WithEvents, plus a path string and two arrays. No method is declared and no field is given a
' value here, so every field is Nothing until it is assigned. The VB alias lets code write calls
' such as VB.Left to reach Microsoft.VisualBasic functions, which would otherwise be hidden by the
' form's own Left property.
Imports System.ComponentModel
Imports Aldenor.IO
Imports Aldenor.Drawing
Imports Aldenor.Data
Imports System.Data.SqlClient
Imports Aldenor.Qt
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmStudioOptions
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these controls are declared WithEvents, any method in this class with a Handles
    ''' clause naming one is attached when the field is assigned and detached when the field is
    ''' reassigned or set to Nothing. Swapping in a new control instance moves its handlers to the
    ''' new instance.
    ''' </summary>
    Friend WithEvents tcOptions As System.Windows.Forms.TabControl
    ''' <summary>
    ''' A TabControl draws only the selected page, but the controls on the other pages still exist,
    ''' so their values can be read or set while those pages are hidden.
    ''' </summary>
    Friend WithEvents tbpLocalFiles As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' TextBox.Text returns an empty string rather than Nothing when the box is cleared, so code
    ''' reading it never gets a null reference from the control itself.
    ''' </summary>
    Friend WithEvents txtLocalProjectPath As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' This button and the others on the form react to clicks only through handlers whose Handles
    ''' clause names them. Declaring a button does nothing on its own.
    ''' </summary>
    Friend WithEvents btnMoveLocalFilesFolder As System.Windows.Forms.Button
    Friend WithEvents grpLocalFileUsageAlert As System.Windows.Forms.GroupBox
    Friend WithEvents lblQuota As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSpaceOnDrive As System.Windows.Forms.TextBox
    Friend WithEvents lblSpaceOnDrive As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal. Setting it from code to a value outside Minimum..Maximum
    ''' raises ArgumentOutOfRangeException, so stored settings loaded into these spinners must fall
    ''' within the designer's range.
    ''' </summary>
    Friend WithEvents nudLocalFileAlertGb As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' Declaring these buttons does not make them the form's AcceptButton or CancelButton. Enter,
    ''' Escape or a click closes the dialog with a result only if those form properties or the
    ''' buttons' DialogResult are set.
    ''' </summary>
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tbpServer As System.Windows.Forms.TabPage
    Friend WithEvents btnTestSqlConnection As System.Windows.Forms.Button
    Friend WithEvents txtSqlServer As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtServerFilePath As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblDatabaseVersion As System.Windows.Forms.Label
    Friend WithEvents tbpPrometheus As System.Windows.Forms.TabPage
    ''' <summary>
    ''' This browser is Private, unlike the Friend controls around it, so only code in this class
    ''' can reach it. The same applies to the other Private folder and file browsers below.
    ''' </summary>
    Private WithEvents fnbPrometheusResourceOtherPath As Aldenor.IO.FolderNameBrowser
    Friend WithEvents tbpPartsDatabase As System.Windows.Forms.TabPage
    Friend WithEvents tbpPdfFiles As TabPage
    Friend WithEvents grpPdfFolders As GroupBox
    Friend WithEvents Label9 As Label
    Friend WithEvents grpPartsDatabaseDeveloper As GroupBox
    ''' <summary>
    ''' With AutoCheck on, checking a radio button clears the others that share its parent
    ''' container, so this pair stays exclusive only if both sit in the same container.
    ''' </summary>
    Friend WithEvents optPartsDatabaseUseCache As RadioButton
    Friend WithEvents optPartsDatabaseUseServer As RadioButton
    Friend WithEvents tbpPdfGenerator As TabPage
    Friend WithEvents grpGhostscript As GroupBox
    Friend WithEvents Label12 As Label
    Friend WithEvents btnGhostscriptInstall As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents btnAddPrinter As Button
    Friend WithEvents Label13 As Label
    ''' <summary>
    ''' These three location choices can all be unchecked at once, for example before any of them is
    ''' set, so code reading them must handle the case where none is checked.
    ''' </summary>
    Friend WithEvents optPrometheusLocationServer As RadioButton
    Friend WithEvents optPrometheusLocationLocal As RadioButton
    Friend WithEvents optPrometheusLocationOther As RadioButton
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents tbpEstimating As TabPage
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents uctEstimateTemplates As Aldenor.Qt.VeltaLiaUctEstimateModelTemplates
    Friend WithEvents btnPdfDownloadLatest As Button
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents txtPdfFileCount As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents tbpWorkstation As TabPage
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents chkShowOpenProjectOnStartup As CheckBox
    Friend WithEvents tbpOtherSoftware As TabPage
    Friend WithEvents grpXpsi As GroupBox
    Friend WithEvents txtXpsiExe As TextBox
    Friend WithEvents Label19 As Label
    Private WithEvents fnbXpsiFolder As Aldenor.IO.FolderNameBrowser
    Friend WithEvents GroupBox10 As GroupBox
    Friend WithEvents Label22 As Label
    ''' <summary>
    ''' Value is a Decimal, so using it as an Integer needs a conversion. CInt rounds halves to the
    ''' even number, so 2.5 becomes 2 and 3.5 becomes 4, unless DecimalPlaces keeps the spinner
    ''' whole.
    ''' </summary>
    Friend WithEvents nudWptTimeout As NumericUpDown
    Friend WithEvents Label21 As Label
    Friend WithEvents tbpDesignerSuite As TabPage
    Friend WithEvents grpDsDiagnostic As GroupBox
    Friend WithEvents chkDsUpdateVbaCodeOnOpen As CheckBox
    Friend WithEvents chkDsRemoveStencilPathOnExit As CheckBox
    Friend WithEvents GroupBox13 As GroupBox
    Friend WithEvents Label29 As Label
    Friend WithEvents nudAutosave As NumericUpDown
    Friend WithEvents Label28 As Label
    Friend WithEvents tbpSystemLibrary As TabPage
    Friend WithEvents Label5 As Label
    ''' <summary>
    ''' Clicking a LinkLabel raises LinkClicked and opens nothing by itself, so any folder or page
    ''' this link leads to must be opened in a handler for that event.
    ''' </summary>
    Friend WithEvents lnkLocalLibrary As LinkLabel
    Friend WithEvents Label10 As Label
    Friend WithEvents lnkLocalPdfFolder As LinkLabel
    ''' <summary>
    ''' The numbered PDF folder browsers start at 2, and no fnbPdfFolder1 field is declared among
    ''' these fields.
    ''' </summary>
    Private WithEvents fnbPdfFolder2 As IO.FolderNameBrowser
    Private WithEvents fnbPdfFolder3 As IO.FolderNameBrowser
    Private WithEvents fnbPdfFolder4 As IO.FolderNameBrowser
    Friend WithEvents GroupBox12 As GroupBox
    Friend WithEvents chkTestedParts As CheckBox
    Friend WithEvents chkTopParts As CheckBox
    Friend WithEvents chkWptDontHideStencils As CheckBox
    ''' <summary>
    ''' This is a FileNameBrowser, not a FolderNameBrowser like the browsers above, so it picks a
    ''' single file rather than a folder.
    ''' </summary>
    Private WithEvents fnbWptBlank As Aldenor.IO.FileNameBrowser
    Friend WithEvents tbpTemplateFiles As TabPage
    Friend WithEvents lnkCustomTemplates As LinkLabel
    Friend WithEvents grpDsTemplateFiles As GroupBox
    Friend WithEvents lblDsTemplatesIndicateDefault As Label
    Friend WithEvents chkDsTemplateOverrideCompany As CheckBox
    ''' <summary>
    ''' When nothing is chosen, a ComboBox reports SelectedIndex as -1 and SelectedItem as Nothing,
    ''' so each template box here must be checked for no selection before its item is used.
    ''' </summary>
    Friend WithEvents cbxDsTemplateValveLegend As ComboBox
    Friend WithEvents cbxDsTemplateDamperSchedule As ComboBox
    Friend WithEvents cbxDsTemplateAirFlowSchedule As ComboBox
    Friend WithEvents cbxDsTemplateValveSchedule As ComboBox
    Friend WithEvents cbxDsTemplateToc As ComboBox
    Friend WithEvents cbxDsTemplateBlankDrawing As ComboBox
    Friend WithEvents Label20 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents chkDsAlwaysBrowsePartsForSmartClones As CheckBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents lblStudioDatabase As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents lblDsTabTitle As Label
    Friend WithEvents lblTemplateFilesTitle As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents Label35 As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents chkPdfDontEverCheck As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents chkHideTreeToolTips As CheckBox
    Friend WithEvents lblGhostscriptInstall As Label
    Friend WithEvents btnCutePdfInstall As Button
    Friend WithEvents lblCutePdfInstall As Label
    Friend WithEvents btnPostscriptPrinterRefreshList As Button
    ''' <summary>
    ''' Items added to the printer list stay there until they are cleared, so filling it again
    ''' without clearing it first would show each printer twice.
    ''' </summary>
    Friend WithEvents cbxPostscriptPrinter As ComboBox
    Friend WithEvents Label14 As Label
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents chkOpenVsdWithVisioViewer As CheckBox
    Friend WithEvents Label39 As Label
    Friend WithEvents GroupBox11 As GroupBox
    Friend WithEvents chkPzBrowserShowSeRating As CheckBox
    Friend WithEvents GroupBox14 As GroupBox
    Friend WithEvents btnClipboardApply As Button
    Friend WithEvents cbxClipboardDriveLetters As ComboBox
    Friend WithEvents Label40 As Label
    Friend WithEvents Label41 As Label
    ''' <summary>
    ''' A single handler can serve this button and btnRecoverFileInfo2 if its Handles clause lists
    ''' both Click events. Otherwise each button needs its own handler.
    ''' </summary>
    Friend WithEvents btnRecoverFileInfo As Button
    Friend WithEvents GroupBox15 As GroupBox
    ''' <summary>
    ''' Setting Value outside Minimum..Maximum raises ArgumentOutOfRangeException, so progress
    ''' updates must stay within the bar's range.
    ''' </summary>
    Friend WithEvents pbStatusCollectServerFiles As ProgressBar
    Friend WithEvents Label42 As Label
    Friend WithEvents chkTitleBarJobQuoteNumberFirst As CheckBox
    ''' <summary>
    ''' The count comes back as a Decimal, and with the default Minimum of 0 the spinner can report
    ''' zero. Code that sizes a list from this value must therefore accept an empty list.
    ''' </summary>
    Friend WithEvents nudMruProjectCount As NumericUpDown
    Friend WithEvents Label43 As Label
    Friend WithEvents GroupBox16 As GroupBox
    Friend WithEvents nudAutoSyncFilesTabFrequency As NumericUpDown
    ''' <summary>
    ''' Nothing in these declarations links the check box to the spinner beside it. Enabling or
    ''' ignoring the spinner when the box is cleared happens only if code does it.
    ''' </summary>
    Friend WithEvents chkAutoSyncFilesTab As CheckBox
    Friend WithEvents Label44 As Label
    Friend WithEvents Label45 As Label
    Friend WithEvents grpProxySettings As GroupBox
    ''' <summary>
    ''' A NumericUpDown's Maximum defaults to 100. Unless it is raised, loading a typical port such
    ''' as 8080 would raise ArgumentOutOfRangeException, and valid ports run from 0 to 65535.
    ''' </summary>
    Friend WithEvents nudProxyPort As NumericUpDown
    Friend WithEvents chkEnableProxy As CheckBox
    Friend WithEvents txtProxyHost As TextBox
    Friend WithEvents lblProxyPort As Label
    Friend WithEvents lblProxyAddress As Label
    Friend WithEvents GroupBox17 As GroupBox
    Friend WithEvents chkDsShowSensorPointTabFirst As CheckBox
    Friend WithEvents GroupBox18 As GroupBox
    Friend WithEvents chkPromptForUserLogin As CheckBox
    Friend WithEvents tbpConnectivity As TabPage
    Friend WithEvents GroupBox9 As GroupBox
    ''' <summary>
    ''' Each timeout spinner pairs with a chkCustom box. If a value is passed to an API that takes
    ''' milliseconds, it must be multiplied by 1000, so 30 becomes 30000.
    ''' </summary>
    Friend WithEvents nudProjectUploadTimeoutSeconds As NumericUpDown
    Friend WithEvents chkCustomProjectUploadTimeout As CheckBox
    Friend WithEvents btnCheckConnectivity As Button
    Friend WithEvents nudPmServerTimeoutSeconds As NumericUpDown
    Friend WithEvents nudSqlServerTimeoutSeconds As NumericUpDown
    Friend WithEvents nudFileServerTimeoutSeconds As NumericUpDown
    Friend WithEvents chkCustomPmServerTimeout As CheckBox
    Friend WithEvents chkCustomSqlServerTimeout As CheckBox
    Friend WithEvents lblConnectivity As Label
    Friend WithEvents chkCustomFileServerTimeout As CheckBox
    Friend WithEvents lblConnectivityTitle As Label
    Friend WithEvents Label47 As Label
    Friend WithEvents Label46 As Label
    Friend WithEvents nudMinimumNetworkSpeedForHighInK As NumericUpDown
    Friend WithEvents GroupBox19 As GroupBox
    Friend WithEvents lblHighSpeedConnection As Label
    Friend WithEvents btnDownloadOptions As Button
    Friend WithEvents Label49 As Label
    Friend WithEvents Label48 As Label
    Friend WithEvents grpPdfEditor As GroupBox
    Private WithEvents fnbPdfEditor As Aldenor.IO.FileNameBrowser
    Friend WithEvents lblRecommedPdfEditorLink As Label
    Friend WithEvents lblRecommended As Label
    Friend WithEvents lblAppDataCustomTemplates As Label
    ''' <summary>
    ''' This seventh template combo box is declared apart from the six above, so code that walks the
    ''' template boxes in a fixed order must include it explicitly.
    ''' </summary>
    Friend WithEvents cbxDsTemplateDetailsDrawing As ComboBox
    Friend WithEvents Label51 As Label
    Friend WithEvents GroupBox20 As GroupBox
    Friend WithEvents Label53 As Label
    ''' <summary>
    ''' These estimating boxes share the -1 / Nothing no-selection rule of the template combo boxes.
    ''' </summary>
    Friend WithEvents cbxEstTaskSheetRules As ComboBox
    Friend WithEvents Label52 As Label
    Friend WithEvents cbxEstTaskSheetTemplate As ComboBox
    Friend WithEvents lblReportsServiceTasks As Label
    Friend WithEvents Label55 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents Label54 As Label
    Friend WithEvents lblApplicationDataFolder As Label
    Friend WithEvents btnWptCleanTempFiles As Button
    Friend WithEvents chkDsCleanDocumentStencilOnSave As CheckBox
    ''' <summary>
    ''' This page uses the prefix tp rather than tbp, so searching the form for tbp misses it.
    ''' </summary>
    Friend WithEvents tpImportExport As TabPage
    Friend WithEvents GroupBox21 As GroupBox
    Friend WithEvents btnExportOptions As Button
    Friend WithEvents btnImportOptions As Button
    Friend WithEvents btnLoadOfficeDefaults As Button
    Friend WithEvents Label56 As Label
    Friend WithEvents Label58 As Label
    Friend WithEvents Label57 As Label
    Friend WithEvents chkDsDontLoadDefaultShapeMenu As CheckBox
    Friend WithEvents chkDsDontLoadEnterpriseShapeMenu As CheckBox
    Friend WithEvents chkDsDontOverrideShapeDescriptions As CheckBox
    Friend WithEvents chkPdfSearchCustomFirst As CheckBox
    Friend WithEvents GroupBox22 As GroupBox
    Friend WithEvents chkDsAutoUpdatesPanels As CheckBox
    Friend WithEvents chkDsAutoUpdatesAutoInsert As CheckBox
    Friend WithEvents chkDsAutoUpdatesBomShapes As CheckBox
    Friend WithEvents chkDsAutoUpdatesUpgradeShapes As CheckBox
    Friend WithEvents GroupBox23 As GroupBox
    Friend WithEvents chkDsAutoUpdatesScheduleShapes As CheckBox
    ''' <summary>
    ''' This button is a separate control from btnRecoverFileInfo, so moving or disposing one has no
    ''' effect on the other.
    ''' </summary>
    Friend WithEvents btnRecoverFileInfo2 As Button
    ''' <summary>
    ''' Clicks raise the event on the UI thread. Work done directly in the handler blocks the form
    ''' until it ends, including any updates to pbStatusCollectServerFiles.
    ''' </summary>
    Friend WithEvents btnCopyLocalFilesToServer As Button

    ''' <summary>
    ''' Holds Nothing until code assigns it, since no initial value is given here.
    ''' </summary>
    Private mvarLocalProjectPath As String
    ''' <summary>
    ''' Both arrays are Nothing until assigned, so reading or iterating them before they are filled
    ''' raises NullReferenceException.
    ''' </summary>
    Private DsTemplatesComboboxes() As ComboBox
    ''' <summary>
    ''' Nothing in these declarations ties this array's length to DsTemplatesComboboxes. Code that
    ''' pairs the two by index must keep them the same length, or it raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private DsTemplateFileTypes() As VeltaLiaTemplateFileType

End Class
