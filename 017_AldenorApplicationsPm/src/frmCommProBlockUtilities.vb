' A Windows form that reads a password-protected Access database of controller records into a tree
' and exports the selected node's block data into a copy of a template database. The populate
' button fills tvProBlock with ProBlockTreeNode objects built from the EclypseDB table. The export
' button needs a node chosen in that tree; it picks the node's .DAT project file and copies the
' template to the Save folder. LoadProBlockData then copies block and attribute rows from that
' project file into the copy.
Imports Aldenor.Data.SwDataRow
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types

Public Class frmCommProBlockUtilities
    Private EclypseRoot As String = "C:\Program Files\Eclypse\"
    Private EclypseMdbPath As String = EclypseRoot & "Eclypse.mdb"
    ''' <summary>
    ''' This has no trailing separator, so LocalRoot must begin and end with one: LocalRoot
    ''' "\Site1\" and type "PEM" give "...\Project Files\Site1\PEM.DAT".
    ''' </summary>
    Private EclypseProjectFilesPath As String = EclypseRoot & "Project Files"
    ''' <summary>
    ''' Password for the main database connection; the next field is the password for the per-node
    ''' project .DAT files opened in LoadProBlockData.
    ''' </summary>
    Private EclypsePwd As String = SwString.StrDecrypt("àÌ¨ì" & ChrW(&H9D) & "£Ú", "syd")
    Private EclypseFilePwd As String = SwString.StrDecrypt("àÌ¨ì" & ChrW(&H9D) & "£Û", "syd")
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Rebuilds the tree from scratch; any failure is collected in strErrorMsg and shown once after
    ''' the connection is closed.
    ''' </summary>
    Private Sub btnPopulateProjectTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopulateProjectTree.Click
        Dim strErrorMsg As String = String.Empty
        Dim dbConnection As New SwDbConnection(EclypseMdbPath)
        dbConnection.ConnectionStringExtra = "Jet OLEDB:Database Password=" & EclypsePwd & ";"
        ' Open reports failure through strErrorMsg rather than by throwing, so an open error skips
        ' straight to the close-and-report step.
        Dim dbCommand As SwDbCommand = dbConnection.Open(strErrorMsg)

        If strErrorMsg <> String.Empty Then
        Else
            ' A child can only be attached if its parent row came earlier in this ControllerID
            ' order.
            Dim strSql As String = "SELECT * FROM EclypseDB ORDER BY ControllerID"
            Dim dt As System.Data.DataTable = dbCommand.ExecuteDataTable(strSql, "Nodes", strErrorMsg)
            If dt Is Nothing Then
                strErrorMsg = SwString.StrSqlErrorMsg("Unable to query EclypseDB", strErrorMsg, strSql)
            Else
                tvProBlock.Nodes.Clear()
                'use a hashtable to speed up the parent node find process
                Dim htNodes As New Hashtable

                For Each dr As DataRow In dt.Rows
                    Dim node As New ProBlockTreeNode(dr)
                    node.Text = node.DisplayName
                    ' Hashtable.Add throws if two rows share a LevelStart.
                    htNodes.Add(node.LevelStart, node)

                    ' An empty LinkedLevel makes the node a root.
                    If node.LinkedLevel = String.Empty Then
                        'Top level node
                        tvProBlock.Nodes.Add(node)
                    Else
                        Dim parentnode As ProBlockTreeNode = Nothing
                        If htNodes.ContainsKey(node.LinkedLevel) Then
                            parentnode = htNodes.Item(node.LinkedLevel)
                        Else
                            ' Aborts the whole load at the first orphan; nodes already added stay
                            ' in the tree.
                            strErrorMsg = "Couldn't find node with LevelStart = '" & node.LinkedLevel & _
                                "' in record with LevelStart = '" & node.LevelStart & "'"
                            GoTo CleanUp
                        End If
                        parentnode.Nodes.Add(node)
                    End If
                Next
            End If
        End If
