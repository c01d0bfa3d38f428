Namespace Prometheus
Partial Class VeltaLiaFormPrometheus
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCreateLaborList = New System.Windows.Forms.Button()
        Me.btnCreateDsDrawing = New System.Windows.Forms.Button()
        Me.lblPointCountNeeded = New System.Windows.Forms.Label()
        Me.btnCreatePartList = New System.Windows.Forms.Button()
        Me.btnCreateSchematic = New System.Windows.Forms.Button()
        Me.btnCreatePointList = New System.Windows.Forms.Button()
        Me.btnCreateSequenceDoc = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tbpPage1 = New System.Windows.Forms.TabPage()
        Me.btnSaveImage = New System.Windows.Forms.Button()
        Me.nudImageZoom = New System.Windows.Forms.NumericUpDown()
        Me.pbxPage1 = New System.Windows.Forms.PictureBox()
        Me.tbpPage2 = New System.Windows.Forms.TabPage()
        Me.pbxPage2 = New System.Windows.Forms.PictureBox()
        Me.tbpPoints = New System.Windows.Forms.TabPage()
        Me.grpSatellitePoints = New System.Windows.Forms.GroupBox()
        Me.panSatellitePoints = New System.Windows.Forms.Panel()
        Me.cbxSatPtsEnabledType2 = New System.Windows.Forms.ComboBox()
        Me.lblSatPtsHeading1 = New System.Windows.Forms.Label()
        Me.lblSatPtsHeading3 = New System.Windows.Forms.Label()
        Me.lblSatPtsHeading2 = New System.Windows.Forms.Label()
        Me.txtSatPtsPointDescription1 = New System.Windows.Forms.TextBox()
        Me.cbxSatPtsEnabledType1 = New System.Windows.Forms.ComboBox()
        Me.txtSatPtsPointName1 = New System.Windows.Forms.TextBox()
        Me.lblSatPtsPointName1 = New System.Windows.Forms.Label()
        Me.dgvPointList = New System.Windows.Forms.DataGridView()
        Me.tbpPartList = New System.Windows.Forms.TabPage()
        Me.lblPartListTotalTypical = New System.Windows.Forms.Label()
        Me.lblPartListTypicalOf = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnPartListDeletePart = New System.Windows.Forms.Button()
        Me.btnPartListEditPart = New System.Windows.Forms.Button()
        Me.grpPartListPartDetails = New System.Windows.Forms.GroupBox()
        Me.cbxPartListMfgPartNumber = New System.Windows.Forms.ComboBox()
        Me.btnPartListDetailsBrowse = New System.Windows.Forms.Button()
        Me.btnPartListDetailsCancel = New System.Windows.Forms.Button()
        Me.btnPartListDetailsOK = New System.Windows.Forms.Button()
        Me.chkPartListShowOnBom = New System.Windows.Forms.CheckBox()
        Me.chkPartListIsNotTypical = New System.Windows.Forms.CheckBox()
        Me.txtPartListPdfSubmittal = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtPartListVendorPrice = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtPartListMfgListPrice = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtPartListQuantity = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtPartListDescriptionShort = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtPartListMfgPartNumber = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtPartListBomTag = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnPartListAddCustomPart = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPartListTotalPrice = New System.Windows.Forms.TextBox()
        Me.txtPartListTotalPerSystem = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpRequiredParts = New System.Windows.Forms.GroupBox()
        Me.dgvPartList = New System.Windows.Forms.DataGridView()
        Me.btnPartListViewPdf = New System.Windows.Forms.Button()
        Me.tbpSequence = New System.Windows.Forms.TabPage()
        Me.lblSequenceLoading = New System.Windows.Forms.Label()
        Me.brwSequence = New System.Windows.Forms.WebBrowser()
        Me.tbpReports = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnCreateSubmittal = New System.Windows.Forms.Button()
        Me.chkSubmittalIncludeImage = New System.Windows.Forms.CheckBox()
        Me.chkSumbittalIncludePointList = New System.Windows.Forms.CheckBox()
        Me.chkSubmittalIncludePartList = New System.Windows.Forms.CheckBox()
        Me.chkSumbittalIncludeSequence = New System.Windows.Forms.CheckBox()
        Me.chkSumbittalIncludeSchematic = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tbpConfigurations = New System.Windows.Forms.TabPage()
        Me.dgvSLinks = New System.Windows.Forms.DataGridView()
        Me.dgvConfigurationPoints = New System.Windows.Forms.DataGridView()
        Me.dgvConfigurations = New System.Windows.Forms.DataGridView()
        Me.tbpSetpoints = New System.Windows.Forms.TabPage()
        Me.dgvSetpoints = New System.Windows.Forms.DataGridView()
        Me.optDrawImageNew = New System.Windows.Forms.RadioButton()
        Me.optDrawImageOld = New System.Windows.Forms.RadioButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pbStatus = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblRecalcCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblRecalc = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblRedrawError = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TabControl1.SuspendLayout()
        Me.tbpPage1.SuspendLayout()
        CType(Me.nudImageZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxPage1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpPage2.SuspendLayout()
        CType(Me.pbxPage2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpPoints.SuspendLayout()
        Me.grpSatellitePoints.SuspendLayout()
        Me.panSatellitePoints.SuspendLayout()
        CType(Me.dgvPointList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpPartList.SuspendLayout()
        Me.grpPartListPartDetails.SuspendLayout()
        Me.grpRequiredParts.SuspendLayout()
        CType(Me.dgvPartList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpSequence.SuspendLayout()
        Me.tbpReports.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tbpConfigurations.SuspendLayout()
        CType(Me.dgvSLinks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvConfigurationPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvConfigurations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpSetpoints.SuspendLayout()
        CType(Me.dgvSetpoints, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(172, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "System Type:"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(249, 11)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox1.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(200, 100)
        Me.Panel1.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.Red
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(60, 60)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'btnCreateLaborList
        '
        Me.btnCreateLaborList.Enabled = False
        Me.btnCreateLaborList.Location = New System.Drawing.Point(34, 174)
        Me.btnCreateLaborList.Name = "btnCreateLaborList"
        Me.btnCreateLaborList.Size = New System.Drawing.Size(111, 27)
        Me.btnCreateLaborList.TabIndex = 10
        Me.btnCreateLaborList.Text = "Create Labor List"
        Me.btnCreateLaborList.UseVisualStyleBackColor = True
        '
        'btnCreateDsDrawing
        '
        Me.btnCreateDsDrawing.Enabled = False
        Me.btnCreateDsDrawing.Location = New System.Drawing.Point(34, 209)
        Me.btnCreateDsDrawing.Name = "btnCreateDsDrawing"
        Me.btnCreateDsDrawing.Size = New System.Drawing.Size(111, 27)
        Me.btnCreateDsDrawing.TabIndex = 8
        Me.btnCreateDsDrawing.Text = "Create DS Drawing"
        Me.btnCreateDsDrawing.UseVisualStyleBackColor = True
        '
        'lblPointCountNeeded
        '
        Me.lblPointCountNeeded.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblPointCountNeeded.AutoSize = True
        Me.lblPointCountNeeded.Location = New System.Drawing.Point(3, 345)
        Me.lblPointCountNeeded.Name = "lblPointCountNeeded"
        Me.lblPointCountNeeded.Size = New System.Drawing.Size(107, 13)
        Me.lblPointCountNeeded.TabIndex = 7
        Me.lblPointCountNeeded.Text = "lblPointCountNeeded"
        '
        'btnCreatePartList
        '
        Me.btnCreatePartList.Enabled = False
        Me.btnCreatePartList.Location = New System.Drawing.Point(34, 141)
        Me.btnCreatePartList.Name = "btnCreatePartList"
        Me.btnCreatePartList.Size = New System.Drawing.Size(113, 27)
        Me.btnCreatePartList.TabIndex = 6
        Me.btnCreatePartList.Text = "Create Part List"
        Me.btnCreatePartList.UseVisualStyleBackColor = True
        '
        'btnCreateSchematic
        '
        Me.btnCreateSchematic.Enabled = False
        Me.btnCreateSchematic.Location = New System.Drawing.Point(34, 93)
        Me.btnCreateSchematic.Name = "btnCreateSchematic"
        Me.btnCreateSchematic.Size = New System.Drawing.Size(113, 27)
        Me.btnCreateSchematic.TabIndex = 5
        Me.btnCreateSchematic.Text = "Create Schematic"
        Me.btnCreateSchematic.UseVisualStyleBackColor = True
        '
        'btnCreatePointList
        '
        Me.btnCreatePointList.Enabled = False
        Me.btnCreatePointList.Location = New System.Drawing.Point(34, 28)
        Me.btnCreatePointList.Name = "btnCreatePointList"
        Me.btnCreatePointList.Size = New System.Drawing.Size(113, 26)
        Me.btnCreatePointList.TabIndex = 3
        Me.btnCreatePointList.Text = "Create Point List"
        Me.btnCreatePointList.UseVisualStyleBackColor = True
        '
        'btnCreateSequenceDoc
        '
        Me.btnCreateSequenceDoc.Enabled = False
        Me.btnCreateSequenceDoc.Location = New System.Drawing.Point(34, 60)
        Me.btnCreateSequenceDoc.Name = "btnCreateSequenceDoc"
        Me.btnCreateSequenceDoc.Size = New System.Drawing.Size(113, 27)
        Me.btnCreateSequenceDoc.TabIndex = 4
        Me.btnCreateSequenceDoc.Text = "Create Sequence"
        Me.btnCreateSequenceDoc.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbpPage1)
        Me.TabControl1.Controls.Add(Me.tbpPage2)
        Me.TabControl1.Controls.Add(Me.tbpPoints)
        Me.TabControl1.Controls.Add(Me.tbpPartList)
        Me.TabControl1.Controls.Add(Me.tbpSequence)
        Me.TabControl1.Controls.Add(Me.tbpReports)
        Me.TabControl1.Controls.Add(Me.tbpConfigurations)
        Me.TabControl1.Controls.Add(Me.tbpSetpoints)
        Me.TabControl1.Location = New System.Drawing.Point(0, 1)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(780, 341)
        Me.TabControl1.TabIndex = 7
        '
        'tbpPage1
        '
        Me.tbpPage1.Controls.Add(Me.btnSaveImage)
        Me.tbpPage1.Controls.Add(Me.nudImageZoom)
        Me.tbpPage1.Controls.Add(Me.pbxPage1)
        Me.tbpPage1.Location = New System.Drawing.Point(4, 22)
        Me.tbpPage1.Name = "tbpPage1"
        Me.tbpPage1.Size = New System.Drawing.Size(772, 315)
        Me.tbpPage1.TabIndex = 4
        Me.tbpPage1.Text = "Page 1"
        Me.tbpPage1.UseVisualStyleBackColor = True
        '
        'btnSaveImage
        '
        Me.btnSaveImage.Location = New System.Drawing.Point(356, 29)
        Me.btnSaveImage.Name = "btnSaveImage"
        Me.btnSaveImage.Size = New System.Drawing.Size(43, 20)
        Me.btnSaveImage.TabIndex = 2
        Me.btnSaveImage.Tag = "Predefined"
        Me.btnSaveImage.Text = "Save"
        Me.btnSaveImage.UseVisualStyleBackColor = True
        '
        'nudImageZoom
        '
        Me.nudImageZoom.Location = New System.Drawing.Point(356, 3)
        Me.nudImageZoom.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.nudImageZoom.Name = "nudImageZoom"
        Me.nudImageZoom.Size = New System.Drawing.Size(43, 20)
        Me.nudImageZoom.TabIndex = 1
        Me.nudImageZoom.Tag = "Predefined"
        Me.nudImageZoom.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'pbxPage1
        '
        Me.pbxPage1.Location = New System.Drawing.Point(405, 3)
        Me.pbxPage1.Name = "pbxPage1"
        Me.pbxPage1.Size = New System.Drawing.Size(630, 270)
        Me.pbxPage1.TabIndex = 0
        Me.pbxPage1.TabStop = False
        Me.pbxPage1.Tag = "Predefined"
        '
        'tbpPage2
        '
        Me.tbpPage2.Controls.Add(Me.pbxPage2)
        Me.tbpPage2.Location = New System.Drawing.Point(4, 22)
        Me.tbpPage2.Name = "tbpPage2"
        Me.tbpPage2.Size = New System.Drawing.Size(772, 315)
        Me.tbpPage2.TabIndex = 5
        Me.tbpPage2.Text = "Page 2"
        Me.tbpPage2.UseVisualStyleBackColor = True
        '
        'pbxPage2
        '
        Me.pbxPage2.Location = New System.Drawing.Point(405, 15)
        Me.pbxPage2.Name = "pbxPage2"
        Me.pbxPage2.Size = New System.Drawing.Size(630, 270)
        Me.pbxPage2.TabIndex = 1
        Me.pbxPage2.TabStop = False
        Me.pbxPage2.Tag = "Predefined"
        '
        'tbpPoints
        '
        Me.tbpPoints.Controls.Add(Me.grpSatellitePoints)
        Me.tbpPoints.Controls.Add(Me.dgvPointList)
        Me.tbpPoints.Location = New System.Drawing.Point(4, 22)
        Me.tbpPoints.Name = "tbpPoints"
        Me.tbpPoints.Size = New System.Drawing.Size(772, 315)
        Me.tbpPoints.TabIndex = 3
        Me.tbpPoints.Text = "Points"
        Me.tbpPoints.UseVisualStyleBackColor = True
        '
        'grpSatellitePoints
        '
        Me.grpSatellitePoints.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSatellitePoints.Controls.Add(Me.panSatellitePoints)
        Me.grpSatellitePoints.Location = New System.Drawing.Point(498, 17)
        Me.grpSatellitePoints.Name = "grpSatellitePoints"
        Me.grpSatellitePoints.Size = New System.Drawing.Size(190, 239)
        Me.grpSatellitePoints.TabIndex = 1
        Me.grpSatellitePoints.TabStop = False
        Me.grpSatellitePoints.Text = "Satellite Points"
        '
        'panSatellitePoints
        '
        Me.panSatellitePoints.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panSatellitePoints.Controls.Add(Me.cbxSatPtsEnabledType2)
        Me.panSatellitePoints.Controls.Add(Me.lblSatPtsHeading1)
        Me.panSatellitePoints.Controls.Add(Me.lblSatPtsHeading3)
        Me.panSatellitePoints.Controls.Add(Me.lblSatPtsHeading2)
        Me.panSatellitePoints.Controls.Add(Me.txtSatPtsPointDescription1)
        Me.panSatellitePoints.Controls.Add(Me.cbxSatPtsEnabledType1)
        Me.panSatellitePoints.Controls.Add(Me.txtSatPtsPointName1)
        Me.panSatellitePoints.Controls.Add(Me.lblSatPtsPointName1)
        Me.panSatellitePoints.Location = New System.Drawing.Point(6, 19)
        Me.panSatellitePoints.Name = "panSatellitePoints"
        Me.panSatellitePoints.Size = New System.Drawing.Size(174, 214)
        Me.panSatellitePoints.TabIndex = 3
        '
        'cbxSatPtsEnabledType2
        '
        Me.cbxSatPtsEnabledType2.FormattingEnabled = True
        Me.cbxSatPtsEnabledType2.Location = New System.Drawing.Point(40, 55)
        Me.cbxSatPtsEnabledType2.Name = "cbxSatPtsEnabledType2"
        Me.cbxSatPtsEnabledType2.Size = New System.Drawing.Size(117, 21)
        Me.cbxSatPtsEnabledType2.TabIndex = 8
        Me.cbxSatPtsEnabledType2.Text = "AI - 10K Analog"
        '
        'lblSatPtsHeading1
        '
        Me.lblSatPtsHeading1.AutoSize = True
        Me.lblSatPtsHeading1.Location = New System.Drawing.Point(37, 13)
        Me.lblSatPtsHeading1.Name = "lblSatPtsHeading1"
        Me.lblSatPtsHeading1.Size = New System.Drawing.Size(81, 13)
        Me.lblSatPtsHeading1.TabIndex = 6
        Me.lblSatPtsHeading1.Text = "Enabled / Type"
        Me.lblSatPtsHeading1.Visible = False
        '
        'lblSatPtsHeading3
        '
        Me.lblSatPtsHeading3.AutoSize = True
        Me.lblSatPtsHeading3.Location = New System.Drawing.Point(236, 13)
        Me.lblSatPtsHeading3.Name = "lblSatPtsHeading3"
        Me.lblSatPtsHeading3.Size = New System.Drawing.Size(60, 13)
        Me.lblSatPtsHeading3.TabIndex = 5
        Me.lblSatPtsHeading3.Text = "Description"
        Me.lblSatPtsHeading3.Visible = False
        '
        'lblSatPtsHeading2
        '
        Me.lblSatPtsHeading2.AutoSize = True
        Me.lblSatPtsHeading2.Location = New System.Drawing.Point(160, 13)
        Me.lblSatPtsHeading2.Name = "lblSatPtsHeading2"
        Me.lblSatPtsHeading2.Size = New System.Drawing.Size(62, 13)
        Me.lblSatPtsHeading2.TabIndex = 4
        Me.lblSatPtsHeading2.Text = "Point Name"
        Me.lblSatPtsHeading2.Visible = False
        '
        'txtSatPtsPointDescription1
        '
        Me.txtSatPtsPointDescription1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSatPtsPointDescription1.Location = New System.Drawing.Point(239, 29)
        Me.txtSatPtsPointDescription1.Name = "txtSatPtsPointDescription1"
        Me.txtSatPtsPointDescription1.Size = New System.Drawing.Size(0, 20)
        Me.txtSatPtsPointDescription1.TabIndex = 3
        Me.txtSatPtsPointDescription1.Text = "SatPtUI3"
        '
        'cbxSatPtsEnabledType1
        '
        Me.cbxSatPtsEnabledType1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSatPtsEnabledType1.FormattingEnabled = True
        Me.cbxSatPtsEnabledType1.Location = New System.Drawing.Point(40, 29)
        Me.cbxSatPtsEnabledType1.Name = "cbxSatPtsEnabledType1"
        Me.cbxSatPtsEnabledType1.Size = New System.Drawing.Size(117, 21)
        Me.cbxSatPtsEnabledType1.TabIndex = 1
        '
        'txtSatPtsPointName1
        '
        Me.txtSatPtsPointName1.Location = New System.Drawing.Point(163, 29)
        Me.txtSatPtsPointName1.Name = "txtSatPtsPointName1"
        Me.txtSatPtsPointName1.Size = New System.Drawing.Size(70, 20)
        Me.txtSatPtsPointName1.TabIndex = 2
        Me.txtSatPtsPointName1.Text = "SatPtUI3"
        '
        'lblSatPtsPointName1
        '
        Me.lblSatPtsPointName1.Location = New System.Drawing.Point(3, 33)
        Me.lblSatPtsPointName1.Name = "lblSatPtsPointName1"
        Me.lblSatPtsPointName1.Size = New System.Drawing.Size(30, 13)
        Me.lblSatPtsPointName1.TabIndex = 0
        Me.lblSatPtsPointName1.Text = "UI1"
        Me.lblSatPtsPointName1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dgvPointList
        '
        Me.dgvPointList.AllowUserToAddRows = False
        Me.dgvPointList.AllowUserToDeleteRows = False
        Me.dgvPointList.AllowUserToResizeRows = False
        Me.dgvPointList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvPointList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvPointList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPointList.Location = New System.Drawing.Point(14, 17)
        Me.dgvPointList.MultiSelect = False
        Me.dgvPointList.Name = "dgvPointList"
        Me.dgvPointList.ReadOnly = True
        Me.dgvPointList.RowHeadersVisible = False
        Me.dgvPointList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPointList.Size = New System.Drawing.Size(478, 239)
        Me.dgvPointList.TabIndex = 0
        '
        'tbpPartList
        '
        Me.tbpPartList.Controls.Add(Me.lblPartListTotalTypical)
        Me.tbpPartList.Controls.Add(Me.lblPartListTypicalOf)
        Me.tbpPartList.Controls.Add(Me.Label11)
        Me.tbpPartList.Controls.Add(Me.btnPartListDeletePart)
        Me.tbpPartList.Controls.Add(Me.btnPartListEditPart)
        Me.tbpPartList.Controls.Add(Me.grpPartListPartDetails)
        Me.tbpPartList.Controls.Add(Me.btnPartListAddCustomPart)
        Me.tbpPartList.Controls.Add(Me.Label3)
        Me.tbpPartList.Controls.Add(Me.txtPartListTotalPrice)
        Me.tbpPartList.Controls.Add(Me.txtPartListTotalPerSystem)
        Me.tbpPartList.Controls.Add(Me.Label1)
        Me.tbpPartList.Controls.Add(Me.grpRequiredParts)
        Me.tbpPartList.Controls.Add(Me.btnPartListViewPdf)
        Me.tbpPartList.Location = New System.Drawing.Point(4, 22)
        Me.tbpPartList.Name = "tbpPartList"
        Me.tbpPartList.Size = New System.Drawing.Size(772, 315)
        Me.tbpPartList.TabIndex = 1
        Me.tbpPartList.Text = "Part List"
        Me.tbpPartList.UseVisualStyleBackColor = True
        '
        'lblPartListTotalTypical
        '
        Me.lblPartListTotalTypical.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPartListTotalTypical.Location = New System.Drawing.Point(620, 141)
        Me.lblPartListTotalTypical.Name = "lblPartListTotalTypical"
        Me.lblPartListTotalTypical.Size = New System.Drawing.Size(143, 13)
        Me.lblPartListTotalTypical.TabIndex = 14
        Me.lblPartListTotalTypical.Text = "($0 Not Typical)"
        Me.lblPartListTotalTypical.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPartListTypicalOf
        '
        Me.lblPartListTypicalOf.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPartListTypicalOf.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPartListTypicalOf.Location = New System.Drawing.Point(670, 172)
        Me.lblPartListTypicalOf.Name = "lblPartListTypicalOf"
        Me.lblPartListTypicalOf.Size = New System.Drawing.Size(38, 19)
        Me.lblPartListTypicalOf.TabIndex = 13
        Me.lblPartListTypicalOf.Text = "1"
        Me.lblPartListTypicalOf.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(606, 175)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(58, 13)
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "Typical Of:"
        '
        'btnPartListDeletePart
        '
        Me.btnPartListDeletePart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPartListDeletePart.Enabled = False
        Me.btnPartListDeletePart.Location = New System.Drawing.Point(168, 118)
        Me.btnPartListDeletePart.Name = "btnPartListDeletePart"
        Me.btnPartListDeletePart.Size = New System.Drawing.Size(75, 23)
        Me.btnPartListDeletePart.TabIndex = 11
        Me.btnPartListDeletePart.Text = "Delete Part"
        Me.btnPartListDeletePart.UseVisualStyleBackColor = True
        '
        'btnPartListEditPart
        '
        Me.btnPartListEditPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPartListEditPart.Enabled = False
        Me.btnPartListEditPart.Location = New System.Drawing.Point(89, 118)
        Me.btnPartListEditPart.Name = "btnPartListEditPart"
        Me.btnPartListEditPart.Size = New System.Drawing.Size(75, 23)
        Me.btnPartListEditPart.TabIndex = 10
        Me.btnPartListEditPart.Text = "Edit Part"
        Me.btnPartListEditPart.UseVisualStyleBackColor = True
        '
        'grpPartListPartDetails
        '
        Me.grpPartListPartDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpPartListPartDetails.Controls.Add(Me.cbxPartListMfgPartNumber)
        Me.grpPartListPartDetails.Controls.Add(Me.btnPartListDetailsBrowse)
        Me.grpPartListPartDetails.Controls.Add(Me.btnPartListDetailsCancel)
        Me.grpPartListPartDetails.Controls.Add(Me.btnPartListDetailsOK)
        Me.grpPartListPartDetails.Controls.Add(Me.chkPartListShowOnBom)
        Me.grpPartListPartDetails.Controls.Add(Me.chkPartListIsNotTypical)
        Me.grpPartListPartDetails.Controls.Add(Me.txtPartListPdfSubmittal)
        Me.grpPartListPartDetails.Controls.Add(Me.Label10)
        Me.grpPartListPartDetails.Controls.Add(Me.txtPartListVendorPrice)
        Me.grpPartListPartDetails.Controls.Add(Me.Label9)
        Me.grpPartListPartDetails.Controls.Add(Me.txtPartListMfgListPrice)
        Me.grpPartListPartDetails.Controls.Add(Me.Label8)
        Me.grpPartListPartDetails.Controls.Add(Me.txtPartListQuantity)
        Me.grpPartListPartDetails.Controls.Add(Me.Label7)
        Me.grpPartListPartDetails.Controls.Add(Me.txtPartListDescriptionShort)
        Me.grpPartListPartDetails.Controls.Add(Me.Label6)
        Me.grpPartListPartDetails.Controls.Add(Me.txtPartListMfgPartNumber)
        Me.grpPartListPartDetails.Controls.Add(Me.Label5)
        Me.grpPartListPartDetails.Controls.Add(Me.txtPartListBomTag)
        Me.grpPartListPartDetails.Controls.Add(Me.Label4)
        Me.grpPartListPartDetails.Enabled = False
        Me.grpPartListPartDetails.Location = New System.Drawing.Point(8, 156)
        Me.grpPartListPartDetails.Name = "grpPartListPartDetails"
        Me.grpPartListPartDetails.Size = New System.Drawing.Size(588, 127)
        Me.grpPartListPartDetails.TabIndex = 9
        Me.grpPartListPartDetails.TabStop = False
        Me.grpPartListPartDetails.Text = "Part Details"
        '
        'cbxPartListMfgPartNumber
        '
        Me.cbxPartListMfgPartNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPartListMfgPartNumber.FormattingEnabled = True
        Me.cbxPartListMfgPartNumber.Location = New System.Drawing.Point(319, 100)
        Me.cbxPartListMfgPartNumber.Name = "cbxPartListMfgPartNumber"
        Me.cbxPartListMfgPartNumber.Size = New System.Drawing.Size(141, 21)
        Me.cbxPartListMfgPartNumber.TabIndex = 19
        Me.cbxPartListMfgPartNumber.Visible = False
        '
        'btnPartListDetailsBrowse
        '
        Me.btnPartListDetailsBrowse.Location = New System.Drawing.Point(504, 98)
        Me.btnPartListDetailsBrowse.Name = "btnPartListDetailsBrowse"
        Me.btnPartListDetailsBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnPartListDetailsBrowse.TabIndex = 18
        Me.btnPartListDetailsBrowse.Text = "Browse..."
        Me.btnPartListDetailsBrowse.UseVisualStyleBackColor = True
        '
        'btnPartListDetailsCancel
        '
        Me.btnPartListDetailsCancel.Location = New System.Drawing.Point(504, 45)
        Me.btnPartListDetailsCancel.Name = "btnPartListDetailsCancel"
        Me.btnPartListDetailsCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnPartListDetailsCancel.TabIndex = 17
        Me.btnPartListDetailsCancel.Text = "Cancel"
        Me.btnPartListDetailsCancel.UseVisualStyleBackColor = True
        '
        'btnPartListDetailsOK
        '
        Me.btnPartListDetailsOK.Location = New System.Drawing.Point(504, 16)
        Me.btnPartListDetailsOK.Name = "btnPartListDetailsOK"
        Me.btnPartListDetailsOK.Size = New System.Drawing.Size(75, 23)
        Me.btnPartListDetailsOK.TabIndex = 16
        Me.btnPartListDetailsOK.Text = "Update"
        Me.btnPartListDetailsOK.UseVisualStyleBackColor = True
        '
        'chkPartListShowOnBom
        '
        Me.chkPartListShowOnBom.AutoSize = True
        Me.chkPartListShowOnBom.Location = New System.Drawing.Point(186, 21)
        Me.chkPartListShowOnBom.Name = "chkPartListShowOnBom"
        Me.chkPartListShowOnBom.Size = New System.Drawing.Size(97, 17)
        Me.chkPartListShowOnBom.TabIndex = 15
        Me.chkPartListShowOnBom.Text = "Show On BOM"
        Me.chkPartListShowOnBom.UseVisualStyleBackColor = True
        '
        'chkPartListIsNotTypical
        '
        Me.chkPartListIsNotTypical.AutoSize = True
        Me.chkPartListIsNotTypical.Location = New System.Drawing.Point(145, 74)
        Me.chkPartListIsNotTypical.Name = "chkPartListIsNotTypical"
        Me.chkPartListIsNotTypical.Size = New System.Drawing.Size(91, 17)
        Me.chkPartListIsNotTypical.TabIndex = 14
        Me.chkPartListIsNotTypical.Text = "Is Not Typical"
        Me.chkPartListIsNotTypical.UseVisualStyleBackColor = True
        '
        'txtPartListPdfSubmittal
        '
        Me.txtPartListPdfSubmittal.Location = New System.Drawing.Point(377, 71)
        Me.txtPartListPdfSubmittal.Name = "txtPartListPdfSubmittal"
        Me.txtPartListPdfSubmittal.Size = New System.Drawing.Size(116, 20)
        Me.txtPartListPdfSubmittal.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(340, 74)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(31, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "PDF:"
        '
        'txtPartListVendorPrice
        '
        Me.txtPartListVendorPrice.Location = New System.Drawing.Point(377, 45)
        Me.txtPartListVendorPrice.Name = "txtPartListVendorPrice"
        Me.txtPartListVendorPrice.Size = New System.Drawing.Size(83, 20)
        Me.txtPartListVendorPrice.TabIndex = 11
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(300, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(71, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Vendor Price:"
        '
        'txtPartListMfgListPrice
        '
        Me.txtPartListMfgListPrice.Location = New System.Drawing.Point(377, 19)
        Me.txtPartListMfgListPrice.Name = "txtPartListMfgListPrice"
        Me.txtPartListMfgListPrice.Size = New System.Drawing.Size(83, 20)
        Me.txtPartListMfgListPrice.TabIndex = 9
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(297, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(74, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Mfg List Price:"
        '
        'txtPartListQuantity
        '
        Me.txtPartListQuantity.Location = New System.Drawing.Point(80, 71)
        Me.txtPartListQuantity.Name = "txtPartListQuantity"
        Me.txtPartListQuantity.Size = New System.Drawing.Size(57, 20)
        Me.txtPartListQuantity.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(25, 74)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Quantity:"
        '
        'txtPartListDescriptionShort
        '
        Me.txtPartListDescriptionShort.Location = New System.Drawing.Point(80, 97)
        Me.txtPartListDescriptionShort.MaxLength = 30
        Me.txtPartListDescriptionShort.Name = "txtPartListDescriptionShort"
        Me.txtPartListDescriptionShort.Size = New System.Drawing.Size(197, 20)
        Me.txtPartListDescriptionShort.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 100)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(63, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Description:"
        '
        'txtPartListMfgPartNumber
        '
        Me.txtPartListMfgPartNumber.Location = New System.Drawing.Point(80, 45)
        Me.txtPartListMfgPartNumber.Name = "txtPartListMfgPartNumber"
        Me.txtPartListMfgPartNumber.Size = New System.Drawing.Size(125, 20)
        Me.txtPartListMfgPartNumber.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Part Number:"
        '
        'txtPartListBomTag
        '
        Me.txtPartListBomTag.Location = New System.Drawing.Point(80, 19)
        Me.txtPartListBomTag.Name = "txtPartListBomTag"
        Me.txtPartListBomTag.Size = New System.Drawing.Size(100, 20)
        Me.txtPartListBomTag.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(18, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "BOM Tag:"
        '
        'btnPartListAddCustomPart
        '
        Me.btnPartListAddCustomPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPartListAddCustomPart.Location = New System.Drawing.Point(249, 118)
        Me.btnPartListAddCustomPart.Name = "btnPartListAddCustomPart"
        Me.btnPartListAddCustomPart.Size = New System.Drawing.Size(98, 23)
        Me.btnPartListAddCustomPart.TabIndex = 8
        Me.btnPartListAddCustomPart.Text = "Add Custom Part"
        Me.btnPartListAddCustomPart.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(630, 200)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Total:"
        '
        'txtPartListTotalPrice
        '
        Me.txtPartListTotalPrice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartListTotalPrice.Location = New System.Drawing.Point(670, 197)
        Me.txtPartListTotalPrice.Name = "txtPartListTotalPrice"
        Me.txtPartListTotalPrice.ReadOnly = True
        Me.txtPartListTotalPrice.Size = New System.Drawing.Size(93, 20)
        Me.txtPartListTotalPrice.TabIndex = 6
        '
        'txtPartListTotalPerSystem
        '
        Me.txtPartListTotalPerSystem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartListTotalPerSystem.Location = New System.Drawing.Point(670, 118)
        Me.txtPartListTotalPerSystem.Name = "txtPartListTotalPerSystem"
        Me.txtPartListTotalPerSystem.ReadOnly = True
        Me.txtPartListTotalPerSystem.Size = New System.Drawing.Size(93, 20)
        Me.txtPartListTotalPerSystem.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(575, 121)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Total per System:"
        '
        'grpRequiredParts
        '
        Me.grpRequiredParts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpRequiredParts.Controls.Add(Me.dgvPartList)
        Me.grpRequiredParts.Location = New System.Drawing.Point(8, 12)
        Me.grpRequiredParts.Name = "grpRequiredParts"
        Me.grpRequiredParts.Size = New System.Drawing.Size(755, 100)
        Me.grpRequiredParts.TabIndex = 3
        Me.grpRequiredParts.TabStop = False
        Me.grpRequiredParts.Text = "Part List"
        '
        'dgvPartList
        '
        Me.dgvPartList.AllowUserToAddRows = False
        Me.dgvPartList.AllowUserToDeleteRows = False
        Me.dgvPartList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPartList.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvPartList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPartList.Location = New System.Drawing.Point(6, 19)
        Me.dgvPartList.Name = "dgvPartList"
        Me.dgvPartList.ReadOnly = True
        Me.dgvPartList.RowHeadersVisible = False
        Me.dgvPartList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPartList.Size = New System.Drawing.Size(743, 75)
        Me.dgvPartList.TabIndex = 0
        '
        'btnPartListViewPdf
        '
        Me.btnPartListViewPdf.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPartListViewPdf.Enabled = False
        Me.btnPartListViewPdf.Location = New System.Drawing.Point(8, 118)
        Me.btnPartListViewPdf.Name = "btnPartListViewPdf"
        Me.btnPartListViewPdf.Size = New System.Drawing.Size(75, 23)
        Me.btnPartListViewPdf.TabIndex = 2
        Me.btnPartListViewPdf.Text = "View PDF"
        Me.btnPartListViewPdf.UseVisualStyleBackColor = True
        '
        'tbpSequence
        '
        Me.tbpSequence.BackColor = System.Drawing.Color.White
        Me.tbpSequence.Controls.Add(Me.lblSequenceLoading)
        Me.tbpSequence.Controls.Add(Me.brwSequence)
        Me.tbpSequence.Location = New System.Drawing.Point(4, 22)
        Me.tbpSequence.Name = "tbpSequence"
        Me.tbpSequence.Size = New System.Drawing.Size(772, 315)
        Me.tbpSequence.TabIndex = 7
        Me.tbpSequence.Text = "Sequence"
        Me.tbpSequence.UseVisualStyleBackColor = True
        '
        'lblSequenceLoading
        '
        Me.lblSequenceLoading.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblSequenceLoading.AutoSize = True
        Me.lblSequenceLoading.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSequenceLoading.Location = New System.Drawing.Point(356, 150)
        Me.lblSequenceLoading.Name = "lblSequenceLoading"
        Me.lblSequenceLoading.Size = New System.Drawing.Size(88, 20)
        Me.lblSequenceLoading.TabIndex = 1
        Me.lblSequenceLoading.Text = "Loading..."
        Me.lblSequenceLoading.Visible = False
        '
        'brwSequence
        '
        Me.brwSequence.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.brwSequence.Location = New System.Drawing.Point(6, 16)
        Me.brwSequence.MinimumSize = New System.Drawing.Size(20, 20)
        Me.brwSequence.Name = "brwSequence"
        Me.brwSequence.Size = New System.Drawing.Size(784, 291)
        Me.brwSequence.TabIndex = 0
        Me.brwSequence.WebBrowserShortcutsEnabled = False
        '
        'tbpReports
        '
        Me.tbpReports.Controls.Add(Me.GroupBox2)
        Me.tbpReports.Controls.Add(Me.GroupBox1)
        Me.tbpReports.Location = New System.Drawing.Point(4, 22)
        Me.tbpReports.Name = "tbpReports"
        Me.tbpReports.Size = New System.Drawing.Size(772, 315)
        Me.tbpReports.TabIndex = 8
        Me.tbpReports.Text = "Reports"
        Me.tbpReports.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnCreateSubmittal)
        Me.GroupBox2.Controls.Add(Me.chkSubmittalIncludeImage)
        Me.GroupBox2.Controls.Add(Me.chkSumbittalIncludePointList)
        Me.GroupBox2.Controls.Add(Me.chkSubmittalIncludePartList)
        Me.GroupBox2.Controls.Add(Me.chkSumbittalIncludeSequence)
        Me.GroupBox2.Controls.Add(Me.chkSumbittalIncludeSchematic)
        Me.GroupBox2.Enabled = False
        Me.GroupBox2.Location = New System.Drawing.Point(214, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(175, 201)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Create Submittal Document"
        '
        'btnCreateSubmittal
        '
        Me.btnCreateSubmittal.Location = New System.Drawing.Point(31, 159)
        Me.btnCreateSubmittal.Name = "btnCreateSubmittal"
        Me.btnCreateSubmittal.Size = New System.Drawing.Size(113, 27)
        Me.btnCreateSubmittal.TabIndex = 11
        Me.btnCreateSubmittal.Text = "Create Submittal"
        Me.btnCreateSubmittal.UseVisualStyleBackColor = True
        '
        'chkSubmittalIncludeImage
        '
        Me.chkSubmittalIncludeImage.AutoSize = True
        Me.chkSubmittalIncludeImage.Location = New System.Drawing.Point(21, 97)
        Me.chkSubmittalIncludeImage.Name = "chkSubmittalIncludeImage"
        Me.chkSubmittalIncludeImage.Size = New System.Drawing.Size(55, 17)
        Me.chkSubmittalIncludeImage.TabIndex = 4
        Me.chkSubmittalIncludeImage.Text = "Image"
        Me.chkSubmittalIncludeImage.UseVisualStyleBackColor = True
        '
        'chkSumbittalIncludePointList
        '
        Me.chkSumbittalIncludePointList.AutoSize = True
        Me.chkSumbittalIncludePointList.Location = New System.Drawing.Point(21, 28)
        Me.chkSumbittalIncludePointList.Name = "chkSumbittalIncludePointList"
        Me.chkSumbittalIncludePointList.Size = New System.Drawing.Size(69, 17)
        Me.chkSumbittalIncludePointList.TabIndex = 0
        Me.chkSumbittalIncludePointList.Text = "Point List"
        Me.chkSumbittalIncludePointList.UseVisualStyleBackColor = True
        '
        'chkSubmittalIncludePartList
        '
        Me.chkSubmittalIncludePartList.AutoSize = True
        Me.chkSubmittalIncludePartList.Location = New System.Drawing.Point(21, 120)
        Me.chkSubmittalIncludePartList.Name = "chkSubmittalIncludePartList"
        Me.chkSubmittalIncludePartList.Size = New System.Drawing.Size(64, 17)
        Me.chkSubmittalIncludePartList.TabIndex = 3
        Me.chkSubmittalIncludePartList.Text = "Part List"
        Me.chkSubmittalIncludePartList.UseVisualStyleBackColor = True
        '
        'chkSumbittalIncludeSequence
        '
        Me.chkSumbittalIncludeSequence.AutoSize = True
        Me.chkSumbittalIncludeSequence.Location = New System.Drawing.Point(21, 51)
        Me.chkSumbittalIncludeSequence.Name = "chkSumbittalIncludeSequence"
        Me.chkSumbittalIncludeSequence.Size = New System.Drawing.Size(75, 17)
        Me.chkSumbittalIncludeSequence.TabIndex = 1
        Me.chkSumbittalIncludeSequence.Text = "Sequence"
        Me.chkSumbittalIncludeSequence.UseVisualStyleBackColor = True
        '
        'chkSumbittalIncludeSchematic
        '
        Me.chkSumbittalIncludeSchematic.AutoSize = True
        Me.chkSumbittalIncludeSchematic.Location = New System.Drawing.Point(21, 74)
        Me.chkSumbittalIncludeSchematic.Name = "chkSumbittalIncludeSchematic"
        Me.chkSumbittalIncludeSchematic.Size = New System.Drawing.Size(76, 17)
        Me.chkSumbittalIncludeSchematic.TabIndex = 2
        Me.chkSumbittalIncludeSchematic.Text = "Schematic"
        Me.chkSumbittalIncludeSchematic.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnCreatePointList)
        Me.GroupBox1.Controls.Add(Me.btnCreateSequenceDoc)
        Me.GroupBox1.Controls.Add(Me.btnCreateSchematic)
        Me.GroupBox1.Controls.Add(Me.btnCreateDsDrawing)
        Me.GroupBox1.Controls.Add(Me.btnCreateLaborList)
        Me.GroupBox1.Controls.Add(Me.btnCreatePartList)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(181, 245)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Create Individual Documents"
        '
        'tbpConfigurations
        '
        Me.tbpConfigurations.Controls.Add(Me.dgvSLinks)
        Me.tbpConfigurations.Controls.Add(Me.dgvConfigurationPoints)
        Me.tbpConfigurations.Controls.Add(Me.dgvConfigurations)
        Me.tbpConfigurations.Location = New System.Drawing.Point(4, 22)
        Me.tbpConfigurations.Name = "tbpConfigurations"
        Me.tbpConfigurations.Size = New System.Drawing.Size(772, 315)
        Me.tbpConfigurations.TabIndex = 2
        Me.tbpConfigurations.Text = "Configurations"
        Me.tbpConfigurations.UseVisualStyleBackColor = True
        '
        'dgvSLinks
        '
        Me.dgvSLinks.AllowUserToAddRows = False
        Me.dgvSLinks.AllowUserToDeleteRows = False
        Me.dgvSLinks.AllowUserToResizeRows = False
        Me.dgvSLinks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvSLinks.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvSLinks.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSLinks.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvSLinks.Location = New System.Drawing.Point(11, 211)
        Me.dgvSLinks.MultiSelect = False
        Me.dgvSLinks.Name = "dgvSLinks"
        Me.dgvSLinks.ReadOnly = True
        Me.dgvSLinks.RowHeadersVisible = False
        Me.dgvSLinks.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSLinks.Size = New System.Drawing.Size(423, 95)
        Me.dgvSLinks.TabIndex = 2
        '
        'dgvConfigurationPoints
        '
        Me.dgvConfigurationPoints.AllowUserToAddRows = False
        Me.dgvConfigurationPoints.AllowUserToDeleteRows = False
        Me.dgvConfigurationPoints.AllowUserToResizeRows = False
        Me.dgvConfigurationPoints.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvConfigurationPoints.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvConfigurationPoints.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvConfigurationPoints.Location = New System.Drawing.Point(440, 211)
        Me.dgvConfigurationPoints.MultiSelect = False
        Me.dgvConfigurationPoints.Name = "dgvConfigurationPoints"
        Me.dgvConfigurationPoints.ReadOnly = True
        Me.dgvConfigurationPoints.RowHeadersVisible = False
        Me.dgvConfigurationPoints.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvConfigurationPoints.Size = New System.Drawing.Size(355, 95)
        Me.dgvConfigurationPoints.TabIndex = 1
        '
        'dgvConfigurations
        '
        Me.dgvConfigurations.AllowUserToAddRows = False
        Me.dgvConfigurations.AllowUserToDeleteRows = False
        Me.dgvConfigurations.AllowUserToResizeRows = False
        Me.dgvConfigurations.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvConfigurations.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvConfigurations.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvConfigurations.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvConfigurations.Location = New System.Drawing.Point(11, 11)
        Me.dgvConfigurations.MultiSelect = False
        Me.dgvConfigurations.Name = "dgvConfigurations"
        Me.dgvConfigurations.ReadOnly = True
        Me.dgvConfigurations.RowHeadersVisible = False
        Me.dgvConfigurations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvConfigurations.Size = New System.Drawing.Size(784, 194)
        Me.dgvConfigurations.TabIndex = 0
        '
        'tbpSetpoints
        '
        Me.tbpSetpoints.Controls.Add(Me.dgvSetpoints)
        Me.tbpSetpoints.Location = New System.Drawing.Point(4, 22)
        Me.tbpSetpoints.Name = "tbpSetpoints"
        Me.tbpSetpoints.Size = New System.Drawing.Size(772, 315)
        Me.tbpSetpoints.TabIndex = 6
        Me.tbpSetpoints.Text = "Default Setpoints"
        Me.tbpSetpoints.UseVisualStyleBackColor = True
        '
        'dgvSetpoints
        '
        Me.dgvSetpoints.AllowUserToAddRows = False
        Me.dgvSetpoints.AllowUserToDeleteRows = False
        Me.dgvSetpoints.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSetpoints.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSetpoints.Location = New System.Drawing.Point(6, 22)
        Me.dgvSetpoints.Name = "dgvSetpoints"
        Me.dgvSetpoints.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvSetpoints.Size = New System.Drawing.Size(791, 284)
        Me.dgvSetpoints.TabIndex = 0
        '
        'optDrawImageNew
        '
        Me.optDrawImageNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optDrawImageNew.AutoSize = True
        Me.optDrawImageNew.Checked = True
        Me.optDrawImageNew.Enabled = False
        Me.optDrawImageNew.Location = New System.Drawing.Point(250, 344)
        Me.optDrawImageNew.Name = "optDrawImageNew"
        Me.optDrawImageNew.Size = New System.Drawing.Size(37, 17)
        Me.optDrawImageNew.TabIndex = 4
        Me.optDrawImageNew.TabStop = True
        Me.optDrawImageNew.Text = "v2"
        Me.optDrawImageNew.UseVisualStyleBackColor = True
        '
        'optDrawImageOld
        '
        Me.optDrawImageOld.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optDrawImageOld.AutoSize = True
        Me.optDrawImageOld.Enabled = False
        Me.optDrawImageOld.Location = New System.Drawing.Point(207, 344)
        Me.optDrawImageOld.Name = "optDrawImageOld"
        Me.optDrawImageOld.Size = New System.Drawing.Size(37, 17)
        Me.optDrawImageOld.TabIndex = 3
        Me.optDrawImageOld.Text = "v1"
        Me.optDrawImageOld.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.pbStatus, Me.lblRecalcCount, Me.lblRecalc, Me.lblRedrawError})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 367)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(780, 22)
        Me.StatusStrip1.TabIndex = 9
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(48, 17)
        Me.lblStatus.Text = "lblStatus"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbStatus
        '
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(200, 16)
        '
        'lblRecalcCount
        '
        Me.lblRecalcCount.Name = "lblRecalcCount"
        Me.lblRecalcCount.Size = New System.Drawing.Size(77, 17)
        Me.lblRecalcCount.Text = "lblRecalcCount"
        '
        'lblRecalc
        '
        Me.lblRecalc.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblRecalc.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblRecalc.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.lblRecalc.Name = "lblRecalc"
        Me.lblRecalc.Size = New System.Drawing.Size(68, 17)
        Me.lblRecalc.Text = "RECALC ON"
        '
        'lblRedrawError
        '
        Me.lblRedrawError.Name = "lblRedrawError"
        Me.lblRedrawError.Size = New System.Drawing.Size(78, 17)
        Me.lblRedrawError.Text = "lblRedrawError"
        '
        'VeltaLiaFormPrometheus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 389)
        Me.Controls.Add(Me.optDrawImageNew)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.optDrawImageOld)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lblPointCountNeeded)
        Me.Name = "VeltaLiaFormPrometheus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Aldenor PROMETHEUS"
        Me.TabControl1.ResumeLayout(False)
        Me.tbpPage1.ResumeLayout(False)
        CType(Me.nudImageZoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxPage1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpPage2.ResumeLayout(False)
        CType(Me.pbxPage2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpPoints.ResumeLayout(False)
        Me.grpSatellitePoints.ResumeLayout(False)
        Me.panSatellitePoints.ResumeLayout(False)
        Me.panSatellitePoints.PerformLayout()
        CType(Me.dgvPointList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpPartList.ResumeLayout(False)
        Me.tbpPartList.PerformLayout()
        Me.grpPartListPartDetails.ResumeLayout(False)
        Me.grpPartListPartDetails.PerformLayout()
        Me.grpRequiredParts.ResumeLayout(False)
        CType(Me.dgvPartList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpSequence.ResumeLayout(False)
        Me.tbpSequence.PerformLayout()
        Me.tbpReports.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.tbpConfigurations.ResumeLayout(False)
        CType(Me.dgvSLinks, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvConfigurationPoints, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvConfigurations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpSetpoints.ResumeLayout(False)
        CType(Me.dgvSetpoints, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
