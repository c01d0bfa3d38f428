' Holds what is known about one software file in plain public fields. A new instance starts not
' found with empty strings, and LoadFromFileNode copies a file node's name, last-modified date
' and, when one is present, WorkPlace Tech version into it and marks it found.
Imports Aldenor.Xml
Imports Aldenor.Windows.Forms
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.UI.Tree.VeltaLiaTreeNode
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Tasks

Namespace Node.SoftwareFiles
Public Class VeltaLiaSoftwareFileInfo

    Public SoftwareFileFound As Boolean
    Public SoftwareFileName As String
    ''' <summary>
    ''' The constructor does not set this field, so it keeps Date's default value until
    ''' LoadFromFileNode runs.
    ''' </summary>
    Public SoftwareFileDate As Date
    Public SoftwareFileAppVersion As String
    Public SoftwareFileNote As String

    Public Sub New()
        Me.SoftwareFileFound = False
        Me.SoftwareFileName = String.Empty
        Me.SoftwareFileAppVersion = String.Empty
        Me.SoftwareFileNote = String.Empty
    End Sub

    Public Sub LoadFromFileNode(ByVal file As VeltaLiaFileNode)

        SoftwareFileFound = True
        ' SoftwareFileNote is not touched here and keeps whatever value it had.
        SoftwareFileName = file.Name.Value
        SoftwareFileDate = file.GetFileLastModifiedDate
        ' An empty version leaves the field unchanged, which on a fresh instance is String.Empty.
        If file.WptVersion.Value <> String.Empty Then
            SoftwareFileAppVersion = file.WptVersion.Value
        End If

    End Sub

End Class
End Namespace
