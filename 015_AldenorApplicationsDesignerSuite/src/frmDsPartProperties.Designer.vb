Partial Class frmDsPartProperties

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtBomTag As System.Windows.Forms.TextBox
    Friend WithEvents txtPartNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtRange As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtVendor As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtManufacturer As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtNote As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtPdf As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cbxSystem As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowOnBom As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPartNumber As System.Windows.Forms.CheckBox
    Protected WithEvents grpShowOnShape As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowNote As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowRange As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowDescription As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotTypical As System.Windows.Forms.CheckBox
    Friend WithEvents cbxTrade As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tabAccessories As System.Windows.Forms.TabPage
    Friend WithEvents accAccessory1 As Aldenor.Applications.DesignerSuite.uctDsPartPropertiesAccessory
    Friend WithEvents accAccessory2 As Aldenor.Applications.DesignerSuite.uctDsPartPropertiesAccessory
    Friend WithEvents accAccessory3 As Aldenor.Applications.DesignerSuite.uctDsPartPropertiesAccessory
    Friend WithEvents accAccessory4 As Aldenor.Applications.DesignerSuite.uctDsPartPropertiesAccessory
    Friend WithEvents btnPartList As System.Windows.Forms.Button
    Friend WithEvents btnViewPdf As System.Windows.Forms.Button
    Protected WithEvents tabPartInformation As System.Windows.Forms.TabPage
    Public WithEvents TabControl1 As System.Windows.Forms.TabControl
    Protected WithEvents tabTerminals As System.Windows.Forms.TabPage
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents btnCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDsPartProperties))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtBomTag = New System.Windows.Forms.TextBox
        Me.txtPartNumber = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtRange = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtVendor = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtManufacturer = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtNote = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtPdf = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cbxSystem = New System.Windows.Forms.ComboBox
        Me.chkShowOnBom = New System.Windows.Forms.CheckBox
        Me.chkShowPartNumber = New System.Windows.Forms.CheckBox
        Me.grpShowOnShape = New System.Windows.Forms.GroupBox
        Me.chkShowDescription = New System.Windows.Forms.CheckBox
        Me.chkShowRange = New System.Windows.Forms.CheckBox
        Me.chkShowNote = New System.Windows.Forms.CheckBox
        Me.chkNotTypical = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabPartInformation = New System.Windows.Forms.TabPage
        Me.btnViewPdf = New System.Windows.Forms.Button
        Me.btnPartList = New System.Windows.Forms.Button
        Me.cbxTrade = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.tabAccessories = New System.Windows.Forms.TabPage
        Me.tabTerminals = New System.Windows.Forms.TabPage
        Me.accAccessory4 = New Aldenor.Applications.DesignerSuite.uctDsPartPropertiesAccessory
        Me.accAccessory3 = New Aldenor.Applications.DesignerSuite.uctDsPartPropertiesAccessory
        Me.accAccessory2 = New Aldenor.Applications.DesignerSuite.uctDsPartPropertiesAccessory
        Me.accAccessory1 = New Aldenor.Applications.DesignerSuite.uctDsPartPropertiesAccessory
        Me.grpShowOnShape.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabPartInformation.SuspendLayout()
        Me.tabAccessories.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(360, 466)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(440, 466)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Bill of Material Tag:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtBomTag
        '
        Me.txtBomTag.Location = New System.Drawing.Point(128, 24)
        Me.txtBomTag.MaxLength = 8
        Me.txtBomTag.Name = "txtBomTag"
        Me.txtBomTag.Size = New System.Drawing.Size(96, 20)
        Me.txtBomTag.TabIndex = 1
        '
        'txtPartNumber
        '
        Me.txtPartNumber.Location = New System.Drawing.Point(128, 48)
        Me.txtPartNumber.MaxLength = 40
        Me.txtPartNumber.Name = "txtPartNumber"
        Me.txtPartNumber.Size = New System.Drawing.Size(208, 20)
        Me.txtPartNumber.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(54, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Part Number:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtQuantity
        '
        Me.txtQuantity.Location = New System.Drawing.Point(128, 72)
        Me.txtQuantity.MaxLength = 8
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(40, 20)
        Me.txtQuantity.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(75, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Quantity:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(128, 96)
        Me.txtDescription.MaxLength = 60
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(336, 20)
        Me.txtDescription.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(61, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Description:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(80, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "System:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRange
        '
        Me.txtRange.Location = New System.Drawing.Point(128, 144)
        Me.txtRange.MaxLength = 100
        Me.txtRange.Name = "txtRange"
        Me.txtRange.Size = New System.Drawing.Size(208, 20)
        Me.txtRange.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(84, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(42, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Range:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtVendor
        '
        Me.txtVendor.Location = New System.Drawing.Point(128, 168)
        Me.txtVendor.MaxLength = 50
        Me.txtVendor.Name = "txtVendor"
        Me.txtVendor.Size = New System.Drawing.Size(208, 20)
        Me.txtVendor.TabIndex = 16
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(81, 168)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(44, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Vendor:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtManufacturer
        '
        Me.txtManufacturer.Location = New System.Drawing.Point(128, 192)
        Me.txtManufacturer.MaxLength = 50
        Me.txtManufacturer.Name = "txtManufacturer"
        Me.txtManufacturer.Size = New System.Drawing.Size(208, 20)
        Me.txtManufacturer.TabIndex = 18
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(51, 192)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(73, 13)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Manufacturer:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNote
        '
        Me.txtNote.Location = New System.Drawing.Point(128, 216)
        Me.txtNote.MaxLength = 100
        Me.txtNote.Name = "txtNote"
        Me.txtNote.Size = New System.Drawing.Size(208, 20)
        Me.txtNote.TabIndex = 20
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(94, 216)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(33, 13)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Note:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPdf
        '
        Me.txtPdf.Location = New System.Drawing.Point(128, 240)
        Me.txtPdf.MaxLength = 40
        Me.txtPdf.Name = "txtPdf"
        Me.txtPdf.Size = New System.Drawing.Size(120, 20)
        Me.txtPdf.TabIndex = 22
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(42, 240)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(81, 13)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "PDF Cut Sheet:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxSystem
        '
        Me.cbxSystem.Location = New System.Drawing.Point(128, 120)
        Me.cbxSystem.MaxLength = 32
        Me.cbxSystem.Name = "cbxSystem"
        Me.cbxSystem.Size = New System.Drawing.Size(208, 21)
        Me.cbxSystem.TabIndex = 12
        '
        'chkShowOnBom
        '
        Me.chkShowOnBom.Location = New System.Drawing.Point(232, 22)
        Me.chkShowOnBom.Name = "chkShowOnBom"
        Me.chkShowOnBom.Size = New System.Drawing.Size(104, 24)
        Me.chkShowOnBom.TabIndex = 2
        Me.chkShowOnBom.Text = "Show on BOM"
        '
        'chkShowPartNumber
        '
        Me.chkShowPartNumber.Location = New System.Drawing.Point(8, 24)
        Me.chkShowPartNumber.Name = "chkShowPartNumber"
        Me.chkShowPartNumber.Size = New System.Drawing.Size(88, 16)
        Me.chkShowPartNumber.TabIndex = 0
        Me.chkShowPartNumber.Text = "Part Number"
        '
        'grpShowOnShape
        '
        Me.grpShowOnShape.Controls.Add(Me.chkShowDescription)
        Me.grpShowOnShape.Controls.Add(Me.chkShowRange)
        Me.grpShowOnShape.Controls.Add(Me.chkShowNote)
        Me.grpShowOnShape.Controls.Add(Me.chkShowPartNumber)
        Me.grpShowOnShape.Location = New System.Drawing.Point(376, 144)
        Me.grpShowOnShape.Name = "grpShowOnShape"
        Me.grpShowOnShape.Size = New System.Drawing.Size(112, 128)
        Me.grpShowOnShape.TabIndex = 26
        Me.grpShowOnShape.TabStop = False
        Me.grpShowOnShape.Text = "Show on Shape"
        '
        'chkShowDescription
        '
        Me.chkShowDescription.Location = New System.Drawing.Point(8, 48)
        Me.chkShowDescription.Name = "chkShowDescription"
        Me.chkShowDescription.Size = New System.Drawing.Size(80, 16)
        Me.chkShowDescription.TabIndex = 1
        Me.chkShowDescription.Text = "Description"
        '
        'chkShowRange
        '
        Me.chkShowRange.Location = New System.Drawing.Point(8, 70)
        Me.chkShowRange.Name = "chkShowRange"
        Me.chkShowRange.Size = New System.Drawing.Size(80, 22)
        Me.chkShowRange.TabIndex = 2
        Me.chkShowRange.Text = "Range"
        '
        'chkShowNote
        '
        Me.chkShowNote.Location = New System.Drawing.Point(8, 96)
        Me.chkShowNote.Name = "chkShowNote"
        Me.chkShowNote.Size = New System.Drawing.Size(88, 16)
        Me.chkShowNote.TabIndex = 3
        Me.chkShowNote.Text = "Note"
        '
        'chkNotTypical
        '
        Me.chkNotTypical.Location = New System.Drawing.Point(176, 70)
        Me.chkNotTypical.Name = "chkNotTypical"
        Me.chkNotTypical.Size = New System.Drawing.Size(104, 24)
        Me.chkNotTypical.TabIndex = 8
        Me.chkNotTypical.Text = "Not Typical"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tabPartInformation)
        Me.TabControl1.Controls.Add(Me.tabAccessories)
        Me.TabControl1.Controls.Add(Me.tabTerminals)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(512, 448)
        Me.TabControl1.TabIndex = 0
        '
        'tabPartInformation
        '
        Me.tabPartInformation.Controls.Add(Me.btnViewPdf)
        Me.tabPartInformation.Controls.Add(Me.btnPartList)
        Me.tabPartInformation.Controls.Add(Me.Label1)
        Me.tabPartInformation.Controls.Add(Me.txtNote)
        Me.tabPartInformation.Controls.Add(Me.Label6)
        Me.tabPartInformation.Controls.Add(Me.Label5)
        Me.tabPartInformation.Controls.Add(Me.Label9)
        Me.tabPartInformation.Controls.Add(Me.txtPdf)
        Me.tabPartInformation.Controls.Add(Me.txtDescription)
        Me.tabPartInformation.Controls.Add(Me.txtQuantity)
        Me.tabPartInformation.Controls.Add(Me.Label10)
        Me.tabPartInformation.Controls.Add(Me.txtPartNumber)
        Me.tabPartInformation.Controls.Add(Me.cbxTrade)
        Me.tabPartInformation.Controls.Add(Me.cbxSystem)
        Me.tabPartInformation.Controls.Add(Me.Label11)
        Me.tabPartInformation.Controls.Add(Me.chkShowOnBom)
        Me.tabPartInformation.Controls.Add(Me.Label7)
        Me.tabPartInformation.Controls.Add(Me.txtBomTag)
        Me.tabPartInformation.Controls.Add(Me.grpShowOnShape)
        Me.tabPartInformation.Controls.Add(Me.Label2)
        Me.tabPartInformation.Controls.Add(Me.Label3)
        Me.tabPartInformation.Controls.Add(Me.txtRange)
        Me.tabPartInformation.Controls.Add(Me.txtManufacturer)
        Me.tabPartInformation.Controls.Add(Me.chkNotTypical)
        Me.tabPartInformation.Controls.Add(Me.txtVendor)
        Me.tabPartInformation.Controls.Add(Me.Label8)
        Me.tabPartInformation.Controls.Add(Me.Label4)
        Me.tabPartInformation.Location = New System.Drawing.Point(4, 22)
        Me.tabPartInformation.Name = "tabPartInformation"
        Me.tabPartInformation.Size = New System.Drawing.Size(504, 422)
        Me.tabPartInformation.TabIndex = 0
        Me.tabPartInformation.Text = "Part Information"
        '
        'btnViewPdf
        '
        Me.btnViewPdf.Enabled = False
        Me.btnViewPdf.Location = New System.Drawing.Point(256, 240)
        Me.btnViewPdf.Name = "btnViewPdf"
        Me.btnViewPdf.Size = New System.Drawing.Size(72, 20)
        Me.btnViewPdf.TabIndex = 23
        Me.btnViewPdf.Text = "View..."
        '
        'btnPartList
        '
        Me.btnPartList.Location = New System.Drawing.Point(344, 48)
        Me.btnPartList.Name = "btnPartList"
        Me.btnPartList.Size = New System.Drawing.Size(72, 20)
        Me.btnPartList.TabIndex = 5
        Me.btnPartList.Text = "Part List..."
        '
        'cbxTrade
        '
        Me.cbxTrade.Location = New System.Drawing.Point(128, 264)
        Me.cbxTrade.MaxLength = 32
        Me.cbxTrade.Name = "cbxTrade"
        Me.cbxTrade.Size = New System.Drawing.Size(120, 21)
        Me.cbxTrade.TabIndex = 25
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(40, 264)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(82, 13)
        Me.Label11.TabIndex = 24
        Me.Label11.Text = "Installing Trade:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tabAccessories
        '
        Me.tabAccessories.Controls.Add(Me.accAccessory4)
        Me.tabAccessories.Controls.Add(Me.accAccessory3)
        Me.tabAccessories.Controls.Add(Me.accAccessory2)
        Me.tabAccessories.Controls.Add(Me.accAccessory1)
        Me.tabAccessories.Location = New System.Drawing.Point(4, 22)
        Me.tabAccessories.Name = "tabAccessories"
        Me.tabAccessories.Size = New System.Drawing.Size(504, 422)
        Me.tabAccessories.TabIndex = 1
        Me.tabAccessories.Text = "Accessories"
        '
        'tabTerminals
        '
        Me.tabTerminals.Location = New System.Drawing.Point(4, 22)
        Me.tabTerminals.Name = "tabTerminals"
        Me.tabTerminals.Size = New System.Drawing.Size(504, 422)
        Me.tabTerminals.TabIndex = 2
        Me.tabTerminals.Text = "Terminals"
        '
        'accAccessory4
        '
        Me.accAccessory4.DsGlobals = Nothing
        Me.accAccessory4.Location = New System.Drawing.Point(8, 320)
        Me.accAccessory4.Name = "accAccessory4"
        Me.accAccessory4.PartPropertiesForm = Nothing
        Me.accAccessory4.Size = New System.Drawing.Size(480, 96)
        Me.accAccessory4.TabIndex = 3
        Me.accAccessory4.Title = "Accessory #4"
        '
        'accAccessory3
        '
        Me.accAccessory3.DsGlobals = Nothing
        Me.accAccessory3.Location = New System.Drawing.Point(8, 216)
        Me.accAccessory3.Name = "accAccessory3"
        Me.accAccessory3.PartPropertiesForm = Nothing
        Me.accAccessory3.Size = New System.Drawing.Size(480, 96)
        Me.accAccessory3.TabIndex = 2
        Me.accAccessory3.Title = "Accessory #3"
        '
        'accAccessory2
        '
        Me.accAccessory2.DsGlobals = Nothing
        Me.accAccessory2.Location = New System.Drawing.Point(8, 112)
        Me.accAccessory2.Name = "accAccessory2"
        Me.accAccessory2.PartPropertiesForm = Nothing
        Me.accAccessory2.Size = New System.Drawing.Size(480, 96)
        Me.accAccessory2.TabIndex = 1
        Me.accAccessory2.Title = "Accessory #2"
        '
        'accAccessory1
        '
        Me.accAccessory1.DsGlobals = Nothing
        Me.accAccessory1.Location = New System.Drawing.Point(8, 8)
        Me.accAccessory1.Name = "accAccessory1"
        Me.accAccessory1.PartPropertiesForm = Nothing
        Me.accAccessory1.Size = New System.Drawing.Size(480, 104)
        Me.accAccessory1.TabIndex = 0
        Me.accAccessory1.Title = "Accessory #1"
        '
        'frmDsPartProperties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(522, 496)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDsPartProperties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Part Properties"
        Me.grpShowOnShape.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tabPartInformation.ResumeLayout(False)
        Me.tabPartInformation.PerformLayout()
        Me.tabAccessories.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
