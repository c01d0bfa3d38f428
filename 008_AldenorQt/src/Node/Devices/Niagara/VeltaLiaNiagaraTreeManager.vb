' Builds a TreeView of a loaded station's node hierarchy. LoadImageList fills an ImageList with
' .gif icons keyed by file name, and BuildStationTree clears the tree and adds one TreeNode per
' node element, recursing through AddStationNodeToTree. Each TreeNode takes its icon from the name
' the Niagara module database gives for the element's class attribute, and keeps its XmlElement in
' Tag.
Option Strict On
Option Explicit On

Imports System
Imports System.Drawing
Imports System.IO.File
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Xml

Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Strings
Imports Aldenor.Conversion
Imports Aldenor.Xml
Imports Aldenor.Currency
Imports Aldenor.HTML

Namespace Node.Devices.Niagara
    Public Class VeltaLiaNiagaraTreeManager

        Private mvarTreeView As TreeView

        Public Property TreeView() As TreeView
            Get
                Return Me.mvarTreeView
            End Get
            Set(ByVal Value As TreeView)
                Me.mvarTreeView = Value
            End Set
        End Property

        Public Sub New(ByVal tv As TreeView)
            Me.TreeView = tv
        End Sub

        ''' <summary>
        ''' Each image that loads is added with its file name as the key; files that fail to load
        ''' are skipped, and the method always returns an empty string.
        ''' </summary>
        Public Function LoadImageList(ByVal imgList As ImageList, ByVal strIconFolderPath As String) As String
            Dim strError As String = String.Empty

            Dim astrFileName() As String = Aldenor.IO.SwDirectory.DirectoryGetFiles(strIconFolderPath, "*.gif")
            If Not (astrFileName Is Nothing) Then
                For Each strFileName As String In astrFileName
                    Dim imgNiagara As Image = Aldenor.Drawing.SwImage.LoadFromFile(strFileName, strError)
                    If Not (imgNiagara Is Nothing) Then
                        imgList.Images.Add(Aldenor.IO.SwFile.FileSpecFileName(strFileName), imgNiagara)
                    End If
                Next
            End If

            Return String.Empty
        End Function

        ''' <summary>
        ''' Checks that the station is loaded and the classes table can be read before clearing the
        ''' tree, so on those failures the existing tree stays as it was. Otherwise the station
        ''' element becomes the single root and its children are added depth first, stopping at the
        ''' first error.
        ''' </summary>
        Public Function BuildStationTree(ByVal station As VeltaLiaNiagaraStationManager) As String
            Dim strError As String = String.Empty

            Dim dbNiagaraModule As VeltaLiaNiagaraJarModuleDatabase = VeltaLiaGlobals.Current.NiagaraJarModuleDatabase
            If Not (station.IsLoaded) Then
                Return "Station is not loaded"
            ElseIf (dbNiagaraModule.ClassesLookupTable Is Nothing) Then
                Return "Unable to get Classes Lookup Table"
            Else
                Me.TreeView.Nodes.Clear()

                Dim tnStation As TreeNode = Me.CreateTreeNodeFromStationNode(station.XmlStation)
                Me.TreeView.Nodes.Add(tnStation)
                For Each xmlChildNode As XmlElement In SwXml.GetChildElementList(station.XmlStation, "node", False)
                    strError = AddStationNodeToTree(xmlChildNode, tnStation)
                    If (strError <> String.Empty) Then Exit For
                Next
                Return strError
            End If
        End Function

        Public Function AddStationNodeToTree(ByVal xmlNode As XmlElement, ByVal tnParent As TreeNode) As String
            Dim strError As String = String.Empty
            Dim tnNode As TreeNode = Me.CreateTreeNodeFromStationNode(xmlNode)
            tnParent.Nodes.Add(tnNode)
            For Each xmlChildNode As XmlElement In SwXml.GetChildElementList(xmlNode, "node", False)
                strError = AddStationNodeToTree(xmlChildNode, tnNode)
                If (strError <> String.Empty) Then Exit For
            Next
            Return strError
        End Function

        Public Function CreateTreeNodeFromStationNode(ByVal xmlNode As XmlElement) As TreeNode
            Dim dbNiagaraModule As VeltaLiaNiagaraJarModuleDatabase = VeltaLiaGlobals.Current.NiagaraJarModuleDatabase

            Dim strName As String = SwXml.GetAttributeString(xmlNode, "name", "")
            Dim strNiagaraFullClassName As String = SwXml.GetAttributeString(xmlNode, "class", "")

            Dim strImage As String = dbNiagaraModule.FindIconShortNameByNiagaraClassName(strNiagaraFullClassName)
            Dim lngImageIndex As Integer = Me.GetImageIndex(strImage)

            Dim tnNode As New TreeNode(strName, lngImageIndex, lngImageIndex)
            ' A missing name or class attribute yields an empty string; Tag keeps the source
            ' element so it can be read back from the tree node.
            tnNode.Tag = xmlNode
            Return tnNode
        End Function

        ''' <summary>
        ''' Looks the icon up by key in the tree's ImageList and returns -1 when the key is absent;
        ''' the TreeView must have an ImageList assigned or this throws.
        ''' </summary>
        Public Function GetImageIndex(ByVal strImageName As String) As Integer
            If (Me.TreeView.ImageList.Images.ContainsKey(strImageName)) Then
                Return Me.TreeView.ImageList.Images.IndexOfKey(strImageName)
            End If

            Return -1
        End Function

    End Class

End Namespace
