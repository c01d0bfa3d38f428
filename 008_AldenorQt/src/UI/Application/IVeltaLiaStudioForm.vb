' Declares what a main application window offers other code: two project-closing events, read-only
' access to its tab manager, toolbox manager, tree views, current project and image list, and
' operations to open and close a project and refresh trees and status text.
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.UI.Toolbox
Imports Aldenor.Qt.UI.Tree

Namespace UI.Application
Public Interface IVeltaLiaStudioForm
    ''' <summary>
    ''' ProjectClosing carries FormClosingEventArgs, whose Cancel flag a handler can set.
    ''' ProjectClosed carries FormClosedEventArgs, which has no such flag.
    ''' </summary>
    Event ProjectClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
    Event ProjectClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
    ReadOnly Property TabManager() As VeltaLiaPropertyTabManager
    ReadOnly Property NetworkTreeView() As VeltaLiaTreeView
    ReadOnly Property ToolboxManager() As VeltaLiaToolboxManager
    ReadOnly Property CurrentProject() As VeltaLiaProject
    ReadOnly Property Images() As ImageList
    Sub RefereshNetworkTree()
    Property TreeHistoryManager() As VeltaLiaTreeHistoryManager
    ReadOnly Property ProjectTreeView() As VeltaLiaTreeView
    Sub RefreshAllTreeNodeText(ByVal frmHourglass As Form)
    Sub Open(ByVal qtProject As VeltaLiaProject)
    ''' <summary>
    ''' VB compiles the optional default into each call site, so callers that omit the argument pass
    ''' False, and changing the default needs those callers rebuilt.
    ''' </summary>
    Function CloseProject(Optional ByVal boolDontPromptForConfirmClose As Boolean = False) As Boolean
    Sub UpdateNetworkStatusMessage()
    Sub HideNewsFeedWindow()
    Sub SetStatusBackgroundLabel(ByVal strMessage As String)
End Interface
End Namespace
