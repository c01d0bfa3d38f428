' Builds a Visio drawing from the blocks in a database file and reports progress and results
' through the parameter object. CreateDocument loads the blocks and groups them by page root. It
' greedily merges adjacent root groups into pages up to a block limit, adds pages for blocks
' without a root and for the index, then lays out the chosen page range. Finally it saves the
' drawing and quits Visio. MzPemPage describes one output page as a type plus an inclusive range
' of slots in the per-root arrays, or an index-page number.
Option Strict Off
Option Explicit On 

Imports Aldenor.Qt
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Windows


Public Class MzPemDocumenter


    ''' <summary>
    ''' Runs the whole job in one call and never throws for load or Visio-creation failures; those
    ''' jump to CreateDocument_Complete, which shows the error and still stores the message log in
    ''' params.Messages.
    ''' </summary>
    Public Shared Sub CreateDocument(ByVal params As Aldenor.Qt.PmToBeMoved.PmAsdBlockDocumenterParameters)
        Dim m As SwMessageCollection
        Dim ErrorMessage As String = String.Empty

        Dim BlocksWithPageRoots() As VeltaLiaAsdBlockList
        Dim BlockPageRootNodes() As VeltaLiaAsdBlockNode
        Dim BlockPageRootNodeList As VeltaLiaAsdBlockList
        Dim VisioDoc As PmVisioDocument
        Dim BlockRootNodes As VeltaLiaAsdBlockList
        Dim i As Integer, k As Integer
        Dim BlocksWithPageRootsTemp As VeltaLiaAsdBlockList
        Dim BlocksWithPageRootsMisc As VeltaLiaAsdBlockList
        Dim BlockManager As VeltaLiaAsdBlockManager
        Dim PageType As MzPemPage.MzPemPageType
        Dim HasVeoGroupsPage As Boolean

        m = New SwMessageCollection
        m.AddMessage("Creating Visio Document for '" & SwFile.FileSpecFileName(params.DatabaseFileName) & "'")
        m.IndentLevel += 1

        ' DoEvents after each status or progress change lets the form repaint during this long
        ' synchronous run.
        If (Not params.StatusTextbox Is Nothing) Then params.StatusTextbox.Text = "Processing '" & SwFile.FileSpecFileName(params.DatabaseFileName) & "'"
        Application.DoEvents()

        ' Load Block Manager
        BlockManager = New VeltaLiaAsdBlockManager(params.BlockFormat, params.DatabaseFileName)

        ' EnsureAllIsLoaded returns an empty string on success; any other text aborts before Visio
        ' is started.
        ErrorMessage = BlockManager.EnsureAllIsLoaded

        If (ErrorMessage <> String.Empty) Then
            GoTo CreateDocument_Complete
        End If
        BlocksWithPageRootsTemp = BlockManager.BlockList

        ' Validate
        Dim pointerMessages As SwMessageCollection = BlocksWithPageRootsTemp.ValidatePointerValues
        ' Bad pointers are only recorded as a warning in m. ErrorMessage is reassigned before the
        ' final check, so this does not stop the run.
        If (pointerMessages.Count > 0) Then
            ErrorMessage = "There are invalid pointer values"
            m.AddMessage(ErrorMessage, SwMessageType.Warning)
            m.AddList(pointerMessages, 1)

        End If


        ' Also fills BlockPageRootNodeList and BlockRootNodes through its arguments; the page-root
        ' list drives all the array sizing and page merging below.
        Dim graphMessages As SwMessageCollection = BlocksWithPageRootsTemp.CreateBlockGraph(BlockManager, params.BlockFormat, BlockPageRootNodeList, BlockRootNodes)

        Dim visVeoGroupCount As Integer

        ' Find the VEO Groups
        If (params.BlockFormat = VeltaLiaAsdBlockFormat.Minimal) Then
            Dim mgr As New SwDbConnection(params.DatabaseFileName)
            Dim sql As String = "SELECT COUNT(*) FROM VeoGroups"
            ' Only the Minimal format checks the VeoGroups table, so HasVeoGroupsPage stays False
            ' for other formats. A query error is discarded and treated as zero groups.
            visVeoGroupCount = mgr.ExecuteScalarInteger(sql, ErrorMessage)
            If ErrorMessage <> String.Empty Then ErrorMessage = String.Empty
            HasVeoGroupsPage = Not (visVeoGroupCount = 0)
        End If

        params.AddVeoGroupsPage = HasVeoGroupsPage
        ' Passing Nothing as the root collects the blocks that belong to no page root; these go to
        ' the misc slot.
        BlocksWithPageRootsMisc = BlocksWithPageRootsTemp.GetBlocksWithPageRoot(Nothing, True)

        ' The following code works around a Visio bug that occurs when there are over 20 Pages in a Visio File
        ' The bug is not reproducable.
        ' The work around is simply to collect all the MISC blocks to the end of the Block array
        Dim MiscPageXCount As Integer = CInt(Math.Ceiling(BlocksWithPageRootsMisc.Count / EstimatedMiscBlocksPerColumn))
        Dim IndexPagesXCount As Integer = 0
        If (params.AddIndexPage) Then IndexPagesXCount = PmVisioDocument.LayoutVisioMergedIndexColumnCount(params, HasVeoGroupsPage)

        Dim tempMiscCount As Integer = MiscPageXCount + IndexPagesXCount

        VisioDoc = New PmVisioDocument(params.VisioTemplateFileName)

        ErrorMessage = VisioDoc.CreateDocument
        If ErrorMessage <> "" Then GoTo CreateDocument_Complete

        VisioDoc.RouteStyle = 4


        ' Layout the page data lists
        PmVisioPageParameters.BlockVerticalSpacing = params.VerticalSpacing

        ' Slot 0 is unused and slots 1..Count hold the roots. One extra slot is added only when
        ' misc blocks exist, e.g. 5 roots plus misc gives arraySize 6. The arrays then run 0..7
        ' and the misc group sits at UBound - 1 = 6 = arraySize, the slot the misc page refers to.
        Dim arraySize As Integer = BlockPageRootNodeList.Count + Math.Min(1, BlocksWithPageRootsMisc.Count)
        ReDim BlocksWithPageRoots(arraySize + 1)
        ReDim BlockPageRootNodes(arraySize + 1)

        For i = 1 To BlockPageRootNodeList.Count
            BlockPageRootNodes(i) = BlockPageRootNodeList.Item(i - 1)
            BlocksWithPageRoots(i) = BlocksWithPageRootsTemp.GetBlocksWithPageRoot(BlockPageRootNodeList.Item(i - 1), True)
        Next i


        If BlocksWithPageRootsMisc.Count > 0 Then
            ' A Nothing root node marks the misc slot, so the page-number pass below skips it.
            BlockPageRootNodes(UBound(BlocksWithPageRoots) - 1) = Nothing
            BlocksWithPageRoots(UBound(BlocksWithPageRoots) - 1) = BlocksWithPageRootsMisc
        End If


        'Redim the pages to page counts if they are exceed the maxmimum per page
        Dim Pages As New Collection
        Dim EndPage As Integer
        Dim CurrentPageCount As Integer
        Dim tempPage As MzPemPage

        ' Greedy merge: extend the page with following roots while the running block total stays
        ' at or below MaxBlocksPerPage. With counts 3,4,5 and a limit of 8, roots 1-2 (7 blocks)
        ' form one page and root 3 its own. A single root over the limit still gets a page of its
        ' own.
        For CurrentPageXStart As Integer = 1 To BlockPageRootNodeList.Count
            Dim CurrentPageCountTemp As Integer
            EndPage = CurrentPageXStart
            CurrentPageCount = BlocksWithPageRoots(CurrentPageXStart).Count

            For CurrentPageXEnd As Integer = CurrentPageXStart + 1 To BlockPageRootNodeList.Count
                CurrentPageCountTemp = CurrentPageCount + BlocksWithPageRoots(CurrentPageXEnd).Count

                If CurrentPageCountTemp > params.MaxBlocksPerPage Then
                    Exit For
                End If
                EndPage = CurrentPageXEnd
                CurrentPageCount = CurrentPageCount + BlocksWithPageRoots(CurrentPageXEnd).Count
            Next

            If params.WarningLevel >= 3 Then
                m.AddMessage("Merged Pages " & CurrentPageXStart.ToString & " to " & EndPage.ToString & " together with " & CurrentPageCount.ToString & " total blocks")
            End If

            tempPage = New MzPemPage(CurrentPageXStart, EndPage)
            Pages.Add(tempPage)
            ' Assigning the loop variable makes the following Next resume at EndPage + 1, so each
            ' root lands in exactly one merged page.
            CurrentPageXStart = EndPage

        Next CurrentPageXStart

        If BlocksWithPageRootsMisc.Count > 0 Then
            ' When misc and index columns together total four or fewer, one page holds both.
            ' Otherwise the misc page is followed by separate index pages, numbered 1..N through
            ' their start and end.
            If (tempMiscCount <= 4) Then
                Pages.Add(New MzPemPage(MzPemPage.MzPemPageType.BlockMiscAndIndexPage, arraySize, arraySize))
            Else
                Pages.Add(New MzPemPage(MzPemPage.MzPemPageType.BlockMiscPage, arraySize, arraySize))
                If (params.AddIndexPage) Then
                    For i = 1 To PmVisioDocument.LayoutVisioMergedIndexPageCount(params, HasVeoGroupsPage)
                        Pages.Add(New MzPemPage(MzPemPage.MzPemPageType.BlockIndexPage, i, i))
                    Next i
                End If
            End If
        Else
            If (params.AddIndexPage) Then
                For i = 1 To PmVisioDocument.LayoutVisioMergedIndexPageCount(params, HasVeoGroupsPage)
                    Pages.Add(New MzPemPage(MzPemPage.MzPemPageType.BlockIndexPage, i, i))
                Next i
            End If
        End If

        ' Writes each page's 1-based position in Pages into every non-Nothing root node in its
        ' slot range, before any layout runs.
        For i = 1 To Pages.Count
            Dim p As MzPemPage = Pages.Item(i)
            k = p.PageIndexStart
            While k <= p.PageIndexEnd
                If Not (BlockPageRootNodes(k) Is Nothing) Then
                    BlockPageRootNodes(k).LayoutPageNumber = i
                End If
                k = k + 1
            End While
        Next

        params.PbPages.Value = 0

        params.PbPages.Maximum = Pages.Count

        Dim TotalPageCount As Integer = Pages.Count
        params.VisioPageCount = TotalPageCount


        ' A PageStart or PageEnd of 0 means no limit, and PageEnd is clamped to the page count,
        ' e.g. PageEnd 50 with 12 pages lays out pages 1-12. TotalPageCount still reports every
        ' page.
        Dim tempStartPageNumber As Integer = SwInteger.IIf(params.PageStart = 0, 1, params.PageStart)
        Dim tempEndPageNumber As Integer = SwInteger.IIf(params.PageEnd = 0, Pages.Count, Math.Min(params.PageEnd, Pages.Count))

        For CurrentPageNumber As Integer = tempStartPageNumber To tempEndPageNumber
            params.PbPages.Value = CurrentPageNumber
            Application.DoEvents()

            ' Layout the page

            Dim tempPageTitle As String

            tempPage = Pages.Item(CurrentPageNumber)
            tempPageTitle = "PAGE #" & CurrentPageNumber.ToString

            Dim pageLayoutParameters As New PmVisioDocument.LayoutVisioPageParameters(params.BlockFormat, BlocksWithPageRootsTemp, BlocksWithPageRoots, BlockPageRootNodes, tempPage.PageIndexStart, tempPage.PageIndexEnd, tempPageTitle, CurrentPageNumber, TotalPageCount, params.SystemName, params.MaximumColumns, params.ShowBlockNotes, params.MinimizeParameters, params.ShowConnectors, params.StatusTextbox, params.PbBlocks, params.DatabaseFileName)

            With pageLayoutParameters
                .TitleBlockJobNumber = params.TitleBlockJobNumber
                .TitleBlockFileName = params.TitleBlockFileName
                .TitleBlockSystemName = params.TitleBlockSystemName
                .RouterColorStreetsAndAvenues = params.RouterColorStreetsAndAvenues
                .RouterUsePmRouter = params.RouterUsePmRouter
                .WarningLevel = params.WarningLevel
            End With

            ' VEO tables are read only for pages that carry the index, and only when VEO groups
            ' were found. A load failure is logged as an error and layout continues.
            If (HasVeoGroupsPage AndAlso (tempPage.PageType = MzPemPage.MzPemPageType.BlockIndexPage OrElse tempPage.PageType = MzPemPage.MzPemPageType.BlockMiscAndIndexPage)) Then
                pageLayoutParameters.VeoInfo = New PmToBeMoved.VeoInfo(10)
                ErrorMessage = pageLayoutParameters.VeoInfo.LoadFromDatabaseVeoTables(params.DatabaseFileName, False)
                If (ErrorMessage <> String.Empty) Then
                    m.AddMessage("Unable to Load VEO Tables from database: " & ErrorMessage, SwMessageType.Error)
                End If
            End If

            Select Case tempPage.PageType
                Case MzPemPage.MzPemPageType.BlockPage
                    m.AddList(VisioDoc.LayoutVisioPage(pageLayoutParameters))

                Case MzPemPage.MzPemPageType.BlockMiscPage
                    m.AddList(VisioDoc.LayoutVisioPage(pageLayoutParameters))

                Case MzPemPage.MzPemPageType.BlockIndexPage
                    pageLayoutParameters.AddVeoGroupsToIndexPage = HasVeoGroupsPage
                    m.AddList(VisioDoc.LayoutVisioMergedIndexPage(pageLayoutParameters, tempPage.PageIndexStart))

                Case MzPemPage.MzPemPageType.BlockMiscAndIndexPage
                    ' Reserves columns on the right for the index, which is then drawn onto the
                    ' same Visio page the misc layout just created.
                    pageLayoutParameters.ReserveRightColumnCount = IndexPagesXCount
                    m.AddList(VisioDoc.LayoutVisioPage(pageLayoutParameters))
                    pageLayoutParameters.AddVeoGroupsToIndexPage = HasVeoGroupsPage
                    m.AddList(VisioDoc.LayoutVisioMergedIndexPage(pageLayoutParameters, 1, pageLayoutParameters.VisioPage))

            End Select

            ' The IDs and sub-page count are read back from the layout parameters after layout and
            ' recorded once per laid-out page.
            Dim visioProp As New PmToBeMoved.PmAsdBlockDocumenterVisioPageProperties
            visioProp.PageNumber = CurrentPageNumber
            visioProp.VisioPageID = pageLayoutParameters.VisioPageID
            visioProp.TBShapeID = pageLayoutParameters.TBShapeID
            visioProp.SubPageCount = pageLayoutParameters.SubPageCount
            params.VisioPageProperties.Add(visioProp)

            GC.Collect()

        Next CurrentPageNumber

        params.PbPages.Value = params.PbPages.Maximum
        Application.DoEvents()

        ' Completes the document only after every selected page is laid out.
        VisioDoc.FinishDocument()

        ' Set the Visio Window to the first page
        Try
            ' A failure to switch the active window to page 1 is ignored.
            VisioDoc.VisApp.ActiveWindow.Page = VisioDoc.VisDoc.Pages.Item(1)
        Catch
        End Try

        If (Not params.StatusTextbox Is Nothing) Then params.StatusTextbox.Text = "Saving File..."
        Application.DoEvents()

        ' Save and Quit Visio
        Try
            ' The document's save format is set through Version just before SaveAs. A save failure
            ' is shown to the user and logged, and does not stop the quit below.
            VisioDoc.VisDoc.Version = Microsoft.Office.Interop.Visio.VisDocVersions.visVersion60
            VisioDoc.VisDoc.SaveAs(params.OutputVisioFileName)
            If params.WarningLevel >= 2 Then
                m.Add(New SwMessage("Saved to '" & params.OutputVisioFileName & "'"))
            End If
        Catch exCreateVisioDocument As Exception
            MessageBox.Show(exCreateVisioDocument.Message, "MZ/PEM Documenter", MessageBoxButtons.OK, MessageBoxIcon.Error)
            m.Add(New SwMessage("** Unable to Save '" & params.OutputVisioFileName & "': " & exCreateVisioDocument.Message, SwMessageType.Error))
        End Try

        Try
            ' Visio is quit whether or not the save succeeded, and errors from Quit are ignored.
            VisioDoc.VisApp.Quit()
        Catch exCreateVisioDocumentQuit As Exception

        End Try

        m.IndentLevel -= 1
        If (Not params.StatusTextbox Is Nothing) Then params.StatusTextbox.Text = ""
        Application.DoEvents()

' Reached by falling through or by GoTo after a load or Visio-creation error. On those early exits
' the save and quit steps and the indent reset are skipped.
CreateDocument_Complete:

        If ErrorMessage <> "" Then
            MessageBox.Show(ErrorMessage, "MZ/PEM Documenter", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            m.AddMessage(ErrorMessage, SwMessageType.Error)
        End If

        m.AddMessage("Complete")

        params.Messages = m

    End Sub

    ''' <summary>
    ''' One output page: PageType plus an inclusive range of slots in the per-root arrays. For index
    ''' pages, the range holds the index-page number instead.
    ''' </summary>
    Public Structure MzPemPage
        ''' <summary>
        ''' Leaves both indexes at 0.
        ''' </summary>
        Public Sub New(ByVal intPageType As MzPemPageType)
            PageType = intPageType
        End Sub

        ''' <summary>
        ''' Defaults to BlockPage, the type used for merged root pages.
        ''' </summary>
        Public Sub New(ByVal intPageIndexStart As Integer, ByVal intPageIndexEnd As Integer)
            PageType = MzPemPageType.BlockPage
            PageIndexStart = intPageIndexStart
            PageIndexEnd = intPageIndexEnd
        End Sub

        Public Sub New(ByVal intPageType As MzPemPageType, ByVal intPageIndexStart As Integer, ByVal intPageIndexEnd As Integer)
            PageType = intPageType
            PageIndexStart = intPageIndexStart
            PageIndexEnd = intPageIndexEnd
        End Sub

        Public Enum MzPemPageType
            BlockPage = 1
            BlockMiscPage = 2
            BlockIndexPage = 3
            BlockMiscAndIndexPage = 4
        End Enum

        Public PageType As MzPemPageType, PageIndexStart As Integer, PageIndexEnd As Integer

    End Structure

    ''' <summary>
    ''' Assumed misc blocks per column when estimating whether misc blocks share a page with the
    ''' index.
    ''' </summary>
    Public Const EstimatedMiscBlocksPerColumn As Integer = 4


End Class