CleanUp:
        ' Reached on every path, including the orphan-node jump.
        dbConnection.Close()
        If strErrorMsg <> String.Empty Then
            MessageBox.Show(strErrorMsg)
        End If
    End Sub

    ''' <summary>
    ''' Tree node carrying the columns of one EclypseDB row, read once at construction; its Text is
    ''' set by the caller, not here.
    ''' </summary>
    Public Class ProBlockTreeNode
        Inherits System.Windows.Forms.TreeNode
        Public DataRow As DataRow
        Public LevelStart, LinkedLevel, DisplayName, [Type], LocalRoot As String
        Public ControllerID As Integer
        Public Sub New(ByVal dr As DataRow)
            LevelStart = GetStringValue(dr, "LevelStart")
            LinkedLevel = GetStringValue(dr, "LinkedLevel")
            DisplayName = GetStringValue(dr, "DisplayName")
            [Type] = GetStringValue(dr, "Type")
            ControllerID = GetIntegerValue(dr, "ControllerID")
            LocalRoot = GetStringValue(dr, "LocalRoot")
        End Sub
    End Class

    Private Sub btnExportBlockDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportBlockDatabase.Click
        Dim strErrorMsg As String = String.Empty
        Dim strOutputFileName As String = String.Empty
        Dim strProjectFileName, strFileName, strFileNameNoExt As String
        ' With no node selected this is Nothing.
        Dim problockNode As ProBlockTreeNode = tvProBlock.SelectedNode
        If problockNode Is Nothing Then
            strErrorMsg = "No node is selected"
            GoTo CleanUp
        End If
        ' MZ2 and PEM map to their own files; every other type, including ASD and LNC, uses
        ' GCM.DAT.
        Select Case problockNode.Type
            Case "MZ2"
                strFileName = "MZ2.DAT"
            Case "PEM"
                strFileName = "PEM.DAT"
            Case "ASD"
                strFileName = "GCM.DAT"
            Case "LNC"
                strFileName = "GCM.DAT"
            Case Else
                strFileName = "GCM.DAT"

        End Select
        strProjectFileName = EclypseProjectFilesPath & problockNode.LocalRoot & strFileName
        If Not SwFile.FileExists(strProjectFileName) Then
            strErrorMsg = "Unable to find source file '" & strProjectFileName & "'"
            GoTo CleanUp
        End If
        Dim strInputFileName As String = SwFile.ApplicationPathWithTrailingSlash & "Resources\PM Comm Utility Collection Template.mdb"
        ' Colons are not allowed in Windows file names, so "AHU:1" is saved as "AHU.1.blk".
        strFileNameNoExt = problockNode.DisplayName.Replace(":", ".")
        strOutputFileName = SwFile.ApplicationPathWithTrailingSlash & "Save\" & strFileNameNoExt & ".blk"
        ' The copied template becomes the destination database that LoadProBlockData fills.
        SwFile.FileCopy(strInputFileName, strOutputFileName, True)
        strErrorMsg = LoadProBlockData(strProjectFileName, strOutputFileName)
        ' Either branch lands on CleanUp, which shows the error or the saved path.
        If strErrorMsg <> String.Empty Then GoTo CleanUp
