' A dialog that asks which items associated with a tree node to copy along with it: files, emails
' and tasks. Initialize must run before the dialog is shown. It enables only the checkboxes for
' kinds the source node has, and restores their last choices from the Dialogs section of the INI
' file. OK writes back only the enabled boxes, so stored choices for kinds the node lacks are left
' untouched. The properties read and set the checkbox states directly.
Imports System
Imports System.Windows.Forms

Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.Forms
Imports Aldenor.IO

Public Class VeltaLiaFormConfirmCopy

#Region " Form initialization "

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

    Public Property CopyFiles() As Boolean
        Get
            Return chkFiles.Checked
        End Get
        Set(ByVal value As Boolean)
            chkFiles.Checked = value
        End Set
    End Property

    Public Property CopyEmails() As Boolean
        Get
            Return chkEmails.Checked
        End Get
        Set(ByVal value As Boolean)
            chkEmails.Checked = value
        End Set
    End Property

    Public Property CopyTasks() As Boolean
        Get
            Return chkTasks.Checked
        End Get
        Set(ByVal value As Boolean)
            chkTasks.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when the node has at least one kind of item. For example, a node with only
    ''' tasks gives True, and a node with none gives False with every box disabled, so the caller
    ''' can skip the dialog.
    ''' </summary>
    Public Function Initialize(ByVal tnSourceNode As VeltaLiaTreeNode) As Boolean
        Dim bFiles As Boolean = False
        Dim bEmails As Boolean = False
        Dim bTasks As Boolean = False
        Dim sClassName As String

        ' The three flags start False and are filled in by HasAssociatedItems.
        tnSourceNode.HasAssociatedItems(bFiles, bEmails, bTasks, True)
        chkFiles.Enabled = bFiles
        chkEmails.Enabled = bEmails
        chkTasks.Enabled = bTasks

        ' Keys use the runtime type name, such as VeltaLiaFormConfirmCopy.Files in section Dialogs.
        sClassName = Me.GetType.Name
        ' A missing key reads as False; disabled boxes keep their designer state.
        If chkFiles.Enabled Then chkFiles.Checked = _
            VeltaLiaGlobals.Current.IniFile.ReadBoolean("Dialogs", sClassName & ".Files", False)
        If chkEmails.Enabled Then chkEmails.Checked = _
            VeltaLiaGlobals.Current.IniFile.ReadBoolean("Dialogs", sClassName & ".Emails", False)
        If chkTasks.Enabled Then chkTasks.Checked = _
            VeltaLiaGlobals.Current.IniFile.ReadBoolean("Dialogs", sClassName & ".Tasks", False)

        If bEmails OrElse bFiles Then Return True
        If bTasks Then Return True
        Return False
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim sClassName As String

        sClassName = Me.GetType.Name
        ' Boolean.ToString stores "True" or "False", which ReadBoolean reads back on the next
        ' Initialize.
        If chkFiles.Enabled Then _
            VeltaLiaGlobals.Current.IniFile.WriteEntry("Dialogs", sClassName & ".Files", chkFiles.Checked.ToString)
        If chkEmails.Enabled Then _
            VeltaLiaGlobals.Current.IniFile.WriteEntry("Dialogs", sClassName & ".Emails", chkEmails.Checked.ToString)
        If chkTasks.Enabled Then _
            VeltaLiaGlobals.Current.IniFile.WriteEntry("Dialogs", sClassName & ".Tasks", chkTasks.Checked.ToString)
    End Sub

    ''' <summary>
    ''' Keeps this box checked: unchecking it sets it back at once, and the second event sees it
    ''' checked and stops.
    ''' </summary>
    Private Sub chkSubFolders_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSubFolders.CheckStateChanged
        If Not chkSubFolders.Checked Then chkSubFolders.Checked = True
    End Sub
End Class
