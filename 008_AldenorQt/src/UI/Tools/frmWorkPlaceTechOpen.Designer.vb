Namespace UI.Tools
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWorkPlaceTechOpen
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWorkPlaceTechOpen))
        Me.chkRecursive = New System.Windows.Forms.CheckBox
        Me.btnSelectAll = New System.Windows.Forms.Button
        Me.btnUnselectAll = New System.Windows.Forms.Button
        Me.btnOpenWorkPlaceTech = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.rtf = New System.Windows.Forms.RichTextBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnExportWorkPlaceTech = New System.Windows.Forms.Button
        Me.lvApplicationFiles = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.SuspendLayout()
        '
        'chkRecursive
        '
        Me.chkRecursive.AutoSize = True
        Me.chkRecursive.Checked = True
        Me.chkRecursive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRecursive.Location = New System.Drawing.Point(12, 34)
        Me.chkRecursive.Name = "chkRecursive"
        Me.chkRecursive.Size = New System.Drawing.Size(285, 17)
        Me.chkRecursive.TabIndex = 1
        Me.chkRecursive.Text = "Show Files and Devices in Sub-Folders and Child Items"
        Me.chkRecursive.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.Location = New System.Drawing.Point(12, 212)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAll.TabIndex = 2
        Me.btnSelectAll.Text = "Select All"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnUnselectAll
        '
        Me.btnUnselectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUnselectAll.Location = New System.Drawing.Point(93, 212)
        Me.btnUnselectAll.Name = "btnUnselectAll"
        Me.btnUnselectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnUnselectAll.TabIndex = 3
        Me.btnUnselectAll.Text = "Unselect All"
        Me.btnUnselectAll.UseVisualStyleBackColor = True
        '
        'btnOpenWorkPlaceTech
        '
        Me.btnOpenWorkPlaceTech.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenWorkPlaceTech.Location = New System.Drawing.Point(514, 396)
        Me.btnOpenWorkPlaceTech.Name = "btnOpenWorkPlaceTech"
        Me.btnOpenWorkPlaceTech.Size = New System.Drawing.Size(139, 23)
        Me.btnOpenWorkPlaceTech.TabIndex = 4
        Me.btnOpenWorkPlaceTech.Text = "Open WorkPlace Tech"
        Me.btnOpenWorkPlaceTech.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(637, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "The following list shows the WorkPlace Tech Application files stored in the selec" & _
            "ted folder and the devices associated with that folder:"
        '
        'rtf
        '
        Me.rtf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtf.Location = New System.Drawing.Point(12, 253)
        Me.rtf.Name = "rtf"
        Me.rtf.Size = New System.Drawing.Size(641, 137)
        Me.rtf.TabIndex = 7
        Me.rtf.Text = resources.GetString("rtf.Text")
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'btnExportWorkPlaceTech
        '
        Me.btnExportWorkPlaceTech.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportWorkPlaceTech.Location = New System.Drawing.Point(312, 396)
        Me.btnExportWorkPlaceTech.Name = "btnExportWorkPlaceTech"
        Me.btnExportWorkPlaceTech.Size = New System.Drawing.Size(196, 23)
        Me.btnExportWorkPlaceTech.TabIndex = 8
        Me.btnExportWorkPlaceTech.Text = "Export WorkPlace Tech Project..."
        Me.btnExportWorkPlaceTech.UseVisualStyleBackColor = True
        '
        'lvApplicationFiles
        '
        Me.lvApplicationFiles.AlwaysShowSelection = False
        Me.lvApplicationFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvApplicationFiles.ArrowDownName = ""
        Me.lvApplicationFiles.ArrowUpName = ""
        Me.lvApplicationFiles.CheckBoxes = True
        Me.lvApplicationFiles.ColumnSortingDisabled = False
        Me.lvApplicationFiles.LastColumnClicked = -1
        Me.lvApplicationFiles.Location = New System.Drawing.Point(12, 57)
        Me.lvApplicationFiles.Name = "lvApplicationFiles"
        Me.lvApplicationFiles.Size = New System.Drawing.Size(641, 149)
        Me.lvApplicationFiles.TabIndex = 0
        Me.lvApplicationFiles.UseCompatibleStateImageBehavior = False
        Me.lvApplicationFiles.View = System.Windows.Forms.View.Details
        '
        'frmWorkPlaceTechOpen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(665, 431)
        Me.Controls.Add(Me.btnExportWorkPlaceTech)
        Me.Controls.Add(Me.rtf)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOpenWorkPlaceTech)
        Me.Controls.Add(Me.btnUnselectAll)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.chkRecursive)
        Me.Controls.Add(Me.lvApplicationFiles)
        Me.MinimumSize = New System.Drawing.Size(673, 465)
        Me.Name = "frmWorkPlaceTechOpen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Open WorkPlace Tech Project"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvApplicationFiles As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents chkRecursive As System.Windows.Forms.CheckBox
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnUnselectAll As System.Windows.Forms.Button
    Friend WithEvents btnOpenWorkPlaceTech As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rtf As System.Windows.Forms.RichTextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnExportWorkPlaceTech As System.Windows.Forms.Button
End Class
End Namespace
