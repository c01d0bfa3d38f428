<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmValveSizer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmValveSizer))
        Me.lblProjectReference = New System.Windows.Forms.Label
        Me.txtProjectReference = New System.Windows.Forms.TextBox
        Me.txtProjectName = New System.Windows.Forms.TextBox
        Me.lblProjectName = New System.Windows.Forms.Label
        Me.txtProjectCreatedBy = New System.Windows.Forms.TextBox
        Me.lblProjectCreatedBy = New System.Windows.Forms.Label
        Me.btnClearForm = New System.Windows.Forms.Button()
        Me.DalvirixDataGridViewColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DalvirixDataGridViewColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DalvirixDataGridViewColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DalvirixDataGridViewColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DalvirixDataGridViewColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DalvirixDataGridViewColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DalvirixDataGridViewColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DalvirixDataGridViewColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mnuStripParent = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExportToExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileDownloadPdfs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFilePrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilePrintAllPdfs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExtras = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExtrasCalculationUnits = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExtrasLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExtrasOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCustomer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCustomerInformation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpEuSelectProManual = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpInstructions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpTerminology = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpFirstSeperator = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelpSpringNomenclature = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpNonSpringNomenclature = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpValveSizingRules = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpSecondSeperator = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeveloper = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPartsWaterAssembly = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPartsDamperActuator = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPartsDamperActuatorRetrofit = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlPartSelection = New System.Windows.Forms.Panel()
        Me.uctDalvirixSchedule = New Aldenor.Dalvirix.uctDalvirixSchedule()
        Me.mnuStripParent.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblProjectReference
        '
        Me.lblProjectReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjectReference.Location = New System.Drawing.Point(10, 30)
        Me.lblProjectReference.Name = "lblProjectReference"
        Me.lblProjectReference.Size = New System.Drawing.Size(152, 16)
        Me.lblProjectReference.TabIndex = 0
        Me.lblProjectReference.Text = "Project Reference:"
        Me.lblProjectReference.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtProjectReference
        '
        Me.txtProjectReference.Location = New System.Drawing.Point(168, 29)
        Me.txtProjectReference.Name = "txtProjectReference"
        Me.txtProjectReference.Size = New System.Drawing.Size(132, 20)
        Me.txtProjectReference.TabIndex = 1
        '
        'txtProjectName
        '
        Me.txtProjectName.Location = New System.Drawing.Point(450, 29)
        Me.txtProjectName.Name = "txtProjectName"
        Me.txtProjectName.Size = New System.Drawing.Size(132, 20)
        Me.txtProjectName.TabIndex = 3
        '
        'lblProjectName
        '
        Me.lblProjectName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjectName.Location = New System.Drawing.Point(313, 29)
        Me.lblProjectName.Name = "lblProjectName"
        Me.lblProjectName.Size = New System.Drawing.Size(131, 16)
        Me.lblProjectName.TabIndex = 2
        Me.lblProjectName.Text = "Project Name:"
        Me.lblProjectName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtProjectCreatedBy
        '
        Me.txtProjectCreatedBy.Location = New System.Drawing.Point(717, 29)
        Me.txtProjectCreatedBy.Name = "txtProjectCreatedBy"
        Me.txtProjectCreatedBy.Size = New System.Drawing.Size(132, 20)
        Me.txtProjectCreatedBy.TabIndex = 5
        '
        'lblProjectCreatedBy
        '
        Me.lblProjectCreatedBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjectCreatedBy.Location = New System.Drawing.Point(596, 30)
        Me.lblProjectCreatedBy.Name = "lblProjectCreatedBy"
        Me.lblProjectCreatedBy.Size = New System.Drawing.Size(115, 16)
        Me.lblProjectCreatedBy.TabIndex = 4
        Me.lblProjectCreatedBy.Text = "Created By:"
        Me.lblProjectCreatedBy.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnClearForm
        '
        Me.btnClearForm.Location = New System.Drawing.Point(897, 30)
        Me.btnClearForm.Name = "btnClearForm"
        Me.btnClearForm.Size = New System.Drawing.Size(105, 23)
        Me.btnClearForm.TabIndex = 15
        Me.btnClearForm.Text = "Clear Form"
        Me.btnClearForm.UseVisualStyleBackColor = True
        '
        'DalvirixDataGridViewColumn1
        '
        Me.DalvirixDataGridViewColumn1.DataPropertyName = "MfgPartNumber"
        Me.DalvirixDataGridViewColumn1.HeaderText = "Part Number"
        Me.DalvirixDataGridViewColumn1.Name = "DalvirixDataGridViewColumn1"
        Me.DalvirixDataGridViewColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DalvirixDataGridViewColumn1.Width = 72
        '
        'DalvirixDataGridViewColumn2
        '
        Me.DalvirixDataGridViewColumn2.DataPropertyName = "ValveBodyStyleText"
        Me.DalvirixDataGridViewColumn2.HeaderText = "Valve Type"
        Me.DalvirixDataGridViewColumn2.Name = "DalvirixDataGridViewColumn2"
        Me.DalvirixDataGridViewColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DalvirixDataGridViewColumn2.Width = 67
        '
        'DalvirixDataGridViewColumn3
        '
        Me.DalvirixDataGridViewColumn3.DataPropertyName = "ValvePatternText"
        Me.DalvirixDataGridViewColumn3.HeaderText = "Pattern"
        Me.DalvirixDataGridViewColumn3.Name = "DalvirixDataGridViewColumn3"
        Me.DalvirixDataGridViewColumn3.Width = 47
        '
        'DalvirixDataGridViewColumn4
        '
        Me.DalvirixDataGridViewColumn4.DataPropertyName = "ValveBodyRatingText"
        Me.DalvirixDataGridViewColumn4.HeaderText = "PN / Ps"
        Me.DalvirixDataGridViewColumn4.Name = "DalvirixDataGridViewColumn4"
        Me.DalvirixDataGridViewColumn4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DalvirixDataGridViewColumn4.Width = 51
        '
        'DalvirixDataGridViewColumn5
        '
        Me.DalvirixDataGridViewColumn5.DataPropertyName = "ValveMaxTempText"
        Me.DalvirixDataGridViewColumn5.HeaderText = "MaxTemp"
        Me.DalvirixDataGridViewColumn5.Name = "DalvirixDataGridViewColumn5"
        Me.DalvirixDataGridViewColumn5.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DalvirixDataGridViewColumn5.Width = 60
        '
        'DalvirixDataGridViewColumn6
        '
        Me.DalvirixDataGridViewColumn6.DataPropertyName = "ValveBodyTrimText"
        Me.DalvirixDataGridViewColumn6.HeaderText = "Trim"
        Me.DalvirixDataGridViewColumn6.Name = "DalvirixDataGridViewColumn6"
        Me.DalvirixDataGridViewColumn6.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DalvirixDataGridViewColumn6.Width = 33
        '
        'DalvirixDataGridViewColumn7
        '
        Me.DalvirixDataGridViewColumn7.DataPropertyName = "ValveCvRating"
        Me.DalvirixDataGridViewColumn7.HeaderText = "Cv"
        Me.DalvirixDataGridViewColumn7.MinimumWidth = 40
        Me.DalvirixDataGridViewColumn7.Name = "DalvirixDataGridViewColumn7"
        Me.DalvirixDataGridViewColumn7.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DalvirixDataGridViewColumn7.Width = 40
        '
        'DalvirixDataGridViewColumn8
        '
        Me.DalvirixDataGridViewColumn8.DataPropertyName = "ValveBodySizeText"
        Me.DalvirixDataGridViewColumn8.HeaderText = "Body Size"
        Me.DalvirixDataGridViewColumn8.MinimumWidth = 40
        Me.DalvirixDataGridViewColumn8.Name = "DalvirixDataGridViewColumn8"
        Me.DalvirixDataGridViewColumn8.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DalvirixDataGridViewColumn8.Width = 60
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "MfgPartNumber"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Part Number"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 40
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 91
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "ActuatorSignalText"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Control"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 65
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "ActuatorDatasheet"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Datasheet"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 81
        '
        'mnuStripParent
        '
        Me.mnuStripParent.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuExtras, Me.mnuCustomer, Me.mnuHelp, Me.mnuDeveloper})
        Me.mnuStripParent.Location = New System.Drawing.Point(0, 0)
        Me.mnuStripParent.Name = "mnuStripParent"
        Me.mnuStripParent.Size = New System.Drawing.Size(1018, 24)
        Me.mnuStripParent.TabIndex = 34
        Me.mnuStripParent.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.mnuFileOpen, Me.ToolStripMenuItem1, Me.mnuFileSave, Me.mnuFileSaveAs, Me.ToolStripMenuItem2, Me.mnuFileExportToExcel, Me.ToolStripMenuItem3, Me.mnuFileDownloadPdfs, Me.ToolStripSeparator2, Me.mnuFilePrint, Me.mnuFilePrintAllPdfs, Me.ToolStripMenuItem4, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(35, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Name = "mnuFileNew"
        Me.mnuFileNew.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuFileNew.Size = New System.Drawing.Size(170, 22)
        Me.mnuFileNew.Text = "&New..."
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFileOpen.Size = New System.Drawing.Size(170, 22)
        Me.mnuFileOpen.Text = "&Open..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(167, 6)
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Name = "mnuFileSave"
        Me.mnuFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuFileSave.Size = New System.Drawing.Size(170, 22)
        Me.mnuFileSave.Text = "&Save..."
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.Name = "mnuFileSaveAs"
        Me.mnuFileSaveAs.Size = New System.Drawing.Size(170, 22)
        Me.mnuFileSaveAs.Text = "Save &As..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(167, 6)
        '
        'mnuFileExportToExcel
        '
        Me.mnuFileExportToExcel.Name = "mnuFileExportToExcel"
        Me.mnuFileExportToExcel.Size = New System.Drawing.Size(170, 22)
        Me.mnuFileExportToExcel.Text = "Export to &Excel..."
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(167, 6)
        '
        'mnuFileDownloadPdfs
        '
        Me.mnuFileDownloadPdfs.Name = "mnuFileDownloadPdfs"
        Me.mnuFileDownloadPdfs.Size = New System.Drawing.Size(170, 22)
        Me.mnuFileDownloadPdfs.Text = "&Download Pdfs..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(167, 6)
        Me.ToolStripSeparator2.Visible = False
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Name = "mnuFilePrint"
        Me.mnuFilePrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuFilePrint.Size = New System.Drawing.Size(170, 22)
        Me.mnuFilePrint.Text = "&Print..."
        '
        'mnuFilePrintAllPdfs
        '
        Me.mnuFilePrintAllPdfs.Name = "mnuFilePrintAllPdfs"
        Me.mnuFilePrintAllPdfs.Size = New System.Drawing.Size(170, 22)
        Me.mnuFilePrintAllPdfs.Text = "Print All PDFs..."
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(167, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(170, 22)
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuExtras
        '
        Me.mnuExtras.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExtrasCalculationUnits, Me.mnuExtrasLanguage, Me.mnuExtrasOptions})
        Me.mnuExtras.Name = "mnuExtras"
        Me.mnuExtras.Size = New System.Drawing.Size(50, 20)
        Me.mnuExtras.Text = "&Extras"
        '
        'mnuExtrasCalculationUnits
        '
        Me.mnuExtrasCalculationUnits.Name = "mnuExtrasCalculationUnits"
        Me.mnuExtrasCalculationUnits.Size = New System.Drawing.Size(216, 22)
        Me.mnuExtrasCalculationUnits.Text = "Change Calculation &Units..."
        '
        'mnuExtrasLanguage
        '
        Me.mnuExtrasLanguage.Name = "mnuExtrasLanguage"
        Me.mnuExtrasLanguage.Size = New System.Drawing.Size(216, 22)
        Me.mnuExtrasLanguage.Text = "Change &Language..."
        '
        'mnuExtrasOptions
        '
        Me.mnuExtrasOptions.Name = "mnuExtrasOptions"
        Me.mnuExtrasOptions.Size = New System.Drawing.Size(216, 22)
        Me.mnuExtrasOptions.Text = "&Options..."
        '
        'mnuCustomer
        '
        Me.mnuCustomer.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCustomerInformation})
        Me.mnuCustomer.Name = "mnuCustomer"
        Me.mnuCustomer.Size = New System.Drawing.Size(124, 20)
        Me.mnuCustomer.Text = "Customer Information"
        '
        'mnuCustomerInformation
        '
        Me.mnuCustomerInformation.Name = "mnuCustomerInformation"
        Me.mnuCustomerInformation.Size = New System.Drawing.Size(223, 22)
        Me.mnuCustomerInformation.Text = "Edit Customer Information..."
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpEuSelectProManual, Me.mnuHelpInstructions, Me.mnuHelpTerminology, Me.mnuHelpFirstSeperator, Me.mnuHelpSpringNomenclature, Me.mnuHelpNonSpringNomenclature, Me.mnuHelpValveSizingRules, Me.mnuHelpSecondSeperator, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(40, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpEuSelectProManual
        '
        Me.mnuHelpEuSelectProManual.Name = "mnuHelpEuSelectProManual"
        Me.mnuHelpEuSelectProManual.Size = New System.Drawing.Size(255, 22)
        Me.mnuHelpEuSelectProManual.Text = "Dalvirix SelectPro Manual"
        '
        'mnuHelpInstructions
        '
        Me.mnuHelpInstructions.Name = "mnuHelpInstructions"
        Me.mnuHelpInstructions.Size = New System.Drawing.Size(255, 22)
        Me.mnuHelpInstructions.Text = "SelectPro &Instructions..."
        '
        'mnuHelpTerminology
        '
        Me.mnuHelpTerminology.Name = "mnuHelpTerminology"
        Me.mnuHelpTerminology.Size = New System.Drawing.Size(255, 22)
        Me.mnuHelpTerminology.Text = "&Terminology..."
        '
        'mnuHelpFirstSeperator
        '
        Me.mnuHelpFirstSeperator.Name = "mnuHelpFirstSeperator"
        Me.mnuHelpFirstSeperator.Size = New System.Drawing.Size(252, 6)
        '
        'mnuHelpSpringNomenclature
        '
        Me.mnuHelpSpringNomenclature.Name = "mnuHelpSpringNomenclature"
        Me.mnuHelpSpringNomenclature.Size = New System.Drawing.Size(255, 22)
        Me.mnuHelpSpringNomenclature.Text = "&Spring Return Nomenclature..."
        '
        'mnuHelpNonSpringNomenclature
        '
        Me.mnuHelpNonSpringNomenclature.Name = "mnuHelpNonSpringNomenclature"
        Me.mnuHelpNonSpringNomenclature.Size = New System.Drawing.Size(255, 22)
        Me.mnuHelpNonSpringNomenclature.Text = "&Non-Spring Return Nomenclature..."
        '
        'mnuHelpValveSizingRules
        '
        Me.mnuHelpValveSizingRules.Name = "mnuHelpValveSizingRules"
        Me.mnuHelpValveSizingRules.Size = New System.Drawing.Size(255, 22)
        Me.mnuHelpValveSizingRules.Text = "&Valve Sizing Rules..."
        '
        'mnuHelpSecondSeperator
        '
        Me.mnuHelpSecondSeperator.Name = "mnuHelpSecondSeperator"
        Me.mnuHelpSecondSeperator.Size = New System.Drawing.Size(252, 6)
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(255, 22)
        Me.mnuHelpAbout.Text = "&About..."
        '
        'mnuDeveloper
        '
        Me.mnuDeveloper.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPartsWaterAssembly, Me.mnuPartsDamperActuator, Me.mnuPartsDamperActuatorRetrofit})
        Me.mnuDeveloper.Name = "mnuDeveloper"
        Me.mnuDeveloper.Size = New System.Drawing.Size(68, 20)
        Me.mnuDeveloper.Text = "Developer"
        '
        'mnuPartsWaterAssembly
        '
        Me.mnuPartsWaterAssembly.Checked = True
        Me.mnuPartsWaterAssembly.CheckOnClick = True
        Me.mnuPartsWaterAssembly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuPartsWaterAssembly.Name = "mnuPartsWaterAssembly"
        Me.mnuPartsWaterAssembly.Size = New System.Drawing.Size(253, 22)
        Me.mnuPartsWaterAssembly.Text = "Water Assembly Selection"
        '
        'mnuPartsDamperActuator
        '
        Me.mnuPartsDamperActuator.CheckOnClick = True
        Me.mnuPartsDamperActuator.Name = "mnuPartsDamperActuator"
        Me.mnuPartsDamperActuator.Size = New System.Drawing.Size(253, 22)
        Me.mnuPartsDamperActuator.Text = "Damper Actuator Selection"
        '
        'mnuPartsDamperActuatorRetrofit
        '
        Me.mnuPartsDamperActuatorRetrofit.CheckOnClick = True
        Me.mnuPartsDamperActuatorRetrofit.Name = "mnuPartsDamperActuatorRetrofit"
        Me.mnuPartsDamperActuatorRetrofit.Size = New System.Drawing.Size(253, 22)
        Me.mnuPartsDamperActuatorRetrofit.Text = "Damper Actuator Retrofit Selection"
        '
        'pnlPartSelection
        '
        Me.pnlPartSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPartSelection.Location = New System.Drawing.Point(6, 54)
        Me.pnlPartSelection.Name = "pnlPartSelection"
        Me.pnlPartSelection.Size = New System.Drawing.Size(1012, 470)
        Me.pnlPartSelection.TabIndex = 41
        '
        'uctDalvirixSchedule
        '
        Me.uctDalvirixSchedule.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uctDalvirixSchedule.Location = New System.Drawing.Point(6, 521)
        Me.uctDalvirixSchedule.Name = "uctDalvirixSchedule"
        Me.uctDalvirixSchedule.SelectedRow = Nothing
        Me.uctDalvirixSchedule.Size = New System.Drawing.Size(1012, 197)
        Me.uctDalvirixSchedule.TabIndex = 39
        Me.uctDalvirixSchedule.ValveSizer = Nothing
        '
        'frmValveSizer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1018, 718)
        Me.Controls.Add(Me.pnlPartSelection)
        Me.Controls.Add(Me.btnClearForm)
        Me.Controls.Add(Me.uctDalvirixSchedule)
        Me.Controls.Add(Me.txtProjectCreatedBy)
        Me.Controls.Add(Me.lblProjectCreatedBy)
        Me.Controls.Add(Me.txtProjectName)
        Me.Controls.Add(Me.lblProjectName)
        Me.Controls.Add(Me.txtProjectReference)
        Me.Controls.Add(Me.lblProjectReference)
        Me.Controls.Add(Me.mnuStripParent)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1026, 752)
        Me.Name = "frmValveSizer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dalvirix SelectPro™"
        Me.mnuStripParent.ResumeLayout(False)
        Me.mnuStripParent.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProjectReference As System.Windows.Forms.Label
    Friend WithEvents txtProjectReference As System.Windows.Forms.TextBox
    Friend WithEvents txtProjectName As System.Windows.Forms.TextBox
    Friend WithEvents lblProjectName As System.Windows.Forms.Label
    Friend WithEvents txtProjectCreatedBy As System.Windows.Forms.TextBox
    Friend WithEvents lblProjectCreatedBy As System.Windows.Forms.Label
    Friend WithEvents DalvirixDataGridViewColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DalvirixDataGridViewColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DalvirixDataGridViewColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DalvirixDataGridViewColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DalvirixDataGridViewColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DalvirixDataGridViewColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DalvirixDataGridViewColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DalvirixDataGridViewColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mnuStripParent As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileExportToExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFilePrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExtras As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExtrasCalculationUnits As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExtrasLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileDownloadPdfs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents btnClearForm As System.Windows.Forms.Button
    Friend WithEvents mnuHelpInstructions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpFirstSeperator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelpSpringNomenclature As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpNonSpringNomenclature As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpSecondSeperator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelpTerminology As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpValveSizingRules As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExtrasOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents uctDalvirixSchedule As Aldenor.Dalvirix.uctDalvirixSchedule
    Friend WithEvents pnlPartSelection As System.Windows.Forms.Panel
    Friend WithEvents mnuFilePrintAllPdfs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCustomer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCustomerInformation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloper As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPartsWaterAssembly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPartsDamperActuator As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPartsDamperActuatorRetrofit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpEuSelectProManual As System.Windows.Forms.ToolStripMenuItem

End Class
