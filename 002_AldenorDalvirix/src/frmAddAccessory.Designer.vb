<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddAccessory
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.lvAccessories = New System.Windows.Forms.ListView()
        Me.colPartNumber = New System.Windows.Forms.ColumnHeader()
        Me.colDescription = New System.Windows.Forms.ColumnHeader()
        Me.colDatasheet = New System.Windows.Forms.ColumnHeader()
        Me.colPrice = New System.Windows.Forms.ColumnHeader()
        Me.btnViewPdf = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(561, 345)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(480, 345)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "Update"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'lvAccessories
        '
        Me.lvAccessories.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvAccessories.CheckBoxes = True
        Me.lvAccessories.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colPartNumber, Me.colDescription, Me.colDatasheet, Me.colPrice})
        Me.lvAccessories.FullRowSelect = True
        Me.lvAccessories.HideSelection = False
        Me.lvAccessories.Location = New System.Drawing.Point(12, 11)
        Me.lvAccessories.MultiSelect = False
        Me.lvAccessories.Name = "lvAccessories"
        Me.lvAccessories.Size = New System.Drawing.Size(624, 327)
        Me.lvAccessories.TabIndex = 2
        Me.lvAccessories.UseCompatibleStateImageBehavior = False
        Me.lvAccessories.View = System.Windows.Forms.View.Details
        '
        'colPartNumber
        '
        Me.colPartNumber.Text = "PartNumber"
        Me.colPartNumber.Width = 104
        '
        'colDescription
        '
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 287
        '
        'colDatasheet
        '
        Me.colDatasheet.Text = "Datasheet"
        Me.colDatasheet.Width = 126
        '
        'colPrice
        '
        Me.colPrice.Text = "List Price"
        Me.colPrice.Width = 101
        '
        'btnViewPdf
        '
        Me.btnViewPdf.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnViewPdf.Location = New System.Drawing.Point(12, 344)
        Me.btnViewPdf.Name = "btnViewPdf"
        Me.btnViewPdf.Size = New System.Drawing.Size(109, 23)
        Me.btnViewPdf.TabIndex = 3
        Me.btnViewPdf.Text = "View PDF"
        Me.btnViewPdf.UseVisualStyleBackColor = True
        '
        'frmAddAccessory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(648, 380)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnViewPdf)
        Me.Controls.Add(Me.lvAccessories)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddAccessory"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Accessory"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents lvAccessories As System.Windows.Forms.ListView
    Friend WithEvents colPartNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDatasheet As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnViewPdf As System.Windows.Forms.Button
End Class
