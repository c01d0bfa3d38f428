' Holds the designer-declared members of the studio's main window, a Windows Forms form that
' implements IVeltaLiaStudioForm. The menu, tool strip and status strip items are WithEvents
' fields, so handlers elsewhere in the partial class can bind to them with Handles clauses.
' Private fields hold the tree view, toolbox and property tab managers, a recycle bin form, a
' timer, a hidden browser and panel, the loaded project and two FixedPanel settings. The two
' project events are raised only by this class. The P/Invoke to the Win32 GetGuiResources function
' returns how many GDI or USER objects the given process holds, depending on the flag passed.
Option Explicit On

Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Aldenor.Qt
Imports Aldenor.Qt.UI
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Networks
Imports Aldenor.Qt.Define
Imports Aldenor.Qt.DataStructures
Imports Aldenor.Qt.Library
Imports Aldenor.Qt.Cache
Imports Aldenor.Qt.UI.Graphics.Office.Visio
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.UI.Toolbox
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.Rendering
Imports Aldenor.Qt.Node.Schedule.Parts.Tac
Imports Aldenor.Applications.Studio.Version
Imports Aldenor.Applications.Studio.Licensing
Imports Aldenor.Applications.Studio.Definitions
Imports Aldenor.Applications.Studio.Forms.BasicControls
Imports Aldenor.Applications.Studio.Forms.Dialogs
Imports Aldenor.Applications.Studio.Forms.SearchFiles
Imports Aldenor.Applications.Studio.Diagnostics
Imports Aldenor.Applications.Studio.Internet
Imports Aldenor.Applications.Studio.DocumentEvents
Imports Aldenor.Qt.Build.Documents
Imports Aldenor.Applications.Studio.Security
Imports Aldenor.Applications.Studio.USBLicensing
Imports Aldenor.Services.Management

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmStudio
    Inherits System.Windows.Forms.Form
    Implements IVeltaLiaStudioForm

    ''' <summary>
    ''' Because each control field is declared WithEvents, assigning a new control to it moves any
    ''' Handles-bound handlers from the old instance to the new one. Setting the field to Nothing
    ''' leaves those handlers attached to nothing.
    ''' </summary>
    Friend WithEvents ToolStripContainer As System.Windows.Forms.ToolStripContainer
    Friend WithEvents tspMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbForward As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' A MenuStrip becomes the form's main menu only if the form's MainMenuStrip property is set to
    ''' it or it is the first menu strip added. Setting that property lets keyboard menu activation
    ''' reach it.
    ''' </summary>
    Friend WithEvents mspMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenCloseSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileSaveProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintPreviewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilePrintSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewStatusBar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewProjectView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAdmin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' Components added to this container are disposed together when it is disposed. It stays
    ''' Nothing until something creates it, so disposal code must check for Nothing first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents mnuDeveloperActuatorShapeUtilities As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A ToolStripButton only toggles its own Checked state when CheckOnClick is set. Otherwise a
    ''' Click handler has to change it.
    ''' </summary>
    Friend WithEvents tspIncludeExcludeInEstimate As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDeveloperBuildTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsDiagnostic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsDiagnosticSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsDiagnosticExtPropShapeUtilities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeveloperClearPzCache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewIdNumbers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDevGcCollect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsDiagnosticActuatorShapeUtilities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsDiagnosticMfPropertiesExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewFileVersionNumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblMemory As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatusBackground As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuViewFileDocumentState As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperToggleEstCalcFlag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpecialCase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperSteve As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperSteveTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperBob As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperBobPromethiusTestbench As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperJesse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperJesseTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestbenchesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperDsUcTestBench As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperConstellationTestbench As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperEldefen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsCheckForUpdates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewClipboard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbClipboard As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' A ToolStripDropDownButton shows its DropDownItems in a menu when clicked, so connection
    ''' entries are added to that collection rather than to the tool strip.
    ''' </summary>
    Friend WithEvents btnConnection As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuDeveloperConstellationShapeUtilities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsDiagnosticConstellationShapeUtilities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsUserPackages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileRecentProjects As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileFavoriteProjects As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileProjectsSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeveloperClearTreeHistory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsSearchFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperBobTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperAustin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeveloperAustinTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsReports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsReportsSignatures As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The short type name resolves through the System.Windows.Forms import to the same
    ''' ToolStripMenuItem type as the fully qualified fields above.
    ''' </summary>
    Friend WithEvents mnuDeveloperTaskScheduler As ToolStripMenuItem

    'Added To Accomadate IVeltaLiaStudioForm Interface
    Public Event ProjectClosing As IVeltaLiaStudioForm.ProjectClosingEventHandler Implements IVeltaLiaStudioForm.ProjectClosing
    ''' <summary>
    ''' Both events must keep the delegate types declared by IVeltaLiaStudioForm, because Implements
    ''' binds them by exact signature. They fire only where this class calls RaiseEvent.
    ''' </summary>
    Public Event ProjectClosed As IVeltaLiaStudioForm.ProjectClosedEventHandler Implements IVeltaLiaStudioForm.ProjectClosed
    ''' <summary>
    ''' The project and network views each get their own manager instance of the same type.
    ''' </summary>
    Private mvarProjectViewManager As VeltaLiaTreeViewManager
    Private mvarNetworkViewManager As VeltaLiaTreeViewManager
    ''' <summary>
    ''' This is a third field of the same manager type, separate from the two above. The
    ''' declarations alone do not tie it to either one, so code that reads it must allow for
    ''' Nothing.
    ''' </summary>
    Private mvarSelectedManager As VeltaLiaTreeViewManager
    ''' <summary>
    ''' Like the other manager fields, this is Nothing until assigned, so calls through it before
    ''' setup fail with a NullReferenceException.
    ''' </summary>
    Private mvarToolboxManager As VeltaLiaToolboxManager
    Private mvarTabManager As VeltaLiaPropertyTabManager
    ''' <summary>
    ''' The field holds a form, so once it is shown and closed that instance is disposed. It must be
    ''' recreated rather than shown again.
    ''' </summary>
    Private RecycledItemsBin As frmRecycleBin
    'This ImageList is used to store all of the images used for the treeview
    Private tnilImages As ImageList

    ''' <summary>
    ''' The timer is not declared WithEvents, so its Tick event must be wired with AddHandler
    ''' instead of a Handles clause. A handler added that way stays attached until RemoveHandler is
    ''' called.
    ''' </summary>
    Private StatusBarTimer As Timer

    'This panel and Webbrowser are used to hold a window that is used in the background.
    'This is used for the atom feed
    Private BackgroundNewsFeedWebBrowser As WebBrowser
    ''' <summary>
    ''' As with the browser, this field is not declared WithEvents. Navigation and other events must
    ''' be attached with AddHandler, and the control only renders once it is parented to a visible
    ''' container.
    ''' </summary>
    Private BackgroundNewsFeedPanel As Panel
    ''' <summary>
    ''' Defaults to False until something sets it. It must be reset by hand before a new navigation
    ''' if a later check depends on it.
    ''' </summary>
    Private BackgroundNewsFeedNavigationError As Boolean

    ''' <summary>
    ''' This is a public field rather than a property, so any code holding a reference to the form
    ''' can replace the project directly. No setter runs when that happens, so nothing in the form
    ''' is told about the change.
    ''' </summary>
    Public Project As VeltaLiaProject
    ''' <summary>
    ''' Defaults to False when the form is constructed.
    ''' </summary>
    Private ProjectListIsDisplayed As Boolean

    'Fixed panels
    Private fixedPanelMain As FixedPanel
    ''' <summary>
    ''' A FixedPanel value names which SplitContainer panel, Panel1 or Panel2, keeps its size when
    ''' the container resizes, or None for proportional resizing. Both fields start at
    ''' FixedPanel.None, which is the enum's zero value.
    ''' </summary>
    Private fixedPanelRight As FixedPanel

    'Panel hide status

    'Panel collapse properties

    'Determines if a status bar error has been posted

    'Timer that slows down connectivity checks on the status bar

    'Timer that checks for any change to the visio ole object or its application

    <DllImport("User32", EntryPoint:="GetGuiResources")>
    Public Shared Function GetGuiResources(ByVal hProcess As IntPtr, ByVal uiFlags As Integer) As Integer
    End Function

End Class
