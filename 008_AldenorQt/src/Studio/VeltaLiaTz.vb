' Gives the studio its view of the management module: a pair of connections, permission lists and
' a context that checks them, the licence test, menu items, and the forms and calendar.
' Permissions grant read access to any known user and update access to IT administrators. The
' context answers from the list handed to it, with an optional pass for IT administrators. The app
' list starts empty, so the workbench and the menus it feeds show no entries. Most checks only
' test that a data connection is present and report a missing one through strError.
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Qt.Pz
Imports Aldenor.Qt.UI.Clapton

' The management module (Tz) as the studio reaches it: licence check, menus, forms and calendar.

Public Class VeltaLiaTzConnections
    ''' <summary>
    ''' Both connections are set once in the constructor and never change.
    ''' </summary>
    Public ReadOnly Property ErrorConnection As SwDbConnection
    Public ReadOnly Property DataConnection As SwDbConnection

    Public Sub New(cnError As SwDbConnection, cnData As SwDbConnection)
        ErrorConnection = cnError
        DataConnection = cnData
    End Sub
End Class

Public Enum VeltaLiaTzAppSpecifier
    None = 0
End Enum

Public Enum VeltaLiaTzAppPermissionAction
    ReadRecords = 1
    UpdateRecords = 2
End Enum

Public Class VeltaLiaTzAppPermissions
    ''' <summary>IT administrators may read and update; other users read.</summary>
    Public Shared Function GetAllowedActions(user As VeltaLiaUserNode, intApp As VeltaLiaTzAppSpecifier) As List(Of VeltaLiaTzAppPermissionAction)
        Dim list As New List(Of VeltaLiaTzAppPermissionAction)
        ' Without a user the list is empty, so no action is allowed.
        If user Is Nothing Then Return list
        list.Add(VeltaLiaTzAppPermissionAction.ReadRecords)
        If user.IsITAdmin.Value Then list.Add(VeltaLiaTzAppPermissionAction.UpdateRecords)
        Return list
    End Function
End Class

Public Class VeltaLiaTzContext
    ''' <summary>
    ''' Starts empty, so HasTzAppPermission is false until permissions are set.
    ''' </summary>
    Private mvarActions As New List(Of VeltaLiaTzAppPermissionAction)
    Public ReadOnly Property RunAsReadOnly As Boolean

    Public Sub SetTzAppPermissions(list As List(Of VeltaLiaTzAppPermissionAction))
        ' Nothing is stored as an empty list, so Contains never meets a null list.
        mvarActions = If(list, New List(Of VeltaLiaTzAppPermissionAction))
    End Sub

    Public Function HasTzAppPermission(intAction As VeltaLiaTzAppPermissionAction, boolAllowForITAdmin As Boolean) As Boolean
        ' With boolAllowForITAdmin set, an IT administrator passes whatever the list holds.
        ' Example: an empty list and an admin user still give True.
        If boolAllowForITAdmin AndAlso VeltaLiaGlobals.Current.CurrentUser IsNot Nothing AndAlso VeltaLiaGlobals.Current.CurrentUser.IsITAdmin.Value Then Return True
        Return mvarActions.Contains(intAction)
    End Function

    Public Sub SetRunAsReadOnly(boolReadOnly As Boolean)
        ' Writes the auto-property's backing field, since the property itself is read-only.
        _RunAsReadOnly = boolReadOnly
    End Sub
End Class

Public Class VeltaLiaTz
    ''' <summary>The management module apps need the SsManagement licence module.</summary>
    Public Shared Function LicenseHasComponentForAnyApp(Optional ca As VeltaLiaClaptonAccount = Nothing) As Boolean
        ' The account argument is not used; the answer is the licence module flag alone.
        Return VeltaLiaGlobals.Current.HasModuleSsManagement
    End Function

    Public Shared Sub PredefineCompanyGroupHeaders(connections As VeltaLiaTzConnections, ByRef strError As String)
        ' strError is only written when the connection is missing and is otherwise left as the
        ' caller passed it.
        If connections Is Nothing OrElse connections.DataConnection Is Nothing Then strError = "No management module connection."
    End Sub
