<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctDsPartPropertiesAccessory
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents txtPartNumber As System.Windows.Forms.TextBox
    Friend WithEvents chkShowOnBom As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtManufacturer As System.Windows.Forms.TextBox
    Friend WithEvents txtVendor As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents grpAccessory As System.Windows.Forms.GroupBox
    Friend WithEvents btnPartList As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtQuantity = New System.Windows.Forms.TextBox()
        Me.txtPartNumber = New System.Windows.Forms.TextBox()
        Me.chkShowOnBom = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtManufacturer = New System.Windows.Forms.TextBox()
        Me.txtVendor = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grpAccessory = New System.Windows.Forms.GroupBox()
        Me.btnPartList = New System.Windows.Forms.Button()
        Me.grpAccessory.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(88, 46)
        Me.txtDescription.MaxLength = 60
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(264, 20)
        Me.txtDescription.TabIndex = 2
        Me.txtDescription.Text = ""
        '
        'txtQuantity
        '
        Me.txtQuantity.Location = New System.Drawing.Point(424, 22)
        Me.txtQuantity.MaxLength = 8
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(40, 20)
        Me.txtQuantity.TabIndex = 1
        Me.txtQuantity.Text = ""
        '
        'txtPartNumber
        '
        Me.txtPartNumber.Location = New System.Drawing.Point(88, 22)
        Me.txtPartNumber.MaxLength = 40
        Me.txtPartNumber.Name = "txtPartNumber"
        Me.txtPartNumber.Size = New System.Drawing.Size(168, 20)
        Me.txtPartNumber.TabIndex = 0
        Me.txtPartNumber.Text = ""
        '
        'chkShowOnBom
        '
        Me.chkShowOnBom.Location = New System.Drawing.Point(368, 46)
        Me.chkShowOnBom.Name = "chkShowOnBom"
        Me.chkShowOnBom.Size = New System.Drawing.Size(96, 24)
        Me.chkShowOnBom.TabIndex = 3
        Me.chkShowOnBom.Text = "Show on BOM"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(40, 70)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(44, 16)
        Me.Label7.TabIndex = 30
        Me.Label7.Text = "Vendor:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 16)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Part Number:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(368, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 16)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Quantity:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtManufacturer
        '
        Me.txtManufacturer.Location = New System.Drawing.Point(320, 70)
        Me.txtManufacturer.MaxLength = 50
        Me.txtManufacturer.Name = "txtManufacturer"
        Me.txtManufacturer.Size = New System.Drawing.Size(144, 20)
        Me.txtManufacturer.TabIndex = 5
        Me.txtManufacturer.Text = ""
        '
        'txtVendor
        '
        Me.txtVendor.Location = New System.Drawing.Point(88, 70)
        Me.txtVendor.MaxLength = 50
        Me.txtVendor.Name = "txtVendor"
        Me.txtVendor.Size = New System.Drawing.Size(144, 20)
        Me.txtVendor.TabIndex = 4
        Me.txtVendor.Text = ""
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(240, 70)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(74, 16)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "Manufacturer:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Description:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpAccessory
        '
        Me.grpAccessory.Controls.Add(Me.btnPartList)
        Me.grpAccessory.Controls.Add(Me.txtPartNumber)
        Me.grpAccessory.Controls.Add(Me.Label2)
        Me.grpAccessory.Controls.Add(Me.Label3)
        Me.grpAccessory.Controls.Add(Me.txtQuantity)
        Me.grpAccessory.Controls.Add(Me.txtDescription)
        Me.grpAccessory.Controls.Add(Me.Label4)
        Me.grpAccessory.Controls.Add(Me.Label7)
        Me.grpAccessory.Controls.Add(Me.txtVendor)
        Me.grpAccessory.Controls.Add(Me.txtManufacturer)
        Me.grpAccessory.Controls.Add(Me.Label8)
        Me.grpAccessory.Controls.Add(Me.chkShowOnBom)
        Me.grpAccessory.Location = New System.Drawing.Point(0, 0)
        Me.grpAccessory.Name = "grpAccessory"
        Me.grpAccessory.Size = New System.Drawing.Size(480, 96)
        Me.grpAccessory.TabIndex = 35
        Me.grpAccessory.TabStop = False
        Me.grpAccessory.Text = "Accessory #1"
        '
        'btnPartList
        '
        Me.btnPartList.Location = New System.Drawing.Point(264, 22)
        Me.btnPartList.Name = "btnPartList"
        Me.btnPartList.Size = New System.Drawing.Size(72, 20)
        Me.btnPartList.TabIndex = 33
        Me.btnPartList.Text = "Part List..."
        '
        'uctDsPartPropertiesAccessory
        '
        Me.Controls.Add(Me.grpAccessory)
        Me.Name = "uctDsPartPropertiesAccessory"
        Me.Size = New System.Drawing.Size(480, 96)
        Me.grpAccessory.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
