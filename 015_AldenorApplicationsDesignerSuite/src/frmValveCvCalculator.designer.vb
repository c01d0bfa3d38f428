<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmValveCvCalculator
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboSource As System.Windows.Forms.ComboBox
    Friend WithEvents cboTarget As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblFlowHr As System.Windows.Forms.Label
    Friend WithEvents txtFlowGPM As System.Windows.Forms.TextBox
    Friend WithEvents lblInletPressure As System.Windows.Forms.Label
    Friend WithEvents txtInletPressure As System.Windows.Forms.TextBox
    Friend WithEvents lblOutletPressure As System.Windows.Forms.Label
    Friend WithEvents txtOutletPressure As System.Windows.Forms.TextBox
    Friend WithEvents txtOutletPressureM As System.Windows.Forms.TextBox
    Friend WithEvents lblAdv1 As System.Windows.Forms.Label
    Friend WithEvents txtAdv1M As System.Windows.Forms.TextBox
    Friend WithEvents lblAirTemp As System.Windows.Forms.Label
    Friend WithEvents lblWaterTemp As System.Windows.Forms.Label
    Friend WithEvents txtWaterInletM As System.Windows.Forms.TextBox
    Friend WithEvents txtWaterOutletM As System.Windows.Forms.TextBox
    Friend WithEvents txtAirInletM As System.Windows.Forms.TextBox
    Friend WithEvents txtAirOutletM As System.Windows.Forms.TextBox
    Friend WithEvents txtMinimumPressureM As System.Windows.Forms.TextBox
    Friend WithEvents lblStemUp As System.Windows.Forms.Label
    Friend WithEvents txtMinimumPressureDnM As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtCalcCv As System.Windows.Forms.TextBox
    Friend WithEvents txtFlowKGs As System.Windows.Forms.TextBox
    Friend WithEvents txtAdv1 As System.Windows.Forms.TextBox
    Friend WithEvents txtFlowHR As System.Windows.Forms.TextBox
    Friend WithEvents txtFlowLs As System.Windows.Forms.TextBox
    Friend WithEvents txtAirOutlet As System.Windows.Forms.TextBox
    Friend WithEvents txtAirInlet As System.Windows.Forms.TextBox
    Friend WithEvents txtWaterOutlet As System.Windows.Forms.TextBox
    Friend WithEvents txtWaterInlet As System.Windows.Forms.TextBox
    Friend WithEvents lblFlowGPM As System.Windows.Forms.Label
    Friend WithEvents lblPressureDrop As System.Windows.Forms.Label
    Friend WithEvents txtInletPressureM As System.Windows.Forms.TextBox
    Friend WithEvents txtPressureDropM As System.Windows.Forms.TextBox
    Friend WithEvents txtPressureDrop As System.Windows.Forms.TextBox
    Friend WithEvents opbEnglish As System.Windows.Forms.RadioButton
    Friend WithEvents lblInlet As System.Windows.Forms.Label
    Friend WithEvents lblOutlet As System.Windows.Forms.Label
    Friend WithEvents lblStemDn As System.Windows.Forms.Label
    Friend WithEvents txtMinimumPressureDn As System.Windows.Forms.TextBox
    Friend WithEvents txtMinimumPressure As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents grpFlowPressureDrop As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents OK As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmValveCvCalculator))
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboSource = New System.Windows.Forms.ComboBox
        Me.cboTarget = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblFlowHr = New System.Windows.Forms.Label
        Me.txtFlowGPM = New System.Windows.Forms.TextBox
        Me.txtFlowKGs = New System.Windows.Forms.TextBox
        Me.lblInletPressure = New System.Windows.Forms.Label
        Me.txtInletPressure = New System.Windows.Forms.TextBox
        Me.lblOutletPressure = New System.Windows.Forms.Label
        Me.txtOutletPressure = New System.Windows.Forms.TextBox
        Me.txtOutletPressureM = New System.Windows.Forms.TextBox
        Me.lblAdv1 = New System.Windows.Forms.Label
        Me.txtAdv1M = New System.Windows.Forms.TextBox
        Me.lblAirTemp = New System.Windows.Forms.Label
        Me.lblWaterTemp = New System.Windows.Forms.Label
        Me.lblInlet = New System.Windows.Forms.Label
        Me.lblOutlet = New System.Windows.Forms.Label
        Me.txtWaterInletM = New System.Windows.Forms.TextBox
        Me.txtWaterOutletM = New System.Windows.Forms.TextBox
        Me.txtAirInletM = New System.Windows.Forms.TextBox
        Me.txtAirOutletM = New System.Windows.Forms.TextBox
        Me.txtMinimumPressureM = New System.Windows.Forms.TextBox
        Me.lblStemUp = New System.Windows.Forms.Label
        Me.txtMinimumPressureDnM = New System.Windows.Forms.TextBox
        Me.lblStemDn = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtCalcCv = New System.Windows.Forms.TextBox
        Me.txtAdv1 = New System.Windows.Forms.TextBox
        Me.txtFlowHR = New System.Windows.Forms.TextBox
        Me.txtFlowLs = New System.Windows.Forms.TextBox
        Me.txtAirOutlet = New System.Windows.Forms.TextBox
        Me.txtAirInlet = New System.Windows.Forms.TextBox
        Me.txtWaterOutlet = New System.Windows.Forms.TextBox
        Me.txtWaterInlet = New System.Windows.Forms.TextBox
        Me.lblFlowGPM = New System.Windows.Forms.Label
        Me.lblPressureDrop = New System.Windows.Forms.Label
        Me.txtInletPressureM = New System.Windows.Forms.TextBox
        Me.txtPressureDropM = New System.Windows.Forms.TextBox
        Me.txtPressureDrop = New System.Windows.Forms.TextBox
        Me.opbEnglish = New System.Windows.Forms.RadioButton
        Me.txtMinimumPressureDn = New System.Windows.Forms.TextBox
        Me.txtMinimumPressure = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.grpFlowPressureDrop = New System.Windows.Forms.GroupBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.OK = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpFlowPressureDrop.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Medium:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSource
        '
        Me.cboSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource.Location = New System.Drawing.Point(64, 14)
        Me.cboSource.Name = "cboSource"
        Me.cboSource.Size = New System.Drawing.Size(168, 21)
        Me.cboSource.TabIndex = 1
        '
        'cboTarget
        '
        Me.cboTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTarget.Location = New System.Drawing.Point(304, 14)
        Me.cboTarget.Name = "cboTarget"
        Me.cboTarget.Size = New System.Drawing.Size(80, 21)
        Me.cboTarget.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(232, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Calculation:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFlowHr
        '
        Me.lblFlowHr.AutoSize = True
        Me.lblFlowHr.Location = New System.Drawing.Point(4, 27)
        Me.lblFlowHr.Name = "lblFlowHr"
        Me.lblFlowHr.Size = New System.Drawing.Size(58, 13)
        Me.lblFlowHr.TabIndex = 0
        Me.lblFlowHr.Text = "#HR Flow:"
        Me.lblFlowHr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFlowGPM
        '
        Me.txtFlowGPM.Location = New System.Drawing.Point(75, 24)
        Me.txtFlowGPM.Name = "txtFlowGPM"
        Me.txtFlowGPM.Size = New System.Drawing.Size(64, 20)
        Me.txtFlowGPM.TabIndex = 1
        '
        'txtFlowKGs
        '
        Me.txtFlowKGs.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtFlowKGs.Location = New System.Drawing.Point(536, 192)
        Me.txtFlowKGs.Name = "txtFlowKGs"
        Me.txtFlowKGs.Size = New System.Drawing.Size(56, 20)
        Me.txtFlowKGs.TabIndex = 6
        '
        'lblInletPressure
        '
        Me.lblInletPressure.AutoSize = True
        Me.lblInletPressure.Location = New System.Drawing.Point(163, 48)
        Me.lblInletPressure.Name = "lblInletPressure"
        Me.lblInletPressure.Size = New System.Drawing.Size(74, 13)
        Me.lblInletPressure.TabIndex = 6
        Me.lblInletPressure.Tag = "ControlToMoveUp"
        Me.lblInletPressure.Text = "Inlet Pressure:"
        Me.lblInletPressure.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtInletPressure
        '
        Me.txtInletPressure.Location = New System.Drawing.Point(240, 48)
        Me.txtInletPressure.Name = "txtInletPressure"
        Me.txtInletPressure.Size = New System.Drawing.Size(64, 20)
        Me.txtInletPressure.TabIndex = 7
        Me.txtInletPressure.Tag = "ControlToMoveUp"
        '
        'lblOutletPressure
        '
        Me.lblOutletPressure.AutoSize = True
        Me.lblOutletPressure.Location = New System.Drawing.Point(154, 72)
        Me.lblOutletPressure.Name = "lblOutletPressure"
        Me.lblOutletPressure.Size = New System.Drawing.Size(82, 13)
        Me.lblOutletPressure.TabIndex = 8
        Me.lblOutletPressure.Tag = "ControlToMoveUp"
        Me.lblOutletPressure.Text = "Outlet Pressure:"
        Me.lblOutletPressure.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtOutletPressure
        '
        Me.txtOutletPressure.Location = New System.Drawing.Point(240, 72)
        Me.txtOutletPressure.Name = "txtOutletPressure"
        Me.txtOutletPressure.Size = New System.Drawing.Size(64, 20)
        Me.txtOutletPressure.TabIndex = 9
        Me.txtOutletPressure.Tag = "ControlToMoveUp"
        '
        'txtOutletPressureM
        '
        Me.txtOutletPressureM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtOutletPressureM.Location = New System.Drawing.Point(536, 184)
        Me.txtOutletPressureM.Name = "txtOutletPressureM"
        Me.txtOutletPressureM.Size = New System.Drawing.Size(56, 20)
        Me.txtOutletPressureM.TabIndex = 11
        '
        'lblAdv1
        '
        Me.lblAdv1.Location = New System.Drawing.Point(8, 32)
        Me.lblAdv1.Name = "lblAdv1"
        Me.lblAdv1.Size = New System.Drawing.Size(64, 16)
        Me.lblAdv1.TabIndex = 0
        Me.lblAdv1.Text = "BTU/HR:"
        Me.lblAdv1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAdv1M
        '
        Me.txtAdv1M.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtAdv1M.Location = New System.Drawing.Point(536, 200)
        Me.txtAdv1M.Name = "txtAdv1M"
        Me.txtAdv1M.Size = New System.Drawing.Size(56, 20)
        Me.txtAdv1M.TabIndex = 13
        '
        'lblAirTemp
        '
        Me.lblAirTemp.Location = New System.Drawing.Point(152, 56)
        Me.lblAirTemp.Name = "lblAirTemp"
        Me.lblAirTemp.Size = New System.Drawing.Size(72, 16)
        Me.lblAirTemp.TabIndex = 14
        Me.lblAirTemp.Text = "Air Temp:"
        Me.lblAirTemp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWaterTemp
        '
        Me.lblWaterTemp.Location = New System.Drawing.Point(152, 32)
        Me.lblWaterTemp.Name = "lblWaterTemp"
        Me.lblWaterTemp.Size = New System.Drawing.Size(72, 16)
        Me.lblWaterTemp.TabIndex = 15
        Me.lblWaterTemp.Text = "Water Temp:"
        Me.lblWaterTemp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblInlet
        '
        Me.lblInlet.Location = New System.Drawing.Point(232, 16)
        Me.lblInlet.Name = "lblInlet"
        Me.lblInlet.Size = New System.Drawing.Size(56, 16)
        Me.lblInlet.TabIndex = 16
        Me.lblInlet.Text = "Inlet"
        Me.lblInlet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblOutlet
        '
        Me.lblOutlet.Location = New System.Drawing.Point(308, 16)
        Me.lblOutlet.Name = "lblOutlet"
        Me.lblOutlet.Size = New System.Drawing.Size(56, 16)
        Me.lblOutlet.TabIndex = 17
        Me.lblOutlet.Text = "Outlet"
        Me.lblOutlet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtWaterInletM
        '
        Me.txtWaterInletM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtWaterInletM.Location = New System.Drawing.Point(528, 192)
        Me.txtWaterInletM.Name = "txtWaterInletM"
        Me.txtWaterInletM.Size = New System.Drawing.Size(56, 20)
        Me.txtWaterInletM.TabIndex = 18
        '
        'txtWaterOutletM
        '
        Me.txtWaterOutletM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtWaterOutletM.Location = New System.Drawing.Point(536, 192)
        Me.txtWaterOutletM.Name = "txtWaterOutletM"
        Me.txtWaterOutletM.Size = New System.Drawing.Size(56, 20)
        Me.txtWaterOutletM.TabIndex = 19
        '
        'txtAirInletM
        '
        Me.txtAirInletM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtAirInletM.Location = New System.Drawing.Point(536, 192)
        Me.txtAirInletM.Name = "txtAirInletM"
        Me.txtAirInletM.Size = New System.Drawing.Size(56, 20)
        Me.txtAirInletM.TabIndex = 20
        '
        'txtAirOutletM
        '
        Me.txtAirOutletM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtAirOutletM.Location = New System.Drawing.Point(536, 192)
        Me.txtAirOutletM.Name = "txtAirOutletM"
        Me.txtAirOutletM.Size = New System.Drawing.Size(56, 20)
        Me.txtAirOutletM.TabIndex = 21
        '
        'txtMinimumPressureM
        '
        Me.txtMinimumPressureM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMinimumPressureM.Location = New System.Drawing.Point(512, 200)
        Me.txtMinimumPressureM.Name = "txtMinimumPressureM"
        Me.txtMinimumPressureM.Size = New System.Drawing.Size(56, 20)
        Me.txtMinimumPressureM.TabIndex = 24
        Me.txtMinimumPressureM.Text = "0"
        '
        'lblStemUp
        '
        Me.lblStemUp.Location = New System.Drawing.Point(8, 24)
        Me.lblStemUp.Name = "lblStemUp"
        Me.lblStemUp.Size = New System.Drawing.Size(72, 16)
        Me.lblStemUp.TabIndex = 23
        Me.lblStemUp.Text = "Stem Up:"
        Me.lblStemUp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMinimumPressureDnM
        '
        Me.txtMinimumPressureDnM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMinimumPressureDnM.Location = New System.Drawing.Point(528, 192)
        Me.txtMinimumPressureDnM.Name = "txtMinimumPressureDnM"
        Me.txtMinimumPressureDnM.Size = New System.Drawing.Size(56, 20)
        Me.txtMinimumPressureDnM.TabIndex = 26
        Me.txtMinimumPressureDnM.Text = "0"
        '
        'lblStemDn
        '
        Me.lblStemDn.Location = New System.Drawing.Point(152, 24)
        Me.lblStemDn.Name = "lblStemDn"
        Me.lblStemDn.Size = New System.Drawing.Size(72, 16)
        Me.lblStemDn.TabIndex = 25
        Me.lblStemDn.Text = "Stem Down:"
        Me.lblStemDn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 231)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 20)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Cv:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCalcCv
        '
        Me.txtCalcCv.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCalcCv.Location = New System.Drawing.Point(56, 229)
        Me.txtCalcCv.Name = "txtCalcCv"
        Me.txtCalcCv.ReadOnly = True
        Me.txtCalcCv.Size = New System.Drawing.Size(112, 26)
        Me.txtCalcCv.TabIndex = 7
        '
        'txtAdv1
        '
        Me.txtAdv1.Location = New System.Drawing.Point(80, 30)
        Me.txtAdv1.Name = "txtAdv1"
        Me.txtAdv1.Size = New System.Drawing.Size(64, 20)
        Me.txtAdv1.TabIndex = 1
        '
        'txtFlowHR
        '
        Me.txtFlowHR.Location = New System.Drawing.Point(75, 48)
        Me.txtFlowHR.Name = "txtFlowHR"
        Me.txtFlowHR.Size = New System.Drawing.Size(64, 20)
        Me.txtFlowHR.TabIndex = 5
        Me.txtFlowHR.Tag = "ControlToMoveUp"
        '
        'txtFlowLs
        '
        Me.txtFlowLs.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtFlowLs.Location = New System.Drawing.Point(536, 200)
        Me.txtFlowLs.Name = "txtFlowLs"
        Me.txtFlowLs.Size = New System.Drawing.Size(56, 20)
        Me.txtFlowLs.TabIndex = 31
        '
        'txtAirOutlet
        '
        Me.txtAirOutlet.Location = New System.Drawing.Point(304, 56)
        Me.txtAirOutlet.Name = "txtAirOutlet"
        Me.txtAirOutlet.Size = New System.Drawing.Size(64, 20)
        Me.txtAirOutlet.TabIndex = 5
        '
        'txtAirInlet
        '
        Me.txtAirInlet.Location = New System.Drawing.Point(232, 56)
        Me.txtAirInlet.Name = "txtAirInlet"
        Me.txtAirInlet.Size = New System.Drawing.Size(64, 20)
        Me.txtAirInlet.TabIndex = 4
        '
        'txtWaterOutlet
        '
        Me.txtWaterOutlet.Location = New System.Drawing.Point(304, 32)
        Me.txtWaterOutlet.Name = "txtWaterOutlet"
        Me.txtWaterOutlet.Size = New System.Drawing.Size(64, 20)
        Me.txtWaterOutlet.TabIndex = 3
        '
        'txtWaterInlet
        '
        Me.txtWaterInlet.Location = New System.Drawing.Point(232, 32)
        Me.txtWaterInlet.Name = "txtWaterInlet"
        Me.txtWaterInlet.Size = New System.Drawing.Size(64, 20)
        Me.txtWaterInlet.TabIndex = 2
        '
        'lblFlowGPM
        '
        Me.lblFlowGPM.AutoSize = True
        Me.lblFlowGPM.Location = New System.Drawing.Point(6, 48)
        Me.lblFlowGPM.Name = "lblFlowGPM"
        Me.lblFlowGPM.Size = New System.Drawing.Size(59, 13)
        Me.lblFlowGPM.TabIndex = 4
        Me.lblFlowGPM.Tag = "ControlToMoveUp"
        Me.lblFlowGPM.Text = "GPM Flow:"
        Me.lblFlowGPM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPressureDrop
        '
        Me.lblPressureDrop.AutoSize = True
        Me.lblPressureDrop.Location = New System.Drawing.Point(160, 24)
        Me.lblPressureDrop.Name = "lblPressureDrop"
        Me.lblPressureDrop.Size = New System.Drawing.Size(77, 13)
        Me.lblPressureDrop.TabIndex = 2
        Me.lblPressureDrop.Text = "Pressure Drop:"
        Me.lblPressureDrop.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtInletPressureM
        '
        Me.txtInletPressureM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtInletPressureM.Location = New System.Drawing.Point(536, 192)
        Me.txtInletPressureM.Name = "txtInletPressureM"
        Me.txtInletPressureM.Size = New System.Drawing.Size(56, 20)
        Me.txtInletPressureM.TabIndex = 38
        '
        'txtPressureDropM
        '
        Me.txtPressureDropM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPressureDropM.Location = New System.Drawing.Point(552, 184)
        Me.txtPressureDropM.Name = "txtPressureDropM"
        Me.txtPressureDropM.Size = New System.Drawing.Size(56, 20)
        Me.txtPressureDropM.TabIndex = 40
        '
        'txtPressureDrop
        '
        Me.txtPressureDrop.Location = New System.Drawing.Point(240, 24)
        Me.txtPressureDrop.Name = "txtPressureDrop"
        Me.txtPressureDrop.Size = New System.Drawing.Size(64, 20)
        Me.txtPressureDrop.TabIndex = 3
        '
        'opbEnglish
        '
        Me.opbEnglish.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.opbEnglish.Checked = True
        Me.opbEnglish.Location = New System.Drawing.Point(504, 232)
        Me.opbEnglish.Name = "opbEnglish"
        Me.opbEnglish.Size = New System.Drawing.Size(104, 24)
        Me.opbEnglish.TabIndex = 41
        Me.opbEnglish.TabStop = True
        Me.opbEnglish.Text = "opbEnglish"
        Me.opbEnglish.UseVisualStyleBackColor = False
        '
        'txtMinimumPressureDn
        '
        Me.txtMinimumPressureDn.Location = New System.Drawing.Point(232, 24)
        Me.txtMinimumPressureDn.Name = "txtMinimumPressureDn"
        Me.txtMinimumPressureDn.Size = New System.Drawing.Size(56, 20)
        Me.txtMinimumPressureDn.TabIndex = 43
        Me.txtMinimumPressureDn.Text = "0"
        '
        'txtMinimumPressure
        '
        Me.txtMinimumPressure.Location = New System.Drawing.Point(88, 24)
        Me.txtMinimumPressure.Name = "txtMinimumPressure"
        Me.txtMinimumPressure.Size = New System.Drawing.Size(56, 20)
        Me.txtMinimumPressure.TabIndex = 42
        Me.txtMinimumPressure.Text = "0"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblStemUp)
        Me.GroupBox1.Controls.Add(Me.txtMinimumPressureDn)
        Me.GroupBox1.Controls.Add(Me.lblStemDn)
        Me.GroupBox1.Controls.Add(Me.txtMinimumPressure)
        Me.GroupBox1.Location = New System.Drawing.Point(592, 120)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(304, 64)
        Me.GroupBox1.TabIndex = 44
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Minimum Close-Off Pressure"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtWaterInlet)
        Me.GroupBox2.Controls.Add(Me.lblAdv1)
        Me.GroupBox2.Controls.Add(Me.txtAdv1)
        Me.GroupBox2.Controls.Add(Me.lblWaterTemp)
        Me.GroupBox2.Controls.Add(Me.lblOutlet)
        Me.GroupBox2.Controls.Add(Me.txtAirOutlet)
        Me.GroupBox2.Controls.Add(Me.txtAirInlet)
        Me.GroupBox2.Controls.Add(Me.lblAirTemp)
        Me.GroupBox2.Controls.Add(Me.txtWaterOutlet)
        Me.GroupBox2.Controls.Add(Me.lblInlet)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(376, 88)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Temperature"
        '
        'grpFlowPressureDrop
        '
        Me.grpFlowPressureDrop.Controls.Add(Me.lblInletPressure)
        Me.grpFlowPressureDrop.Controls.Add(Me.lblFlowGPM)
        Me.grpFlowPressureDrop.Controls.Add(Me.lblPressureDrop)
        Me.grpFlowPressureDrop.Controls.Add(Me.txtFlowHR)
        Me.grpFlowPressureDrop.Controls.Add(Me.txtPressureDrop)
        Me.grpFlowPressureDrop.Controls.Add(Me.lblFlowHr)
        Me.grpFlowPressureDrop.Controls.Add(Me.txtFlowGPM)
        Me.grpFlowPressureDrop.Controls.Add(Me.txtInletPressure)
        Me.grpFlowPressureDrop.Controls.Add(Me.lblOutletPressure)
        Me.grpFlowPressureDrop.Controls.Add(Me.txtOutletPressure)
        Me.grpFlowPressureDrop.Location = New System.Drawing.Point(8, 144)
        Me.grpFlowPressureDrop.Name = "grpFlowPressureDrop"
        Me.grpFlowPressureDrop.Size = New System.Drawing.Size(376, 80)
        Me.grpFlowPressureDrop.TabIndex = 5
        Me.grpFlowPressureDrop.TabStop = False
        Me.grpFlowPressureDrop.Text = "Flow and Pressure Drop"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(309, 232)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        '
        'OK
        '
        Me.OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK.Location = New System.Drawing.Point(224, 232)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(75, 23)
        Me.OK.TabIndex = 8
        Me.OK.Text = "OK"
        '
        'frmValveCvCalculator
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(394, 264)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpFlowPressureDrop)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.opbEnglish)
        Me.Controls.Add(Me.txtPressureDropM)
        Me.Controls.Add(Me.txtInletPressureM)
        Me.Controls.Add(Me.txtFlowLs)
        Me.Controls.Add(Me.txtCalcCv)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtMinimumPressureDnM)
        Me.Controls.Add(Me.txtMinimumPressureM)
        Me.Controls.Add(Me.txtAirOutletM)
        Me.Controls.Add(Me.txtAirInletM)
        Me.Controls.Add(Me.txtWaterOutletM)
        Me.Controls.Add(Me.txtWaterInletM)
        Me.Controls.Add(Me.txtOutletPressureM)
        Me.Controls.Add(Me.txtFlowKGs)
        Me.Controls.Add(Me.cboTarget)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboSource)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtAdv1M)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmValveCvCalculator"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Calculate Cv"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpFlowPressureDrop.ResumeLayout(False)
        Me.grpFlowPressureDrop.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
