' Builds a checklist of the files with a vsd, sts, hex or nci extension left in the WorkPlace Tech
' working folder. It decides for each file which project graph node it should be captured into,
' and on OK adds the checked files to those nodes and then empties the folder.
' PopulateApplicationFilesListView runs on Load and reads the control file's RootQtnid and Nodes
' entries. It matches each working file to an entry by base name and compares timestamps with the
' copy already on that node to choose a destination and a message. Each row carries its
' destination in ApplicationFileListViewItem.CopyToNode, and btnOK_Click relies on it before
' calling the controller's Reset and closing the form.
Imports System.Windows.Forms
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Files
Imports Aldenor.IO
Imports Aldenor.Xml
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Graph

Namespace UI.Tools
Public Class frmWorkPlaceTechClose
    ''' <summary>
    ''' List row for one working-folder file, holding the file name, the status message shown beside
    ''' it and the graph node it will be captured into; a Nothing node means the file will not be
    ''' captured.
    ''' </summary>
    Private Class ApplicationFileListViewItem
        Inherits ListViewItem

        Private mvarFileName  As String
        Private mvarMessage   As String = String.Empty
        Private mvarCopyToNode  As VeltaLiaGraphNode

        Public Property FileName() As String
            Get
                Return mvarFileName
            End Get
            Set(ByVal Value As String)
                mvarFileName = Value
            End Set
        End Property
        Public Property Message() As String
            Get
                Return mvarMessage
            End Get
            Set(ByVal Value As String)
                mvarMessage = Value
            End Set
        End Property
        Public Property CopyToNode() As VeltaLiaGraphNode
            Get
                Return mvarCopyToNode
            End Get
            Set(ByVal Value As VeltaLiaGraphNode)
                mvarCopyToNode = Value
            End Set
        End Property

        Sub New()
            MyBase.New()
            ' A new ListViewItem already has SubItems(0) as its own text, so this makes three
            ' entries. RefreshItem fills the first two, which line up with the file name and
            ' message columns.
            SubItems.AddRange(New String() {"", ""})
        End Sub

        Sub New(ByVal strFileName As String, ByVal strMessage As String, _
                ByVal qtnCopyToNode As VeltaLiaGraphNode)
            Me.New()
            Me.FileName = strFileName
            Me.Message = strMessage
            Me.CopyToNode = qtnCopyToNode
            RefreshItem()
        End Sub

        ''' <summary>
        ''' Copies the properties into the row. Rows with a destination start checked and drawn in
        ''' blue, while others keep the default unchecked state and colour. The icon index comes
        ''' from the shared image list, looked up by file name.
        ''' </summary>
        Sub RefreshItem()
            SubItems(0).Text = FileName
            SubItems(1).Text = Message
            Me.ImageIndex = mFileServerImageList.GetTheFileIconIndex(FileName)
            If Not CopyToNode Is Nothing Then
                Me.Checked = True
                SubItems(0).ForeColor = Color.Blue
                SubItems(1).ForeColor = Color.Blue
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Shared by every instance of the form. Its SmallImageList is attached to the list view on
    ''' Load, so the icon indices set in RefreshItem match the images shown.
    ''' </summary>
    Protected Shared mFileServerImageList  As New FileSystemImageList

    '===================================================
    ' Form Event Handlers
    '===================================================
    Private Sub frmWorkPlaceTechClose_Load(ByVal sender As Object, _
                                           ByVal e As System.EventArgs) Handles Me.Load
        ' Restores the saved size, then formats the list view and attaches icons before
        ' PopulateApplicationFilesListView fills it.
        Windows.Forms.SwForm.LoadFormSizeFromIniFile(Me, VeltaLiaGlobals.Current.IniFile)
        lvApplicationFiles.SmallImageList = mFileServerImageList.SmallImageList
        lvApplicationFiles.FormatListView(View.Details, True, False)
        lvApplicationFiles.FormatSetSortingArrows()
        PopulateApplicationFilesListView()
    End Sub

    Private Sub frmWorkPlaceTechClose_FormClosing(ByVal sender As Object, _
                                                  ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Windows.Forms.SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile)
        ' Runs whenever the form closes, whether through OK or otherwise, and drops the
        ' controller's reference to this form.
        WptController.WptCloseForm = Nothing
    End Sub

    ''' <summary>
    ''' Read again from the current project on every access rather than held by the form.
    ''' </summary>
    Public ReadOnly Property WptController() As VeltaLiaWorkPlaceTechController
        Get
            Return VeltaLiaGlobals.Current.CurrentProject.WorkPlaceTechController
        End Get
    End Property
    Private Sub lvApplicationFiles_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvApplicationFiles.ItemChecked
        Dim item  As ApplicationFileListViewItem = e.Item
        ' Stops the user from checking a row that has no destination, so the checked rows used in
        ' btnOK_Click are normally only files that can be captured.
        If item.CopyToNode Is Nothing Then
            item.Checked = False
        End If
    End Sub

    '===================================================
    ' Form Specific Code and Utilities
    '===================================================
    Function PopulateApplicationFilesListView() As String
        ' Rebuilds the list from the working folder and returns the error text from loading the
        ' control file, or an empty string. Each exit path calls EndUpdate to balance BeginUpdate.
        Dim strError  As String = String.Empty

        lvApplicationFiles.BeginUpdate()
            lvApplicationFiles.Clear()
            lvApplicationFiles.Columns.Clear()
            Dim col1  As ColumnHeader = lvApplicationFiles.Columns.Add("File Name", 130, HorizontalAlignment.Left)
            Dim col2  As ColumnHeader = lvApplicationFiles.Columns.Add("", 200)

            '  Load the Control File so that we know which was the original Project Node
            If Not SwFile.FileExists(WptController.WorkPlaceTechControlFileFullPath()) Then
                ' With no control file there is no record of where files came from, so the list
                ' stays empty and no error is reported.
                lvApplicationFiles.EndUpdate()
                Return String.Empty
            End If

            '  Load and Check that it's been formatted properly
            Dim rootQtnid As Integer
            Dim xmlControlFile As System.Xml.XmlDocument = SwXml.Load(WptController.WorkPlaceTechControlFileFullPath(), strError)
            ' If the control file fails to load, the code skips straight to EndUpdate, leaving the
            ' list empty and returning the load error text.
            If xmlControlFile Is Nothing Then
            Else
                Dim rootNode  As VeltaLiaGraphNode = Nothing
                Dim xmlControlRoot As System.Xml.XmlElement = xmlControlFile.DocumentElement
                ' A missing or zero RootQtnid leaves rootNode as Nothing, so files without a
                ' control entry get no destination. For example, RootQtnid="0" makes every
                ' unmatched file an uncapturable row.
                rootQtnid = SwXml.GetAttributeInteger(xmlControlRoot, "RootQtnid", 0)
                If rootQtnid <> 0 Then rootNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.Nodes(rootQtnid)
                Dim xmlControlFileNodes As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlControlFile.DocumentElement, "Nodes", False)
                If xmlControlFileNodes Is Nothing Then
                    lvApplicationFiles.EndUpdate()
                    Return strError
                End If

                ' going to compare last modified of project file with workplace tech file
                ' and add a message for each file so you know either version specific or 
                ' new or browse for file
                Dim strMessage  As String = String.Empty
                Dim qtnCopyToNode  As VeltaLiaGraphNode = Nothing
                Dim rootNodeCount  As Integer = 0
                ' Extensions are compared in lower case, so FAN2.VSD is listed, while files with
                ' any other extension get no row.
                For Each strFileFullPath As String In SwDirectory.DirectoryGetFiles(WptController.WorkPlaceTechFolder(True))
                    Dim strFileName As String = SwFile.FileSpecFileName(strFileFullPath)
                    Dim strShortFileName As String = SwFile.FileSpecWithoutExt(strFileName)
                    Select Case SwFile.FileSpecFileExt(strFileFullPath).ToLower()
                        Case "vsd", "sts", "hex", "nci"

                            ' Matched by base name only, so Fan2.sts matches an entry whose
                            ' FileName is FAN2.vsd.
                            Dim xmlControlFileNode  As System.Xml.XmlElement = FindNodeInControlFile(xmlControlFileNodes, strFileName)

                            If xmlControlFileNode Is Nothing Then
                                ' this is a new file.  if there is a root, then the message should say it will be attached there.
                                If rootNode Is Nothing Then
                                    strMessage = "New file cannot be captured.  " & _
                                                 "Root Node is not specified.  " & _
                                                 "You may need to get this file manually."
                                    qtnCopyToNode = Nothing
                                Else
                                    strMessage = "New file will be captured into " & rootNode.DisplayText.Value
                                    qtnCopyToNode = rootNode
                                End If
                            Else
                                ' A missing Qtnid attribute reads as 0. When the graph gives back
                                ' no node for the id, the row gets no destination.
                                Dim Qtnid As Integer = SwXml.GetAttributeInteger(xmlControlFileNode, "Qtnid", 0)
                                Dim qtnOriginalProjectNode As VeltaLiaGraphNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.Nodes(Qtnid)
                                If qtnOriginalProjectNode Is Nothing Then
                                    strMessage = "The original file cannot be found.  " & _
                                                 "You may need to get this file manually."
                                    qtnCopyToNode = Nothing
                                Else
                                    '  See if the file still exists on the original node.  It may have been deleted...
                                    Dim sqfFileInProject As VeltaLiaFileNode = qtnOriginalProjectNode.FileManager.FindFileByName(strFileName, False)
                                    ' The file is listed in the control file but is no longer on
                                    ' its node, so it is treated as new and captured back into
                                    ' that same node.
                                    If sqfFileInProject Is Nothing Then
                                        strMessage = "New file will be captured into " & qtnOriginalProjectNode.DisplayText.Value
                                        qtnCopyToNode = qtnOriginalProjectNode
                                    Else
                                        ' The working copy is compared with the node's copy. A
                                        ' newer copy (1) or an older one (-1) is captured to the
                                        ' original node, the older with a warning, while an equal
                                        ' time (0) leaves the row with no destination.
                                        Dim intLastWriteComparison As Integer = SwFile.FileCompareLastWriteTime(strFileFullPath, sqfFileInProject.FileFullPath)
                                        Select Case intLastWriteComparison     '  0 = equals, -1 = less than, 1 = greater than
                                            Case 0
                                                strMessage = "The file has not been changed."
                                                qtnCopyToNode = Nothing
                                            Case 1
                                                strMessage = "Updated file will be captured into " & qtnOriginalProjectNode.DisplayText.Value
                                                qtnCopyToNode = qtnOriginalProjectNode
                                            Case -1
                                                strMessage = "WARNING: The modified file is older than the one in the system, but will be captured to " & qtnOriginalProjectNode.DisplayText.Value
                                                qtnCopyToNode = qtnOriginalProjectNode
                                        End Select
                                    End If
                                End If
                            End If

                            Dim li  As New ApplicationFileListViewItem(strFileName, strMessage, qtnCopyToNode)
                            lvApplicationFiles.Items.Add(li)
                            ' Counts the rows that have a destination; the count is used only to
                            ' set the button caption below.
                            If Not li.CopyToNode Is Nothing Then
                                rootNodeCount += 1
                            End If
                    End Select
                Next strFileFullPath
                ' With nothing to capture the button only closes, though the click still clears
                ' the folder of every file it does not list.
                If rootNodeCount = 0 Then btnOK.Text = "Close"
                lvApplicationFiles.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize Or ColumnHeaderAutoResizeStyle.ColumnContent)
                lvApplicationFiles.SortByColumn(0)
            End If
        lvApplicationFiles.EndUpdate()
        Return strError
    End Function

    ''' <summary>
    ''' Returns the first Node child whose FileName attribute has the same base name as strFileName,
    ''' ignoring case and extension, or Nothing when none matches.
    ''' </summary>
    Function FindNodeInControlFile(ByVal xmlNodes As System.Xml.XmlElement, ByVal strFileName As String) As System.Xml.XmlElement
        Dim strFile  As String = SwFile.FileSpecWithoutExt(strFileName).ToLower()
        For Each xmlNode As System.Xml.XmlElement In SwXml.GetChildElements(xmlNodes, "Node")
            If SwFile.FileSpecWithoutExt(SwXml.GetAttributeString(xmlNode, "FileName", "")).ToLower() = strFile Then
                Return xmlNode
            End If
        Next xmlNode
        Return Nothing
    End Function

    '  Loops through all the listviewitems that have been
    '  checked and captures the file using the long filename.
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Windows.Forms.SwForm.HourglassOn(Me)
        Dim intCount  As Integer = 0
        Dim strError  As String = String.Empty
        For Each li  As ApplicationFileListViewItem In lvApplicationFiles.CheckedItems
            If Not li.CopyToNode Is Nothing Then
                Dim strFileName As String = WptController.WorkPlaceTechFolder(True) & li.FileName
                ' Clears the read-only flag, then passes AddFile the path built by appending the
                ' row's file name to the working folder path.
                SwFile.FileSetReadOnly(strFileName, False)
                strError = li.CopyToNode.AddFile(strFileName, Nothing, True)
                ' The first failure ends the click. Files already added stay captured, the folder
                ' is not emptied, the controller is not reset and the form stays open.
                If strError <> String.Empty Then
                    Windows.Forms.SwForm.HourglassOff(Me)
                    VeltaLiaMessageBox.ShowError("Unable to capture file: " & strError)
                    Exit Sub
                End If
                intCount += 1
            End If
        Next li

        Windows.Forms.SwForm.HourglassOff(Me)
        ' The summary appears only when at least one file was captured.
        If intCount > 0 Then
            VeltaLiaMessageBox.ShowMessage(SwString.StrPlural("file", intCount, "s") & " captured back into the Project")
        End If

        ' The working folder is emptied, unchecked files and files with other extensions included,
        ' so unchecked changes are lost here; a listed file with no destination stays, for the
        ' user to get manually as its message says.
        Dim strFiles As String() = SwDirectory.DirectoryGetFiles(WptController.WorkPlaceTechFolder(True))
        If Not strFiles Is Nothing Then
            For Each strFile As String In strFiles
                ' A file is kept only when a listed row with the same name has no destination.
                ' That includes files marked as not changed, as well as those the user must get
                ' manually.
                If lvApplicationFiles.Items.Cast(Of ApplicationFileListViewItem).Any(Function(li) li.CopyToNode Is Nothing AndAlso li.FileName = SwFile.FileSpecFileName(strFile)) Then Continue For
                SwFile.FileSetReadOnly(strFile, False)
                SwFile.FileDelete(strFile, False)
            Next strFile
        End If

        ' Reset runs before Close, so the FormClosing handler then clears WptCloseForm on the
        ' controller read from the current project.
        WptController.Reset()
        Me.Close()
    End Sub

End Class
End Namespace
