' Prints or previews one page per screen of the screen container node, showing the screen's name,
' its NiagaraSwid value and an image picked by the radio buttons. The print and preview buttons
' first gather the screens into a list and reset an index. PrintPage then draws the screen at that
' index, advances it and asks for another page until the list is used up. The page holds no
' editable data, so it never reports itself dirty and saving writes nothing.
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Screens
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Drawing
Imports Aldenor.Types

Namespace UI.Node.Screens
Public Class VeltaLiaTabPageUctScreenCollect

    Private Sub VeltaLiaTabPageUctScreenCollect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


    End Sub

#Region "Public Properties"
    Public Overloads Property QtNode() As VeltaLiaGraphNode
        Get
            Return MyBase.QtNode()
        End Get
        Set(ByVal value As VeltaLiaGraphNode)
            MyBase.QtNode() = value
        End Set
    End Property

    Public Function ScreenContainer() As VeltaLiaScreenContainerNode
        ' The graph node is handed back as the screen container, whose child screens
        ' GatherScreensToPrint walks.
        Return Me.QtNode()
    End Function
#End Region

#Region "Overrides"

    Public Overrides Function IsPageDirty() As Boolean
        Return False
    End Function

    Public Overrides Function LoadPageFromNode() As String
        ' This runs on every load from the node, so a reload turns the page back to landscape even
        ' after Page Setup chose portrait.
        PrintDocument1.DefaultPageSettings.Landscape = True
        Return String.Empty
    End Function

    Public Overrides Function SavePageToNode() As String
        Return String.Empty
    End Function

    Public Overrides Function ValidatePage() As Boolean
        Return True
    End Function
#End Region

#Region "Support Functions"

    Private Sub optImageShowProofSheet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optImageShowProofSheet.CheckedChanged

    End Sub

    Private Sub optImageShowBackground_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optImageShowBackground.CheckedChanged

    End Sub
#End Region

    Private Function GetImageFullPath(ByVal screen As VeltaLiaScreenNode) As String
        ' An empty result comes back when there is no node, when no image option is checked, or
        ' when the file is missing.
        If QtNode() Is Nothing Then Return String.Empty

        Dim FileName As String = String.Empty

        If optImageShowProofSheet.Checked Then
            FileName = "_~Proof Sheet.gif"
        ElseIf optImageShowBackground.Checked Then
            FileName = "_~Background Image.gif"
        ElseIf optImageShowScreenCapture.Checked Then
            FileName = "_~Screen Capture.bmp"
        Else
            Return String.Empty
        End If

        ' The fixed file name for the chosen option is resolved to a path kept by that particular
        ' screen.
        FileName = screen.GetManagedFileFullPath(FileName, True)
        If Not SwFile.FileExists(FileName) Then Return String.Empty
        Return FileName
    End Function

    Private ScreensToPrint As New VeltaLiaScreenList
    Private ScreenIndex As Integer
    Private Function GatherScreensToPrint() As Boolean
        ScreensToPrint = New VeltaLiaScreenList
        For Each Screen As VeltaLiaScreenNode In Me.ScreenContainer().GetChildScreens()
            ' With the selected-only option on, screens whose Selected flag is false are skipped;
            ' for example, 5 children with 2 selected give 2 pages.
            If optScreensSelected.Checked AndAlso Not Screen.Selected.Value Then Continue For
            ScreensToPrint.Add(Screen)
        Next

        ' Stopping here keeps the dialogs from opening with an empty list, which PrintPage would
        ' index at position 0.
        If ScreensToPrint.Count = 0 Then
            Call VeltaLiaMessageBox.Show("There are no screens selected to print.", SwMessageType.Information)
            Return False
        End If

        ScreenIndex = 0
        Return True
    End Function

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        If Not GatherScreensToPrint() Then Return

        If PrintDialog1.ShowDialog() <> Global.System.Windows.Forms.DialogResult.OK Then Return

        PrintDocument1.Print()
    End Sub

    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        ' Each print run starts again from the first screen, so a preview followed by printing
        ' from the preview window does not index past the list.
        ScreenIndex = 0
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim ErrorMessage As String = String.Empty
        Dim Screen As VeltaLiaScreenNode = ScreensToPrint(ScreenIndex)
        Dim f As New Font("Arial", 12, FontStyle.Regular)

        e.Graphics.DrawString("Screen Name: " & vbTab & Screen.Name.Value, f, Brushes.Black, 10, 10)
        e.Graphics.DrawString("Swid: " & vbTab & Screen.NiagaraSwid.Value, f, Brushes.Black, 10, 40)

        ' The image is drawn at its own size below the two text lines at y 10 and 40.
        Dim Image As Image = SwImage.LoadFromFile(Me.GetImageFullPath(Screen), ErrorMessage)
        If Not Image Is Nothing Then
            e.Graphics.DrawImage(Image, 10, 70)
            Image.Dispose()
        End If

        f.Dispose()

        ScreenIndex += 1
        ' With 3 screens, the third page leaves the index at 3, and 3 < 3 is false, so printing
        ' stops.
        e.HasMorePages = ScreenIndex < ScreensToPrint.Count
    End Sub

    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint


    End Sub

    Private Sub btnPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintPreview.Click
        If Not GatherScreensToPrint() Then Return

        PrintPreviewDialog1.ShowDialog()
    End Sub

    Private Sub btnPageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPageSetup.Click
        ' The dialog edits the document's default settings, and only OK copies its result back.
        ' Any exception is shown as a message instead of propagating.
        PageSetupDialog1.PageSettings = PrintDocument1.DefaultPageSettings
        Try
            If Me.PageSetupDialog1.ShowDialog() = Global.System.Windows.Forms.DialogResult.OK Then
                PrintDocument1.DefaultPageSettings = Me.PageSetupDialog1.PageSettings
            End If
        Catch Excep As Exception
            MessageBox.Show(Excep.Message)
        End Try
    End Sub

End Class
End Namespace
