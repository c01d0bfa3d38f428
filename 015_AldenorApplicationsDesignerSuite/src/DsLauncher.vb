' Reads a launcher XML document and exposes the project file path and a folder tree from it.
' Initialize must succeed before the other members are used. RootFolder wraps the first top-level
' Folder element. Each DsLauncherFolder builds its children on first request and passes down a
' backslash-joined path relative to the root.
Imports Aldenor.IO
Imports Aldenor.Xml
Imports System.Xml

Public Class DsLauncher


    Public Property XmlDocument() As XmlDocument

    ''' <summary>
    ''' Returns the load error text when the document could not be loaded, otherwise an empty
    ''' string.
    ''' </summary>
    Public Function Initialize(ByVal strLauncherFileName As String) As String
        Dim strError As String = String.Empty

        XmlDocument = SwXml.Load(strLauncherFileName, strError)
        If XmlDocument Is Nothing Then
            Return strError
        End If

        Return String.Empty
    End Function


    Public Function Ds2FileFullPath() As String
        ' A missing node gives an empty string.
        Return SwXml.SelectSingleNodeInnerText(XmlDocument, "/DesignerSuiteLauncher/Arguments/Ds2FileFullPath", String.Empty)
    End Function

    Public Function RootFolder() As DsLauncherFolder

        ' Only the first matching Folder element is used, and the one-argument constructor leaves
        ' its RelativePath empty.
        Dim xmlRootFolderElement As XmlElement = CType(XmlDocument.SelectSingleNode("/DesignerSuiteLauncher/Folders/Folder"), XmlElement)
        Dim dsLauncherFolder As New DsLauncherFolder(xmlRootFolderElement)

        Return dsLauncherFolder

    End Function

End Class

Public Class DsLauncherFolder

    Public XmlFolder As XmlElement
    Public TreeNode As ProjectTreeNode
    Public RelativePath As String = String.Empty

    Private mvarChildFolders As DsLauncherFolderList

    Public Sub New(ByVal xmlFolder As XmlElement)
        MyBase.New()
        Me.XmlFolder = xmlFolder
    End Sub

    ''' <summary>
    ''' Children of the root get just their Name, and deeper folders are joined to their parent's
    ''' path, so "Pipes" under "Mech" gets "Mech\Pipes".
    ''' </summary>
    Public Sub New(ByVal xmlFolder As XmlElement, ByVal strParentRelativePath As String)
        MyBase.New()
        Me.XmlFolder = xmlFolder
        If strParentRelativePath = String.Empty Then
            RelativePath = Name()
        Else
            RelativePath = strParentRelativePath & "\" & Name()
        End If
    End Sub

    Public Function Name() As String
        Return SwXml.SelectSingleNodeInnerText(XmlFolder, "Properties/Name", String.Empty)
    End Function

    Public Function FullPath() As String
        Return SwXml.SelectSingleNodeInnerText(XmlFolder, "Properties/FullPath", String.Empty)
    End Function

    ''' <summary>
    ''' The list is built once and cached, so later changes to the XML are not reflected in it.
    ''' </summary>
    Public Function ChildFolders() As DsLauncherFolderList

        If mvarChildFolders Is Nothing Then

            mvarChildFolders = New DsLauncherFolderList()

            For Each xmlChildFolder As XmlElement In Me.XmlFolder.SelectNodes("Folders/Folder")
                mvarChildFolders.Add(New DsLauncherFolder(xmlChildFolder, RelativePath))
            Next
        End If

        Return mvarChildFolders

    End Function

End Class

Public Class DsLauncherFolderList
    Inherits List(Of DsLauncherFolder)

End Class
