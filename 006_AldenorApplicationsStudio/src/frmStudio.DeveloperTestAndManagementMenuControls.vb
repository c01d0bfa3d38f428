' Declares the menu items, toolbar button, separators and splitters that the studio form keeps as
' fields. Each is declared WithEvents, so any method of this class marked Handles on one of them
' is attached to that control's events. The fields start as Nothing until assigned, and assigning
' a new control to a field moves those Handles bindings to the new control.
Imports Aldenor.Qt.UI.AdvancedUI
Imports Aldenor.Qt.UI.Views
Imports Aldenor.Qt.UI.Windows
Imports Aldenor.Qt.UI.Application

Partial Class frmStudio
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Friend scope lets any code in the same assembly reach these items, not only this form.
    ''' </summary>
    Friend WithEvents ScheduleColumnSetupToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuDeveloperRoss As ToolStripMenuItem
    Friend WithEvents mnuDeveloperFileDownload As ToolStripMenuItem
    Friend WithEvents TestToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuDeveloperToggleSeBranchFlag As ToolStripMenuItem
    Friend WithEvents mnuHelpTeamviewer As ToolStripMenuItem
    Friend WithEvents RyanToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuDeveloperRyanTest As ToolStripMenuItem
    Friend WithEvents mnuDeveloperJonBrowserActuators As ToolStripMenuItem
    Friend WithEvents mnuDeveloperJonTest As ToolStripMenuItem
    Friend WithEvents mnuViewCustomScheduleRowNodes As ToolStripMenuItem
    Friend WithEvents mnuToolsUserPartImages As ToolStripMenuItem
    Friend WithEvents mnuDeveloperBobSmartEdge As ToolStripMenuItem
    Friend WithEvents mnuDeveloperDon As ToolStripMenuItem
    Friend WithEvents mnuDeveloperDonBox As ToolStripMenuItem
    Friend WithEvents mnuDonTestCloudServerFunctions As ToolStripMenuItem
    Friend WithEvents mnuHelpServiceEstimating As ToolStripMenuItem
    Friend WithEvents mnuHelpExpressionLanguage As ToolStripMenuItem
    Friend WithEvents mnuViewPropertyNames As ToolStripMenuItem
    Friend WithEvents mnuAdminCloudAccounts As ToolStripMenuItem
    Friend WithEvents mnuDeveloperDonDon As ToolStripMenuItem
    Friend WithEvents mnuAdminEnterpriseServerManagement As ToolStripMenuItem
    Friend WithEvents mnuDonTableLayoutTest As ToolStripMenuItem
    ''' <summary>
    ''' Declaration order here has no effect on docking or stacking; in WinForms that comes from the
    ''' order the splitters are added to their parent's Controls collection.
    ''' </summary>
    Friend WithEvents Splitter3 As Splitter
    Friend WithEvents Splitter2 As Splitter
    Friend WithEvents Splitter1 As Splitter
    Friend WithEvents mnuDeveloperTzWorkbench As ToolStripMenuItem
    Friend WithEvents mnuViewFileSubscriptions As ToolStripMenuItem
    ''' <summary>
    ''' This button is Protected rather than Friend, so forms that derive from frmStudio can reach
    ''' it but other classes in the assembly cannot.
    ''' </summary>
    Protected WithEvents tsbOpenProject As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' The fully qualified name resolves to the same ToolStripSeparator type as the short name used
    ''' on the other separator field.
    ''' </summary>
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeveloperWebServerTestBench As ToolStripMenuItem
    Friend WithEvents mnuDeveloperJonBrowseActuators As ToolStripMenuItem
    Friend WithEvents mnuDeveloperJonBrowseActuators2 As ToolStripMenuItem
    Friend WithEvents JohnToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuDeveloperJohnVSTProject As ToolStripMenuItem
    Friend WithEvents mnuToolsManagementBeta As ToolStripMenuItem
    Friend WithEvents ReportsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuDeveloperBobLaborForcastReport As ToolStripMenuItem
    Friend WithEvents mnuDeveloperBobRevenueForcastReport As ToolStripMenuItem
    Friend WithEvents mnuDeveloperBobSalesForcastReport As ToolStripMenuItem
    Friend WithEvents mnuDeveloperBobBbTester As ToolStripMenuItem
    Friend WithEvents mnuDeveloperBobCms As ToolStripMenuItem
    Friend WithEvents mnuAdminManagementModule As ToolStripMenuItem
    Friend WithEvents mnuDevTaskReports As ToolStripMenuItem
    Friend WithEvents mnuAdminSeparator4 As ToolStripSeparator
    Friend WithEvents mnuAdminTaskScheduler As ToolStripMenuItem
End Class
