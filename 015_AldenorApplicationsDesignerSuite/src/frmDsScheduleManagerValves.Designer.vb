Partial Class frmDsScheduleManagerValves
    Inherits Aldenor.Applications.DesignerSuite.frmDsScheduleManager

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
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnConvertValveSchedule As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnConvertValveSchedule = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnOpenSchedule
        '
        Me.btnOpenSchedule.Location = New System.Drawing.Point(120, 40)
        Me.btnOpenSchedule.Size = New System.Drawing.Size(128, 23)
        Me.btnOpenSchedule.Text = "Open Valve Schedule"
        '
        'btnShowFindPart
        '
        Me.btnShowFindPart.Text = "Show Valve Selector"
        '
        'btnShowSchedule
        '
        Me.btnShowSchedule.Text = "Show Valve Schedule"
        '
        'fnbFileName
        '
        Me.fnbFileName.OpenDialogTitle = "Select a Valve Schedule"
        '
        'btnCreateSchedule
        '
        Me.btnCreateSchedule.Location = New System.Drawing.Point(8, 40)
        '
        'btnConvertValveSchedule
        '
        Me.btnConvertValveSchedule.Enabled = False
        Me.btnConvertValveSchedule.Location = New System.Drawing.Point(256, 40)
        Me.btnConvertValveSchedule.Name = "btnConvertValveSchedule"
        Me.btnConvertValveSchedule.Size = New System.Drawing.Size(200, 23)
        Me.btnConvertValveSchedule.TabIndex = 24
        Me.btnConvertValveSchedule.Text = "Convert DS 2002 Valve Schedule"
        '
        'frmDsScheduleManagerValves
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(464, 264)
        Me.Controls.Add(Me.btnConvertValveSchedule)
        Me.Name = "frmDsScheduleManagerValves"
        Me.Text = "Valve Schedule"
        Me.Controls.SetChildIndex(Me.btnCreateSchedule, 0)
        Me.Controls.SetChildIndex(Me.fnbFileName, 0)
        Me.Controls.SetChildIndex(Me.btnConvertValveSchedule, 0)
        Me.Controls.SetChildIndex(Me.grpOptions, 0)
        Me.Controls.SetChildIndex(Me.btnOpenSchedule, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
