' Collects the files that travel with a file node when it is handled as a given software file
' type. Only "WorkPlace Tech Application" yields anything: three compiler file names are built
' from the file's base name, each is looked up through the tree node's data node file manager, and
' each match is tagged and returned. Any other type returns an empty list.
Imports Aldenor.Xml
Imports Aldenor.Windows.Forms
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.Tree.VeltaLiaTreeNode
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Tasks

Namespace Node.SoftwareFiles
Public Class VeltaLiaSoftwareFile

    Public Shared Function GetAssociatedFileList(ByVal tn As VeltaLiaTreeNode, ByVal file As VeltaLiaFileNode, ByVal strSoftwareFileType As String) As VeltaLiaFileList

        Dim files As VeltaLiaFileList
        Dim listTargetFiles As List(Of String)
        Dim strBaseFileName As String
        Dim fileAssociateTo As VeltaLiaFileNode

        files = New VeltaLiaFileList
        listTargetFiles = New List(Of String)

        Select Case strSoftwareFileType
            Case "WorkPlace Tech Application"
                ' Use this logic when checking out a custom appliction file so that it can
                ' grab the associated compiler files.
                strBaseFileName = SwFile.FileSpecWithoutExt(file.GetFileName)
                ' The three candidates share the stem from FileSpecWithoutExt, so a stem of Plant1
                ' gives Plant1.hex, Plant1.sts and Plant1.nci.
                listTargetFiles.Add(strBaseFileName + ".hex")
                listTargetFiles.Add(strBaseFileName + ".sts")
                listTargetFiles.Add(strBaseFileName + ".nci")

                For Each strFileName In listTargetFiles
                    ' Names with no match are skipped, so the result holds zero to three files.
                    fileAssociateTo = tn.DataNode.FileManager.FindFileByName(strFileName, False)
                    If Not fileAssociateTo Is Nothing Then
                        files.Add(fileAssociateTo)
                        ' The Tag is set on the file node object that the lookup returned, so the
                        ' mark stays on that node after this call.
                        fileAssociateTo.Tag = "WorkPlace Tech Compiler File"
                    End If
                Next


            Case Else
                ' Nothing required
        End Select

        ' A new list is always returned, never Nothing, so callers can iterate it without a null
        ' check.
        Return files

    End Function

End Class
End Namespace
