Imports System.ComponentModel
Imports Aldenor.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPdfDownload
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPdfDownload))
        Me.btnRemindMeInAWeek = New System.Windows.Forms.Button()
        Me.btnRemindMeTomorrow = New System.Windows.Forms.Button()
        Me.btnDownloadAndInstall = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblPdfDownloadMessage = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.picDalvirix = New System.Windows.Forms.PictureBox()
        Me.fnbPdfPath = New Aldenor.IO.FolderNameBrowser()
        Me.lblAvailableSpace = New System.Windows.Forms.Label()
        CType(Me.picDalvirix, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnRemindMeInAWeek
        '
        Me.btnRemindMeInAWeek.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnRemindMeInAWeek.Location = New System.Drawing.Point(300, 284)
        Me.btnRemindMeInAWeek.Name = "btnRemindMeInAWeek"
        Me.btnRemindMeInAWeek.Size = New System.Drawing.Size(133, 23)
        Me.btnRemindMeInAWeek.TabIndex = 13
        Me.btnRemindMeInAWeek.Text = "Remind Me Next Week"
        '
        'btnRemindMeTomorrow
        '
        Me.btnRemindMeTomorrow.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnRemindMeTomorrow.Location = New System.Drawing.Point(161, 284)
        Me.btnRemindMeTomorrow.Name = "btnRemindMeTomorrow"
        Me.btnRemindMeTomorrow.Size = New System.Drawing.Size(133, 23)
        Me.btnRemindMeTomorrow.TabIndex = 12
        Me.btnRemindMeTomorrow.Text = "Remind Me Tomorrow"
        '
        'btnDownloadAndInstall
        '
        Me.btnDownloadAndInstall.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnDownloadAndInstall.Location = New System.Drawing.Point(208, 177)
        Me.btnDownloadAndInstall.Name = "btnDownloadAndInstall"
        Me.btnDownloadAndInstall.Size = New System.Drawing.Size(173, 23)
        Me.btnDownloadAndInstall.TabIndex = 11
        Me.btnDownloadAndInstall.Text = "Download and Install Now"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 338)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(482, 23)
        Me.ProgressBar1.TabIndex = 14
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Location = New System.Drawing.Point(12, 322)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(564, 13)
        Me.lblStatus.TabIndex = 15
        Me.lblStatus.Text = "lblStatus"
        Me.lblStatus.Visible = False
        '
        'lblPdfDownloadMessage
        '
        Me.lblPdfDownloadMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPdfDownloadMessage.Location = New System.Drawing.Point(12, 84)
        Me.lblPdfDownloadMessage.Name = "lblPdfDownloadMessage"
        Me.lblPdfDownloadMessage.Size = New System.Drawing.Size(564, 92)
        Me.lblPdfDownloadMessage.TabIndex = 16
        Me.lblPdfDownloadMessage.Text = "There are %1 PDF Cutsheet Information Files available for download.  The total si" & _
            "ze is approximately %2.  Would you like to download these files now?"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(501, 338)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'picDalvirix
        '
        Me.picDalvirix.Image = CType(resources.GetObject("picDalvirix.Image"), System.Drawing.Image)
        Me.picDalvirix.Location = New System.Drawing.Point(12, 12)
        Me.picDalvirix.Name = "picDalvirix"
        Me.picDalvirix.Size = New System.Drawing.Size(157, 62)
        Me.picDalvirix.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picDalvirix.TabIndex = 20
        Me.picDalvirix.TabStop = False
        '
        'fnbPdfPath
        '
        Me.fnbPdfPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbPdfPath.DefaultRootFolderName = ""
        Me.fnbPdfPath.EnableFolderNameEdit = False
        Me.fnbPdfPath.FolderName = ""
        Me.fnbPdfPath.LabelText = "PDF File Folder:"
        Me.fnbPdfPath.Location = New System.Drawing.Point(15, 208)
        Me.fnbPdfPath.Name = "fnbPdfPath"
        Me.fnbPdfPath.OpenDialogTitle = "Select a Folder"
        Me.fnbPdfPath.Size = New System.Drawing.Size(561, 24)
        Me.fnbPdfPath.TabIndex = 21
        '
        'lblAvailableSpace
        '
        Me.lblAvailableSpace.Location = New System.Drawing.Point(103, 235)
        Me.lblAvailableSpace.Name = "lblAvailableSpace"
        Me.lblAvailableSpace.Size = New System.Drawing.Size(261, 13)
        Me.lblAvailableSpace.TabIndex = 22
        Me.lblAvailableSpace.Text = "Available Space:"
        '
        'frmPdfDownload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(588, 373)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblAvailableSpace)
        Me.Controls.Add(Me.fnbPdfPath)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblPdfDownloadMessage)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnRemindMeInAWeek)
        Me.Controls.Add(Me.btnRemindMeTomorrow)
        Me.Controls.Add(Me.btnDownloadAndInstall)
        Me.Controls.Add(Me.picDalvirix)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPdfDownload"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Download PDF Cutsheets"
        CType(Me.picDalvirix, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents btnRemindMeInAWeek As System.Windows.Forms.Button
    Protected WithEvents btnRemindMeTomorrow As System.Windows.Forms.Button
    Protected WithEvents btnDownloadAndInstall As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblPdfDownloadMessage As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents picDalvirix As System.Windows.Forms.PictureBox
    Friend WithEvents fnbPdfPath As Aldenor.IO.FolderNameBrowser
    Friend WithEvents lblAvailableSpace As System.Windows.Forms.Label
End Class
