' Declares the studio form's control fields: a top tab control; three VeltaLiaTreeView trees
' (project, network, toolbox) and four VeltaLiaPanel fields; toolbar buttons for cut, copy, paste,
' delete, refresh, recycled items and toggling views; and menu items and separators for file,
' view, admin, developer and tools commands. Each field is Friend WithEvents, so any method in the
' class that names one in a Handles clause receives events from whatever object the field holds.
' Assigning a new object to such a field moves those handlers onto it and detaches them from the
' old one. The class derives from Form and implements IVeltaLiaStudioForm, and these fields join
' the members declared in its other parts.
Partial Class frmStudio
    Inherits System.Windows.Forms.Form
    Implements Aldenor.Qt.UI.Application.IVeltaLiaStudioForm

    ''' <summary>
    ''' Friend makes these fields readable and assignable from anywhere in the same assembly.
    ''' Renaming one means updating every Handles clause and reference that uses the old name.
    ''' </summary>
    Friend WithEvents tcTopTabControl As System.Windows.Forms.TabControl
    Friend WithEvents mnuDeveloper As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewNetworkView As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' tvProjectView and tvNetworkView share one type, so a handler tells them apart only by the
    ''' field named in its Handles clause or by comparing the sender.
    ''' </summary>
    Friend WithEvents tvProjectView As Aldenor.Qt.UI.Tree.VeltaLiaTreeView
    Friend WithEvents tvNetworkView As Aldenor.Qt.UI.Tree.VeltaLiaTreeView
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsView As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbToggleProjectView As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbToggleNetworkView As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbToggleToolbox As System.Windows.Forms.ToolStripButton
    Friend WithEvents tvToolbox As Aldenor.Qt.UI.Tree.VeltaLiaTreeView
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pnlToolbox As Aldenor.Qt.UI.Application.VeltaLiaPanel
    Friend WithEvents pnlProjectView As Aldenor.Qt.UI.Application.VeltaLiaPanel
    Friend WithEvents pnlNetworkView As Aldenor.Qt.UI.Application.VeltaLiaPanel
    Friend WithEvents pnlPropertyTabs As Aldenor.Qt.UI.Application.VeltaLiaPanel
    Friend WithEvents tsSeperatorView As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbRecycledItems As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFileNewProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileCloseProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileAddProjectServer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileDownloadAllFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileUploadAllFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileServerSynchSeperator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileCheckOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileCheckIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileCheckoutSeperator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeveloperWorkPlaceTechUtilities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewRecycledItems As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAdminServerConfiguration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileLicense As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileLicenseSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAdminUserManagement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewFileSynchStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeveloperCustomerAccounts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewDeviceDisplayFormats As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuAdminWindowsService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Unlike the fields above, this line and the next use the unqualified name ToolStripMenuItem.
    ''' It resolves only while System.Windows.Forms is imported at file or project level, so
    ''' removing that import breaks just these two declarations.
    ''' </summary>
    Friend WithEvents mnuAdminEmergencyRecover As ToolStripMenuItem
    Friend WithEvents mnuTools As ToolStripMenuItem
End Class
