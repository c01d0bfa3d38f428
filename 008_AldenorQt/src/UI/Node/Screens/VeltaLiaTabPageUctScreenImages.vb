' A read-only property page that shows one image stored as a managed file of a graph node. The
' picture box shows the proof sheet, the background image or the screen capture, chosen by the
' checked option button. Loading the page, or a change to the proof-sheet or background option,
' clears the box and reloads it through GetImageFullPath. Clicking the picture opens the same file
' with the shell's default handler. The page never reports changes, saves nothing and always
' passes validation.
Imports System.Windows.Forms
Imports System.Drawing

Imports Aldenor.Qt.Node.Graph
Imports Aldenor.IO
Imports Aldenor.Drawing

Namespace UI.Node.Screens

Public Partial Class VeltaLiaTabPageUctScreenImages
    Inherits PropertyTabs.VeltaLiaPropertyPageUserControl

#Region " Windows Form Designer generated code "

    Private Sub VeltaLiaTabPageUctScreenImages_Load(ByVal sender As Object, _
                                                ByVal e As System.EventArgs) Handles MyBase.Load
        SwPictureBox.AutoOptimalSizeMode(pbxImage)
    End Sub

#End Region

    ''' <summary>
    ''' Passes straight through to the base property; GetImageFullPath reads it and gives an empty
    ''' path while it is Nothing.
    ''' </summary>
    Public Shadows Property QtNode() As VeltaLiaGraphNode
        Get
            Return MyBase.QtNode
        End Get
        Set(ByVal value As VeltaLiaGraphNode)
            MyBase.QtNode = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing on this page can be edited, so it is never dirty and saving writes nothing.
    ''' </summary>
    Public Overrides Function IsPageDirty() As Boolean
        Return False
    End Function

    Public Overrides Function LoadPageFromNode() As String
        LoadImage()
        Return String.Empty
    End Function

    Public Overrides Function SavePageToNode() As String
        Return String.Empty
    End Function

    Public Overrides Function ValidatePage() As Boolean
        Return True
    End Function

    Private Sub optImageShowProofSheet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optImageShowProofSheet.CheckedChanged
        LoadImage()
    End Sub

    Private Sub optImageShowBackground_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optImageShowBackground.CheckedChanged
        LoadImage()
    End Sub

    ''' <summary>
    ''' Maps the checked option to a file suffix and asks the node for the managed path with that
    ''' suffix. For example, the proof sheet option gives "_~Proof Sheet.gif". An empty string comes
    ''' back when there is no node, no option is checked or the file does not exist, so callers only
    ''' need to test for empty.
    ''' </summary>
    Private Function GetImageFullPath() As String
        Dim sSuffix As String
        Dim sFile As String

        If QtNode Is Nothing Then
            Return String.Empty
        End If

        sSuffix = String.Empty
        If optImageShowProofSheet.Checked Then
            sSuffix = "_~Proof Sheet.gif"
        ElseIf optImageShowBackground.Checked Then
            sSuffix = "_~Background Image.gif"
        ElseIf optImageShowScreenCapture.Checked Then
            sSuffix = "_~Screen Capture.bmp"
        Else
            Return String.Empty
        End If

        sFile = QtNode.GetManagedFileFullPath(sSuffix, True)
        If Not SwFile.FileExists(sFile) Then Return String.Empty
        Return sFile
    End Function

    ''' <summary>
    ''' The old image is disposed before anything else, so the box is empty whenever the path is
    ''' empty or the load fails.
    ''' </summary>
    Private Sub LoadImage()
        Dim sError As String
        Dim img As Image
        Dim sFile As String

        sError = String.Empty
        If Not pbxImage.Image Is Nothing Then
            pbxImage.Image.Dispose()
            pbxImage.Image = Nothing
        End If

        sFile = GetImageFullPath()
        If sFile = String.Empty Then Exit Sub

        img = SwImage.LoadFromFile(sFile, sError)
        ' The error text in sError is not shown; the box simply stays empty.
        If img Is Nothing Then GoTo LoadImage_Error

        pbxImage.Image = img
        Exit Sub

LoadImage_Error:
        pbxImage.Image = Nothing
        Exit Sub

    End Sub

    Private Sub pbxImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxImage.Click
        Dim sError As String
        Dim sFile As String

        sError = String.Empty
        sFile = GetImageFullPath()
        If sFile = String.Empty Then Exit Sub

        ' Failures such as a file type with no associated program are swallowed, so a click never
        ' raises an error.
        Try
            Process.Start(sFile)
        Catch ex As Exception
        End Try

    End Sub

End Class

End Namespace