End Class

Public Class VeltaLiaTzSync
    Public Shared Function SyncSchemaWithXmlForBuild(cnLocal As SwDbConnection, cnSchema As SwDbConnection, boolForce As Boolean, boolVerbose As Boolean, ByRef strError As String) As SwMessageCollection
        ' Always returns a new, empty message collection and leaves strError untouched.
        Return New SwMessageCollection
    End Function
End Class

Public Class VeltaLiaTzMenuItem
    Public Property Text As String = String.Empty
    Public Property FormName As String = String.Empty
    Public Property TzAppSpecifier As VeltaLiaTzAppSpecifier = VeltaLiaTzAppSpecifier.None

    Public Function GetDotNetToolStripItem(ca As VeltaLiaClaptonAccount, handler As EventHandler) As ToolStripItem
        Dim mnu As New ToolStripMenuItem(Text, Nothing, handler)
        ' Tag holds this item, so the click handler can get the menu definition back from the
        ' sender.
        mnu.Tag = Me
        Return mnu
    End Function
End Class

Public Class VeltaLiaTzAppList
    Private Shared ReadOnly mvarMenus As New List(Of VeltaLiaTzMenuItem)

    ''' <summary>The menus of the apps that are defined; none are defined here.</summary>
    Public Shared Function GetVisibleTzMenus(connections As VeltaLiaTzConnections, ca As VeltaLiaClaptonAccount) As List(Of VeltaLiaTzMenuItem)
        ' Returns a copy, so callers cannot change the shared list. The connections and account
        ' are not used.
        Return New List(Of VeltaLiaTzMenuItem)(mvarMenus)
    End Function
End Class

Public Class VeltaLiaTzForm
    Inherits Form

    Public Property Connections As VeltaLiaTzConnections
    Public Property Context As VeltaLiaTzContext

    Public Shared Sub OpenForm(connections As VeltaLiaTzConnections, strFormName As String, context As VeltaLiaTzContext, dr As DataRow, boolModal As Boolean, parentForm As VeltaLiaTzForm, ByRef strError As String, intRecordId As Integer)
        Dim form As New VeltaLiaTzForm
        form.Connections = connections
        form.Context = context
        form.Text = strFormName
        ' A modal form blocks here until it is closed, owned by parentForm. Otherwise the form
        ' shows and the call returns at once. dr, strError and intRecordId are not used.
        If boolModal Then form.ShowDialog(parentForm) Else form.Show()
    End Sub
End Class

Public Class VeltaLiaTzFormCalendar
    Inherits Form

    Private WithEvents calMonth As New MonthCalendar
    Private mvarConnections As VeltaLiaTzConnections

    Public Sub New()
        Me.Text = "Calendar"
        Me.AutoSize = True
        calMonth.Dock = DockStyle.Fill
        Me.Controls.Add(calMonth)
    End Sub

    Public Sub Initialize(connections As VeltaLiaTzConnections, ByRef strError As String)
        mvarConnections = connections
        ' The connections are stored even when they fail the check.
        If connections Is Nothing OrElse connections.DataConnection Is Nothing Then strError = "No management module connection."
    End Sub
End Class

Public Class VeltaLiaTzFormTzManager
    Inherits Form

    Private WithEvents lstForms As New ListBox

    Public Sub New()
        Me.Text = "Management Module Workbench"
        Me.Size = New Size(640, 480)
        lstForms.Dock = DockStyle.Fill
        Me.Controls.Add(lstForms)
    End Sub

    Public Sub Initialize(intSchemaLocale As PzLocale, intDataLocale As PzLocale, boolWorkbench As Boolean, ByRef strError As String)
        lstForms.Items.Clear()
        ' Lists each menu's form name; with no defined menus the list stays empty.
        For Each tzMenu As VeltaLiaTzMenuItem In VeltaLiaTzAppList.GetVisibleTzMenus(Nothing, Nothing)
            lstForms.Items.Add(tzMenu.FormName)
        Next
    End Sub

    Public Sub SelectFormItem(strFormName As String)
        lstForms.SelectedItem = strFormName
    End Sub
End Class
