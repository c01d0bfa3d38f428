''' <summary>
''' Import TAC Part Data: the Import TAC page of the parts database workbench (VeltaLiaFormPartsDatabaseTest1) in a
''' window of its own, with the workbench's output and progress bar. Its buttons run the workbench's own handlers: the
''' pricing tool workbook into Src_TacPricingToolParts, then the parts not yet there merged into Pz_Parts with the
''' TAC Parts Ex workbook's data, on the workbench's parts database (VeltaLiaPzMgr.PzConnection).
''' </summary>
Public Class VeltaLiaFormPzMgrImportTac
    Inherits VeltaLiaFormPzMgrTool

    Private ReadOnly mvarWorkbench As New VeltaLiaFormPartsDatabaseTest1

    Public Sub New()
        Me.Text = "Import TAC Parts"
        Me.Size = New Size(780, 560)
        Dim tabTac As New TabControl
        tabTac.SetBounds(12, 12, 750, 275)
        tabTac.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        With mvarWorkbench
            tabTac.TabPages.Add(.tbpImportTac)
            .txtOutput.SetBounds(12, 293, 750, 165)
            .pbStatus.SetBounds(12, 464, 750, 17)
            .txtOutput.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            .pbStatus.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            Me.Controls.AddRange(New Control() {tabTac, .txtOutput, .pbStatus})
        End With
        btnClose.SetBounds(680, 490, 75, 23)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then mvarWorkbench.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