CleanUp:
        If strErrorMsg <> String.Empty Then
        MessageBox.Show(strErrorMsg)
        Else
            MessageBox.Show("Saved to " & strOutputFileName)
        End If

    End Sub
    ''' <summary>
    ''' Copies every block of a project file, with its attribute values, into the destination
    ''' database; returns an empty string on success, else the first error message. A failure
    ''' part-way leaves already inserted rows in the output file.
    ''' </summary>
    Public Function LoadProBlockData(ByVal strFileName As String, ByVal strOutputFileName As String) As String
        Dim strErrorMsg As String = String.Empty
        Dim dbSourceConnection As SwDbConnection = Nothing
        Dim dbDestConnection As SwDbConnection = Nothing
        Dim dbSourceCommand, dbDestCommand As SwDbCommand
        Dim strSql As String
        dbSourceConnection = New SwDbConnection(strFileName)
        dbSourceConnection.NetProvider = SwDbNetProvider.OleDb
        dbSourceConnection.ConnectionStringExtra = "Jet OLEDB:Database Password=" & EclypseFilePwd & ";"
        dbSourceCommand = dbSourceConnection.Open(strErrorMsg)
        If strErrorMsg <> String.Empty Then
            GoTo CleanUp
        Else
            ' The destination is the unprotected template copy, so no password is added.
            dbDestConnection = New SwDbConnection(strOutputFileName)
            dbDestConnection.NetProvider = SwDbNetProvider.OleDb
            dbDestCommand = dbDestConnection.Open(strErrorMsg)
            If strErrorMsg <> String.Empty Then GoTo CleanUp
            ' The RIGHT JOIN keeps blocks whose BlockType has no BlockTypes entry; their TypeName
            ' comes back null.
            strSql = "SELECT Blocks.BlockID, Blocks.BlockType, BlockTypes.TypeName, Blocks.BlockName " & _
                "FROM BlockTypes RIGHT JOIN Blocks ON BlockTypes.TypeID = Blocks.BlockType"

            Dim dtBlocks As DataTable = dbSourceCommand.ExecuteDataTable(strSql, "Blocks", strErrorMsg)

            If dtBlocks Is Nothing Then
                strErrorMsg = SwString.StrSqlErrorMsg("Unable to get Block List", strErrorMsg, strSql)
            Else
                For Each drBlock As DataRow In dtBlocks.Rows
                    Dim intBlockID As Integer
                    Dim strBlockName As String = String.Empty
                    intBlockID = GetIntegerValue(drBlock, "BlockID")

                    ' Run once per block; the RIGHT JOIN keeps values whose AttribID has no
                    ' Attributes definition.
                    strSql = "SELECT AttribValues.BlockID, Attributes.AttribName, AttribValues.Value" & _
                        ", Attributes.Attribtype FROM Attributes RIGHT JOIN AttribValues ON Attributes.AttribID = AttribValues.AttribID" & _
                        " WHERE AttribValues.BlockID = " & intBlockID

                    ' These SELECTs read the project file; all INSERTs go through
                    ' dbDestConnection.
                    Dim dtAttributes As DataTable = dbSourceCommand.ExecuteDataTable(strSql, "Attributes", strErrorMsg)

                    If dtAttributes Is Nothing Then
                        strErrorMsg = SwString.StrSqlErrorMsg("Unable to get Attribute List", strErrorMsg, strSql)
                        GoTo CleanUp
                    Else
                        ' Stays empty if the block has no NAME attribute.
                        strBlockName = String.Empty
                        For Each drAttrib As DataRow In dtAttributes.Rows
                            Dim strAttribName, strAttribType, strAttribValue As String
                            strAttribName = GetStringValue(drAttrib, "AttribName")
                            strAttribValue = GetStringValue(drAttrib, "Value")
                            strAttribType = GetStringValue(drAttrib, "Attribtype")

                            strSql = "INSERT INTo BlockAttributes (BlockID, AttributeName, AttributeValue, AttributeType) " & _
                                "VALUES (" & SwString.StrSqlParam(intBlockID) & SwString.StrSqlParam(strAttribName) & _
                                SwString.StrSqlParam(strAttribValue) & SwString.StrSqlParam(strAttribType, True) & ")"

                            dbDestConnection.ExecuteNonQuery(strSql, strErrorMsg)
                            If strErrorMsg <> String.Empty Then
                                strErrorMsg = SwString.StrSqlErrorMsg("Unable to INSERT Block", strErrorMsg, strSql)
                                GoTo CleanUp
                            End If

                            ' Names are limited to 8 characters: a 12-character name is first
                            ' crammed, and if that still leaves, say, 10 characters, only the
                            ' first 8 are kept.
                            If strAttribName = "NAME" Then
                                strBlockName = strAttribValue
                                If strBlockName.Length > 8 Then strBlockName = SwString.StrCram(strBlockName)
                                If strBlockName.Length > 8 Then strBlockName = SwString.StrLeft(strBlockName, 8)
                            End If
                        Next

                        ' Written after all of the block's attributes, so an attribute failure
                        ' leaves no Blocks row for that block. The source BlockName column goes
                        ' into BlockTypeIndex through CInt, which throws on a non-numeric value;
                        ' nothing here catches it.
                        strSql = "INSERT INTO Blocks (BlockID, BlockType, BlockTypeIndex, BlockName, IsComplete) VALUES (" & _
                            SwString.StrSqlParam(intBlockID) & _
                            SwString.StrSqlParam(GetStringValue(drBlock, "TypeName")) & _
                            SwString.StrSqlParam(CInt(GetStringValue(drBlock, "BlockName"))) & _
                            SwString.StrSqlParam(strBlockName) & _
                            SwString.StrSqlParam(True, True, True) & ")"

                        dbDestConnection.ExecuteNonQuery(strSql, strErrorMsg)
                        If strErrorMsg <> String.Empty Then
                            strErrorMsg = SwString.StrSqlErrorMsg("Unable to INSERT Block", strErrorMsg, strSql)
                            GoTo CleanUp
                        End If

                    End If
                Next
            End If
        End If
CleanUp:

        ' Either connection may still be Nothing when a jump happens before it is created, such as
        ' a failed source open.
        If Not dbSourceConnection Is Nothing Then
            dbSourceConnection.Close()
        End If

        If Not dbDestConnection Is Nothing Then
            dbDestConnection.Close()
        End If


        Return strErrorMsg

    End Function

End Class
