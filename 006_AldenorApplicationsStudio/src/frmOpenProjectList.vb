' Declares the Windows Forms designer half of a dialog: a constructor that builds the controls, a
' Dispose override that releases them, and the fields that hold each control and some shared list
' state. The constructor must run InitializeComponent before any control field is touched. Dispose
' releases the designer's component container before handing off to the base form. The WithEvents
' control fields let event handlers bind through Handles clauses. The public and private fields
' below them carry project lists, cached list view items and hover state for the form's own code.
Imports Aldenor.App
Imports Aldenor.Data
Imports Aldenor.DeviceCode
Imports Aldenor.IO
Imports Aldenor.Qt
Imports Aldenor.Windows.Forms
Imports System.ComponentModel
Imports Aldenor.Windows.Utilities
Imports System.Data.SqlClient
Imports Aldenor.Qt.Node.Projects
Imports System.Threading
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node
Imports Aldenor

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmOpenProjectList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every WithEvents control field stays Nothing until InitializeComponent assigns it, so any
    ''' code added here that touches a control must come after that call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the container throws, so
        ' the form's own handle and base resources are still released.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing True) and only
            ' if it was ever created; a form with no container components leaves it Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents lets Handles clauses attach to them, and assigning a new
    ''' control to one of these fields moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents lblLocal As System.Windows.Forms.Label
    Friend WithEvents lvLocalProjects As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents colName As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colUpdated As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents btnOpenLocalProject As System.Windows.Forms.Button
    Friend WithEvents lblNetwork As System.Windows.Forms.Label
    Friend WithEvents lvServerProjects As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents colProjectName As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colLastUploaded As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colLastOpened As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents btnOpenNetworkProject As System.Windows.Forms.Button
    Friend WithEvents btnAddToServer As System.Windows.Forms.Button
    Friend WithEvents colCheckedOutBy As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colCheckedOutDate As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents scLists As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnUploadAll As System.Windows.Forms.Button
    Friend WithEvents colTotalFileSize As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents btnDeleteLocalProject As System.Windows.Forms.Button
    Friend WithEvents ttNetwork As System.Windows.Forms.ToolTip
    Friend WithEvents btnSetQuota As System.Windows.Forms.Button
    Friend WithEvents lblLocalFileAlertMax As System.Windows.Forms.Label
    Friend WithEvents lblLocalFileAlertMin As System.Windows.Forms.Label
    Friend WithEvents optShowDiskFreeSpace As System.Windows.Forms.RadioButton
    Friend WithEvents lblTotalLocalFileSize As System.Windows.Forms.Label
    Friend WithEvents txtTotalLocalFileSize As System.Windows.Forms.TextBox
    Friend WithEvents optShowQuotaUsage As System.Windows.Forms.RadioButton
    Friend WithEvents pbLocalFileUsage As Aldenor.Qt.UI.Application.VeltaLiaProgressBar
    Friend WithEvents mnuServerProjectContext As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' Unlike the control fields, this public list has no WithEvents and no initializer, so it
    ''' stays Nothing until something assigns it.
    ''' </summary>
    Public ServerProjects As Qt.Node.Projects.VeltaLiaProjectList
    Friend WithEvents btnHideLocalProjects As System.Windows.Forms.Button
    Friend WithEvents btnViewLocalProjects As System.Windows.Forms.Button
    Friend WithEvents txtFilterServerProjects As System.Windows.Forms.TextBox
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents btnProjectGroups As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents chkIncludeChildProjects As System.Windows.Forms.CheckBox
    Friend WithEvents tvProjectGroups As Aldenor.Qt.UI.Tree.VeltaLiaTreeView
    Friend WithEvents chkShowProjectGroups As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCustomerSite As Qt.VeltaLiaCheckedFlatButton
    Friend WithEvents btnLibrary As Qt.VeltaLiaCheckedFlatButton
    Friend WithEvents btnEstimate As Qt.VeltaLiaCheckedFlatButton
    Friend WithEvents btnJob As Qt.VeltaLiaCheckedFlatButton
    Friend WithEvents btnAll As Qt.VeltaLiaCheckedFlatButton
    Friend WithEvents btnOpenParentProject As System.Windows.Forms.Button
    Friend WithEvents btnCleanupAllServerProjects As System.Windows.Forms.Button
    Friend WithEvents colJobQuoteNumber As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents btnClearFilters As System.Windows.Forms.Button
    Friend WithEvents btnDesignerSuite As Qt.VeltaLiaCheckedFlatButton
    Friend WithEvents btnImportDs2005 As System.Windows.Forms.Button
    Friend WithEvents colLocalJobQuoteNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblCheckedProjectGroupCount As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbxIntersectFilter As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFilterLocalProjects As System.Windows.Forms.TextBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents splProjectGroups As System.Windows.Forms.Splitter
    Friend WithEvents lnkDisconnectedReasons As System.Windows.Forms.Label
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxFilterProjectTemplates As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' A Long starts at zero, so the total reads 0 until a value is stored.
    ''' </summary>
    Public TotalLocalFileSize As Long

    ''' <summary>
    ''' Both this list and the item list below start as Nothing, so readers must check for Nothing
    ''' before enumerating them.
    ''' </summary>
    Public ProjectsInLocalFolderList As VeltaLiaProjectList

    Public LocalProjectListViewItems As List(Of ListViewItem)

    ''' <summary>
    ''' At class level, Dim declares a private field, and it stays Nothing until assigned.
    ''' </summary>
    Dim mvarProjectGroupTreeViewManager As VeltaLiaProjectGroupTreeViewManager

    ''' <summary>
    ''' Both ignore flags start False, so filter handling is active by default until code sets a
    ''' flag.
    ''' </summary>
    Private mvarIgnoreFilterLocalProjects As Boolean = False
    ''' <summary>
    ''' This list is created with the form instance, so unlike the public local item list it is
    ''' never Nothing after construction.
    ''' </summary>
    Private mvarServerProjectListViewItems As New List(Of ListViewItem)
    Private mvarIgnoreFilterServerProjects As Boolean = False
    ''' <summary>
    ''' The timer is created when the form instance is, and a new Windows Forms timer starts
    ''' disabled, so Tick handlers bound through WithEvents fire only after it is enabled.
    ''' </summary>
    Public WithEvents HoverTimer As System.Windows.Forms.Timer = New System.Windows.Forms.Timer

    ''' <summary>
    ''' HoverItem starts as Nothing and DisableHover as False, so hover tracking is enabled from the
    ''' start with no current item.
    ''' </summary>
    Public HoverItem As ListViewItem
    Public DisableHover As Boolean

End Class
