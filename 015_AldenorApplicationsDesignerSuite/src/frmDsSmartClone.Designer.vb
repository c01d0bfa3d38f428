Partial Class frmDsSmartClone
    Inherits System.Windows.Forms.Form

    ' This member is necessary for the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnShowProperties As System.Windows.Forms.Button
    Friend WithEvents btnOpenShape As System.Windows.Forms.Button
    Friend WithEvents grpComponents As System.Windows.Forms.GroupBox
    Friend WithEvents btnLockComponents As System.Windows.Forms.Button
    Friend WithEvents btnUnlockComponents As System.Windows.Forms.Button
    Friend WithEvents grpAddComponent As System.Windows.Forms.GroupBox
    Friend WithEvents grpComponentProperties As System.Windows.Forms.GroupBox
    Friend WithEvents btnAddComponentLabel As System.Windows.Forms.Button
    Friend WithEvents btnAddComponentTerm1 As System.Windows.Forms.Button
    Friend WithEvents txtComponentShapeName As Aldenor.IO.LabeledTextBox
    Friend WithEvents chkShowControlHandles As System.Windows.Forms.CheckBox
    Friend WithEvents grpTextValue As System.Windows.Forms.GroupBox
    Friend WithEvents optTextValueNone As System.Windows.Forms.RadioButton
    Friend WithEvents optTextValueConstant As System.Windows.Forms.RadioButton
    Friend WithEvents optTextValueTerminal As System.Windows.Forms.RadioButton
    Friend WithEvents optTextValueFormula As System.Windows.Forms.RadioButton
    Friend WithEvents txtTextValueFormula As System.Windows.Forms.TextBox
    Friend WithEvents nudTextValueTerminal As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtTextValueConstant As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxTextAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents lblTextFormulaValid As System.Windows.Forms.Label
    Friend WithEvents grpShowHide As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents grpShowTextAs As System.Windows.Forms.GroupBox
    Friend WithEvents optShowTextAsPlaceholders As System.Windows.Forms.RadioButton
    Friend WithEvents optShowTextAsFormula As System.Windows.Forms.RadioButton
    Friend WithEvents txtShowHideFormula As System.Windows.Forms.TextBox
    Friend WithEvents optShowHideFormula As System.Windows.Forms.RadioButton
    Friend WithEvents nudShowHideTerminal As System.Windows.Forms.NumericUpDown
    Friend WithEvents optShowHideTerminalEmpty As System.Windows.Forms.RadioButton
    Friend WithEvents optShowHideAlways As System.Windows.Forms.RadioButton
    Friend WithEvents lblShowHideFormulaValid As System.Windows.Forms.Label
    Friend WithEvents grpViewComponents As System.Windows.Forms.GroupBox
    Friend WithEvents optViewComponentsAll As System.Windows.Forms.RadioButton
    Friend WithEvents optViewComponentsBasedOnFormula As System.Windows.Forms.RadioButton
    Friend WithEvents chkTextValueShowBoundingRect As System.Windows.Forms.CheckBox


    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    'Do not modify the following code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnShowProperties = New System.Windows.Forms.Button
        Me.btnOpenShape = New System.Windows.Forms.Button
        Me.grpComponents = New System.Windows.Forms.GroupBox
        Me.grpViewComponents = New System.Windows.Forms.GroupBox
        Me.optViewComponentsAll = New System.Windows.Forms.RadioButton
        Me.optViewComponentsBasedOnFormula = New System.Windows.Forms.RadioButton
        Me.grpShowTextAs = New System.Windows.Forms.GroupBox
        Me.optShowTextAsPlaceholders = New System.Windows.Forms.RadioButton
        Me.optShowTextAsFormula = New System.Windows.Forms.RadioButton
        Me.grpComponentProperties = New System.Windows.Forms.GroupBox
        Me.grpShowHide = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtShowHideFormula = New System.Windows.Forms.TextBox
        Me.optShowHideFormula = New System.Windows.Forms.RadioButton
        Me.nudShowHideTerminal = New System.Windows.Forms.NumericUpDown
        Me.optShowHideTerminalEmpty = New System.Windows.Forms.RadioButton
        Me.optShowHideAlways = New System.Windows.Forms.RadioButton
        Me.lblShowHideFormulaValid = New System.Windows.Forms.Label
        Me.grpTextValue = New System.Windows.Forms.GroupBox
        Me.chkTextValueShowBoundingRect = New System.Windows.Forms.CheckBox
        Me.cbxTextAlignment = New System.Windows.Forms.ComboBox
        Me.txtTextValueFormula = New System.Windows.Forms.TextBox
        Me.optTextValueFormula = New System.Windows.Forms.RadioButton
        Me.nudTextValueTerminal = New System.Windows.Forms.NumericUpDown
        Me.optTextValueTerminal = New System.Windows.Forms.RadioButton
        Me.txtTextValueConstant = New System.Windows.Forms.TextBox
        Me.optTextValueConstant = New System.Windows.Forms.RadioButton
        Me.optTextValueNone = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblTextFormulaValid = New System.Windows.Forms.Label
        Me.chkShowControlHandles = New System.Windows.Forms.CheckBox
        Me.txtComponentShapeName = New Aldenor.IO.LabeledTextBox
        Me.grpAddComponent = New System.Windows.Forms.GroupBox
        Me.btnAddComponentTerm1 = New System.Windows.Forms.Button
        Me.btnAddComponentLabel = New System.Windows.Forms.Button
        Me.btnUnlockComponents = New System.Windows.Forms.Button
        Me.btnLockComponents = New System.Windows.Forms.Button
        Me.grpComponents.SuspendLayout()
        Me.grpViewComponents.SuspendLayout()
        Me.grpShowTextAs.SuspendLayout()
        Me.grpComponentProperties.SuspendLayout()
        Me.grpShowHide.SuspendLayout()
        CType(Me.nudShowHideTerminal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpTextValue.SuspendLayout()
        CType(Me.nudTextValueTerminal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAddComponent.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnShowProperties
        '
        Me.btnShowProperties.Location = New System.Drawing.Point(8, 8)
        Me.btnShowProperties.Name = "btnShowProperties"
        Me.btnShowProperties.Size = New System.Drawing.Size(144, 23)
        Me.btnShowProperties.TabIndex = 0
        Me.btnShowProperties.Text = "Smart Clone Properties..."
        '
        'btnOpenShape
        '
        Me.btnOpenShape.Location = New System.Drawing.Point(160, 8)
        Me.btnOpenShape.Name = "btnOpenShape"
        Me.btnOpenShape.Size = New System.Drawing.Size(88, 24)
        Me.btnOpenShape.TabIndex = 1
        Me.btnOpenShape.Text = "Open Shape..."
        '
        'grpComponents
        '
        Me.grpComponents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grpComponents.Controls.Add(Me.grpViewComponents)
        Me.grpComponents.Controls.Add(Me.grpShowTextAs)
        Me.grpComponents.Controls.Add(Me.grpComponentProperties)
        Me.grpComponents.Controls.Add(Me.grpAddComponent)
        Me.grpComponents.Controls.Add(Me.btnUnlockComponents)
        Me.grpComponents.Controls.Add(Me.btnLockComponents)
        Me.grpComponents.Enabled = False
        Me.grpComponents.Location = New System.Drawing.Point(8, 40)
        Me.grpComponents.Name = "grpComponents"
        Me.grpComponents.Size = New System.Drawing.Size(496, 392)
        Me.grpComponents.TabIndex = 2
        Me.grpComponents.TabStop = False
        Me.grpComponents.Text = "Smart Clone Component Shapes"
        '
        'grpViewComponents
        '
        Me.grpViewComponents.Controls.Add(Me.optViewComponentsAll)
        Me.grpViewComponents.Controls.Add(Me.optViewComponentsBasedOnFormula)
        Me.grpViewComponents.Location = New System.Drawing.Point(8, 168)
        Me.grpViewComponents.Name = "grpViewComponents"
        Me.grpViewComponents.Size = New System.Drawing.Size(136, 72)
        Me.grpViewComponents.TabIndex = 5
        Me.grpViewComponents.TabStop = False
        Me.grpViewComponents.Text = "View Components"
        '
        'optViewComponentsAll
        '
        Me.optViewComponentsAll.Location = New System.Drawing.Point(8, 48)
        Me.optViewComponentsAll.Name = "optViewComponentsAll"
        Me.optViewComponentsAll.Size = New System.Drawing.Size(120, 18)
        Me.optViewComponentsAll.TabIndex = 1
        Me.optViewComponentsAll.Text = "Show All"
        '
        'optViewComponentsBasedOnFormula
        '
        Me.optViewComponentsBasedOnFormula.Checked = True
        Me.optViewComponentsBasedOnFormula.Location = New System.Drawing.Point(8, 22)
        Me.optViewComponentsBasedOnFormula.Name = "optViewComponentsBasedOnFormula"
        Me.optViewComponentsBasedOnFormula.Size = New System.Drawing.Size(120, 18)
        Me.optViewComponentsBasedOnFormula.TabIndex = 0
        Me.optViewComponentsBasedOnFormula.TabStop = True
        Me.optViewComponentsBasedOnFormula.Text = "Based on Formula"
        '
        'grpShowTextAs
        '
        Me.grpShowTextAs.Controls.Add(Me.optShowTextAsPlaceholders)
        Me.grpShowTextAs.Controls.Add(Me.optShowTextAsFormula)
        Me.grpShowTextAs.Location = New System.Drawing.Point(8, 88)
        Me.grpShowTextAs.Name = "grpShowTextAs"
        Me.grpShowTextAs.Size = New System.Drawing.Size(136, 72)
        Me.grpShowTextAs.TabIndex = 4
        Me.grpShowTextAs.TabStop = False
        Me.grpShowTextAs.Text = "Show Text As"
        '
        'optShowTextAsPlaceholders
        '
        Me.optShowTextAsPlaceholders.Location = New System.Drawing.Point(8, 48)
        Me.optShowTextAsPlaceholders.Name = "optShowTextAsPlaceholders"
        Me.optShowTextAsPlaceholders.Size = New System.Drawing.Size(120, 18)
        Me.optShowTextAsPlaceholders.TabIndex = 1
        Me.optShowTextAsPlaceholders.Text = "Placeholders"
        '
        'optShowTextAsFormula
        '
        Me.optShowTextAsFormula.Checked = True
        Me.optShowTextAsFormula.Location = New System.Drawing.Point(8, 22)
        Me.optShowTextAsFormula.Name = "optShowTextAsFormula"
        Me.optShowTextAsFormula.Size = New System.Drawing.Size(120, 18)
        Me.optShowTextAsFormula.TabIndex = 0
        Me.optShowTextAsFormula.TabStop = True
        Me.optShowTextAsFormula.Text = "Results of Formula"
        '
        'grpComponentProperties
        '
        Me.grpComponentProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grpComponentProperties.Controls.Add(Me.grpShowHide)
        Me.grpComponentProperties.Controls.Add(Me.grpTextValue)
        Me.grpComponentProperties.Controls.Add(Me.chkShowControlHandles)
        Me.grpComponentProperties.Controls.Add(Me.txtComponentShapeName)
        Me.grpComponentProperties.Enabled = False
        Me.grpComponentProperties.Location = New System.Drawing.Point(152, 16)
        Me.grpComponentProperties.Name = "grpComponentProperties"
        Me.grpComponentProperties.Size = New System.Drawing.Size(336, 368)
        Me.grpComponentProperties.TabIndex = 3
        Me.grpComponentProperties.TabStop = False
        Me.grpComponentProperties.Text = "Component Properties"
        '
        'grpShowHide
        '
        Me.grpShowHide.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpShowHide.Controls.Add(Me.Label2)
        Me.grpShowHide.Controls.Add(Me.txtShowHideFormula)
        Me.grpShowHide.Controls.Add(Me.optShowHideFormula)
        Me.grpShowHide.Controls.Add(Me.nudShowHideTerminal)
        Me.grpShowHide.Controls.Add(Me.optShowHideTerminalEmpty)
        Me.grpShowHide.Controls.Add(Me.optShowHideAlways)
        Me.grpShowHide.Controls.Add(Me.lblShowHideFormulaValid)
        Me.grpShowHide.Location = New System.Drawing.Point(16, 256)
        Me.grpShowHide.Name = "grpShowHide"
        Me.grpShowHide.Size = New System.Drawing.Size(312, 104)
        Me.grpShowHide.TabIndex = 3
        Me.grpShowHide.TabStop = False
        Me.grpShowHide.Text = "Show/Hide Component"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(200, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "is Empty"
        '
        'txtShowHideFormula
        '
        Me.txtShowHideFormula.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtShowHideFormula.Enabled = False
        Me.txtShowHideFormula.Location = New System.Drawing.Point(144, 51)
        Me.txtShowHideFormula.Name = "txtShowHideFormula"
        Me.txtShowHideFormula.Size = New System.Drawing.Size(160, 20)
        Me.txtShowHideFormula.TabIndex = 6
        Me.txtShowHideFormula.Text = ""
        '
        'optShowHideFormula
        '
        Me.optShowHideFormula.Location = New System.Drawing.Point(8, 52)
        Me.optShowHideFormula.Name = "optShowHideFormula"
        Me.optShowHideFormula.Size = New System.Drawing.Size(144, 18)
        Me.optShowHideFormula.TabIndex = 5
        Me.optShowHideFormula.Text = "Hide if Formula is True:"
        '
        'nudShowHideTerminal
        '
        Me.nudShowHideTerminal.Enabled = False
        Me.nudShowHideTerminal.Location = New System.Drawing.Point(148, 23)
        Me.nudShowHideTerminal.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.nudShowHideTerminal.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudShowHideTerminal.Name = "nudShowHideTerminal"
        Me.nudShowHideTerminal.Size = New System.Drawing.Size(48, 20)
        Me.nudShowHideTerminal.TabIndex = 4
        Me.nudShowHideTerminal.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'optShowHideTerminalEmpty
        '
        Me.optShowHideTerminalEmpty.Location = New System.Drawing.Point(8, 24)
        Me.optShowHideTerminalEmpty.Name = "optShowHideTerminalEmpty"
        Me.optShowHideTerminalEmpty.Size = New System.Drawing.Size(152, 18)
        Me.optShowHideTerminalEmpty.TabIndex = 3
        Me.optShowHideTerminalEmpty.Text = "Hide if Terminal Number"
        '
        'optShowHideAlways
        '
        Me.optShowHideAlways.Location = New System.Drawing.Point(8, 80)
        Me.optShowHideAlways.Name = "optShowHideAlways"
        Me.optShowHideAlways.Size = New System.Drawing.Size(160, 18)
        Me.optShowHideAlways.TabIndex = 0
        Me.optShowHideAlways.Text = "Always Show Component"
        '
        'lblShowHideFormulaValid
        '
        Me.lblShowHideFormulaValid.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblShowHideFormulaValid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblShowHideFormulaValid.Location = New System.Drawing.Point(256, 76)
        Me.lblShowHideFormulaValid.Name = "lblShowHideFormulaValid"
        Me.lblShowHideFormulaValid.Size = New System.Drawing.Size(48, 16)
        Me.lblShowHideFormulaValid.TabIndex = 3
        Me.lblShowHideFormulaValid.Text = "Invalid"
        Me.lblShowHideFormulaValid.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblShowHideFormulaValid.Visible = False
        '
        'grpTextValue
        '
        Me.grpTextValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpTextValue.Controls.Add(Me.chkTextValueShowBoundingRect)
        Me.grpTextValue.Controls.Add(Me.cbxTextAlignment)
        Me.grpTextValue.Controls.Add(Me.txtTextValueFormula)
        Me.grpTextValue.Controls.Add(Me.optTextValueFormula)
        Me.grpTextValue.Controls.Add(Me.nudTextValueTerminal)
        Me.grpTextValue.Controls.Add(Me.optTextValueTerminal)
        Me.grpTextValue.Controls.Add(Me.txtTextValueConstant)
        Me.grpTextValue.Controls.Add(Me.optTextValueConstant)
        Me.grpTextValue.Controls.Add(Me.optTextValueNone)
        Me.grpTextValue.Controls.Add(Me.Label1)
        Me.grpTextValue.Controls.Add(Me.lblTextFormulaValid)
        Me.grpTextValue.Location = New System.Drawing.Point(16, 80)
        Me.grpTextValue.Name = "grpTextValue"
        Me.grpTextValue.Size = New System.Drawing.Size(312, 160)
        Me.grpTextValue.TabIndex = 2
        Me.grpTextValue.TabStop = False
        Me.grpTextValue.Text = "Text Value"
        '
        'chkTextValueShowBoundingRect
        '
        Me.chkTextValueShowBoundingRect.Location = New System.Drawing.Point(8, 128)
        Me.chkTextValueShowBoundingRect.Name = "chkTextValueShowBoundingRect"
        Me.chkTextValueShowBoundingRect.Size = New System.Drawing.Size(272, 24)
        Me.chkTextValueShowBoundingRect.TabIndex = 7
        Me.chkTextValueShowBoundingRect.Text = "Show the Bounding Rectangle around the Text"
        '
        'cbxTextAlignment
        '
        Me.cbxTextAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTextAlignment.Items.AddRange(New Object() {"Left", "Center", "Right"})
        Me.cbxTextAlignment.Location = New System.Drawing.Point(88, 106)
        Me.cbxTextAlignment.Name = "cbxTextAlignment"
        Me.cbxTextAlignment.Size = New System.Drawing.Size(104, 21)
        Me.cbxTextAlignment.TabIndex = 5
        '
        'txtTextValueFormula
        '
        Me.txtTextValueFormula.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTextValueFormula.Enabled = False
        Me.txtTextValueFormula.Location = New System.Drawing.Point(80, 78)
        Me.txtTextValueFormula.Name = "txtTextValueFormula"
        Me.txtTextValueFormula.Size = New System.Drawing.Size(224, 20)
        Me.txtTextValueFormula.TabIndex = 6
        Me.txtTextValueFormula.Text = ""
        '
        'optTextValueFormula
        '
        Me.optTextValueFormula.Location = New System.Drawing.Point(8, 80)
        Me.optTextValueFormula.Name = "optTextValueFormula"
        Me.optTextValueFormula.Size = New System.Drawing.Size(72, 18)
        Me.optTextValueFormula.TabIndex = 5
        Me.optTextValueFormula.Text = "Formula:"
        '
        'nudTextValueTerminal
        '
        Me.nudTextValueTerminal.Enabled = False
        Me.nudTextValueTerminal.Location = New System.Drawing.Point(186, 23)
        Me.nudTextValueTerminal.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.nudTextValueTerminal.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudTextValueTerminal.Name = "nudTextValueTerminal"
        Me.nudTextValueTerminal.Size = New System.Drawing.Size(48, 20)
        Me.nudTextValueTerminal.TabIndex = 4
        Me.nudTextValueTerminal.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'optTextValueTerminal
        '
        Me.optTextValueTerminal.Location = New System.Drawing.Point(80, 24)
        Me.optTextValueTerminal.Name = "optTextValueTerminal"
        Me.optTextValueTerminal.Size = New System.Drawing.Size(120, 18)
        Me.optTextValueTerminal.TabIndex = 3
        Me.optTextValueTerminal.Text = "Terminal Number:"
        '
        'txtTextValueConstant
        '
        Me.txtTextValueConstant.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTextValueConstant.Enabled = False
        Me.txtTextValueConstant.Location = New System.Drawing.Point(80, 50)
        Me.txtTextValueConstant.Name = "txtTextValueConstant"
        Me.txtTextValueConstant.Size = New System.Drawing.Size(224, 20)
        Me.txtTextValueConstant.TabIndex = 2
        Me.txtTextValueConstant.Text = ""
        '
        'optTextValueConstant
        '
        Me.optTextValueConstant.Location = New System.Drawing.Point(8, 52)
        Me.optTextValueConstant.Name = "optTextValueConstant"
        Me.optTextValueConstant.Size = New System.Drawing.Size(80, 18)
        Me.optTextValueConstant.TabIndex = 1
        Me.optTextValueConstant.Text = "Constant:"
        '
        'optTextValueNone
        '
        Me.optTextValueNone.Location = New System.Drawing.Point(8, 24)
        Me.optTextValueNone.Name = "optTextValueNone"
        Me.optTextValueNone.Size = New System.Drawing.Size(80, 18)
        Me.optTextValueNone.TabIndex = 0
        Me.optTextValueNone.Text = "None"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 108)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Text Alignment:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTextFormulaValid
        '
        Me.lblTextFormulaValid.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTextFormulaValid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTextFormulaValid.Location = New System.Drawing.Point(256, 104)
        Me.lblTextFormulaValid.Name = "lblTextFormulaValid"
        Me.lblTextFormulaValid.Size = New System.Drawing.Size(48, 16)
        Me.lblTextFormulaValid.TabIndex = 3
        Me.lblTextFormulaValid.Text = "Invalid"
        Me.lblTextFormulaValid.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblTextFormulaValid.Visible = False
        '
        'chkShowControlHandles
        '
        Me.chkShowControlHandles.Location = New System.Drawing.Point(16, 56)
        Me.chkShowControlHandles.Name = "chkShowControlHandles"
        Me.chkShowControlHandles.Size = New System.Drawing.Size(176, 16)
        Me.chkShowControlHandles.TabIndex = 1
        Me.chkShowControlHandles.Text = "Show Control Handles to User"
        '
        'txtComponentShapeName
        '
        Me.txtComponentShapeName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComponentShapeName.CaptionSpacing = 4
        Me.txtComponentShapeName.LabelText = "Name:"
        Me.txtComponentShapeName.Location = New System.Drawing.Point(8, 24)
        Me.txtComponentShapeName.MaxLength = 32767
        Me.txtComponentShapeName.Name = "txtComponentShapeName"
        Me.txtComponentShapeName.ReadOnly = False
        Me.txtComponentShapeName.Size = New System.Drawing.Size(320, 24)
        Me.txtComponentShapeName.TabIndex = 0
        Me.txtComponentShapeName.TextboxGridWidth = 8
        '
        'grpAddComponent
        '
        Me.grpAddComponent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpAddComponent.Controls.Add(Me.btnAddComponentTerm1)
        Me.grpAddComponent.Controls.Add(Me.btnAddComponentLabel)
        Me.grpAddComponent.Location = New System.Drawing.Point(8, 248)
        Me.grpAddComponent.Name = "grpAddComponent"
        Me.grpAddComponent.Size = New System.Drawing.Size(136, 88)
        Me.grpAddComponent.TabIndex = 2
        Me.grpAddComponent.TabStop = False
        Me.grpAddComponent.Text = "Add Component"
        '
        'btnAddComponentTerm1
        '
        Me.btnAddComponentTerm1.Location = New System.Drawing.Point(32, 56)
        Me.btnAddComponentTerm1.Name = "btnAddComponentTerm1"
        Me.btnAddComponentTerm1.TabIndex = 1
        Me.btnAddComponentTerm1.Text = "Terminal"
        '
        'btnAddComponentLabel
        '
        Me.btnAddComponentLabel.Location = New System.Drawing.Point(32, 24)
        Me.btnAddComponentLabel.Name = "btnAddComponentLabel"
        Me.btnAddComponentLabel.TabIndex = 0
        Me.btnAddComponentLabel.Text = "Label"
        '
        'btnUnlockComponents
        '
        Me.btnUnlockComponents.Location = New System.Drawing.Point(16, 56)
        Me.btnUnlockComponents.Name = "btnUnlockComponents"
        Me.btnUnlockComponents.Size = New System.Drawing.Size(120, 23)
        Me.btnUnlockComponents.TabIndex = 1
        Me.btnUnlockComponents.Text = "Unlock Components"
        '
        'btnLockComponents
        '
        Me.btnLockComponents.Location = New System.Drawing.Point(16, 24)
        Me.btnLockComponents.Name = "btnLockComponents"
        Me.btnLockComponents.Size = New System.Drawing.Size(120, 23)
        Me.btnLockComponents.TabIndex = 0
        Me.btnLockComponents.Text = "Lock Components"
        '
        'frmDsSmartClone
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(512, 438)
        Me.Controls.Add(Me.grpComponents)
        Me.Controls.Add(Me.btnOpenShape)
        Me.Controls.Add(Me.btnShowProperties)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 472)
        Me.MinimumSize = New System.Drawing.Size(520, 472)
        Me.Name = "frmDsSmartClone"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Smart Clone Designer"
        Me.grpComponents.ResumeLayout(False)
        Me.grpViewComponents.ResumeLayout(False)
        Me.grpShowTextAs.ResumeLayout(False)
        Me.grpComponentProperties.ResumeLayout(False)
        Me.grpShowHide.ResumeLayout(False)
        CType(Me.nudShowHideTerminal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTextValue.ResumeLayout(False)
        CType(Me.nudTextValueTerminal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAddComponent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
