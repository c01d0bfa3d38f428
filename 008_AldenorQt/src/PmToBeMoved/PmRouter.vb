' Builds and draws the connection lines between blocks on a Visio page. ConnectPmBlocks turns the
' layout table into a routing map: one routing column per layout column, holding its blocks and
' the streets between them, and an avenue in each gap between neighbouring columns.
' GetLineEndPoints then adds one routing line for each input attribute that points at an attribute
' of another block on the page. Lanes are then allocated and respaced, avenue widths are checked,
' and the lines are drawn. False is returned with a failure code on the params object when
' horizontal lanes don't fit or an included avenue is too narrow.
Imports Microsoft.Office.Interop
Imports System.Math
Imports System
Imports Aldenor.Office
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Namespace PmToBeMoved
Public Class PmRouter
    Public Shared Function ConnectPmBlocks(ByVal paramsRouter As PmRouterParameters) As Boolean
        Dim subPageColumnsRight As Integer = 0
        Dim subPageColumnsLeft As Integer = 0
        Dim avenue As PmRoutingAvenue
        Dim xAvenueLeft As Double
        Dim xAvenueRight As Double
        Dim colMax As Integer
        Dim colMin As Integer
        Dim map As New PmRoutingMap(paramsRouter)
        map.PageWidth = SwVisioShape.GetCellDoubleValue(paramsRouter.VisioPage.PageSheet, "PageWidth")
        map.PageHeight = SwVisioShape.GetCellDoubleValue(paramsRouter.VisioPage.PageSheet, "PageHeight")
        ' The first avenue starts at the client left edge. Each later avenue runs from the
        ' previous column's right edge to the current column's left edge.
        xAvenueLeft = map.PmPageClientLeft()
        colMin = paramsRouter.LayoutTable.ColumnMin
        colMax = paramsRouter.LayoutTable.ColumnMax
        Dim subPage As PmVisioDocument.LayoutVisioPageSubPage
        Dim column As PmRoutingColumn
        Dim layoutColumn As PmAsdBlockLayoutColumn
        Dim yTop As Double
        Dim xLeft As Double
        Dim xRight As Double
        Dim colNumber As Integer
        Dim widthRight As Double
        Dim widthLeft As Double
        Dim block As PmRoutingBlock
        Dim blockBottom As Double
        Dim blockTop As Double
        Dim minWidth As Double
        For colNumber = colMin To colMax
            layoutColumn = paramsRouter.LayoutTable.GetColumn(colNumber)
            If layoutColumn.AllEntriesAreExtPtrBlocks() Then
                ' Columns holding only external-pointer blocks use the separate left-side and
                ' right-side widths of that shape rather than a centred body.
                xLeft = layoutColumn.XPos - paramsRouter.PmBlockExtPtrShapeLeftSideWidth - paramsRouter.PmBlockShapeLeftMargin
                xRight = layoutColumn.XPos + paramsRouter.PmBlockExtPtrShapeRightSideWidth + paramsRouter.PmBlockShapeRightMargin
            Else
                ' Example: XPos 10, shape width 2, input width 0.5, left margin 0.25 gives xLeft =
                ' 10 - 1 - 0.5 - 0.25 = 8.25.
                xLeft = layoutColumn.XPos - paramsRouter.PmBlockShapeWidth / 2 - paramsRouter.PmBlockShapeInputWidth - paramsRouter.PmBlockShapeLeftMargin
                xRight = layoutColumn.XPos + paramsRouter.PmBlockShapeWidth / 2 + paramsRouter.PmBlockShapeOutputWidth + paramsRouter.PmBlockShapeRightMargin
            End If
            subPageColumnsRight = 0
            subPageColumnsLeft = 0
            ' Columns on another sub page keep their width but are moved outside the client area,
            ' 4 units apart per column of distance from this sub page's edge column.
            If Not (layoutColumn.SubPage Is Nothing OrElse layoutColumn.SubPage Is paramsRouter.SubPage) Then
                If layoutColumn.SubPage.SubPageNumber > paramsRouter.SubPage.SubPageNumber Then
                    subPageColumnsRight = layoutColumn.ColumnNumber - paramsRouter.SubPage.LayoutColumnRight
                    widthRight = xRight - xLeft
                    ' Example: the first column past LayoutColumnRight (subPageColumnsRight = 1)
                    ' starts at clientRight - 2 * rightMargin; the second starts 4 further right.
                    xLeft = map.PmPageClientRight() - paramsRouter.PmBlockShapeRightMargin * 2 + 4 * (subPageColumnsRight - 1)
                    xRight = xLeft + widthRight
                ElseIf layoutColumn.SubPage.SubPageNumber < paramsRouter.SubPage.SubPageNumber Then
                    subPageColumnsLeft = paramsRouter.SubPage.LayoutColumnLeft - layoutColumn.ColumnNumber
                    widthLeft = xRight - xLeft
                    xRight = map.PmPageClientLeft() + paramsRouter.PmBlockShapeRightMargin * 2 - 4 * (subPageColumnsLeft - 1)
                    xLeft = xRight - widthLeft
                End If
            End If
            column = map.AddColumn(xLeft, xRight, layoutColumn)
            yTop = map.PmPageClientTop()
            For Each entry As PmAsdBlockLayoutEntry In layoutColumn.Entries
                blockTop = entry.RouterYTop + paramsRouter.PmBlockShapeTopMargin
                blockBottom = entry.RouterYBottom - paramsRouter.PmBlockShapeBottomMargin
                ' Rounds the bottom down to a multiple of 0.05, so 3.237 becomes Floor(64.74) / 20
                ' = 3.2.
                blockBottom = Floor(blockBottom * 20) / 20
                block = column.AddBlock(blockTop, blockBottom, entry)
                ' Each street fills the gap from the previous block's bottom, or the client top
                ' for the first block, down to this block's top.
                column.AddStreet(yTop, blockTop)
                yTop = blockBottom
            Next
            ' The last street closes the column down to the client bottom, so an empty column gets
            ' a single full-height street.
            column.AddStreet(yTop, map.PmPageClientBottom())
            avenue = map.AddAvenue(xAvenueLeft, xLeft)
            ' The avenue stays on the sub page unless its column lies more than one column to the
            ' right or any distance to the left.
            avenue.IncludeOnSubPage = Not (subPageColumnsRight > 1 OrElse subPageColumnsLeft <> 0)
            xAvenueLeft = xRight
        Next
        xAvenueRight = map.PmPageClientRight()
        If paramsRouter.ReserveRightColumnCount > 0 Then
            ' Reserves quarters of the client width. Example: a count of 1 ends the last avenue at
            ' three quarters of the width.
            xAvenueRight = map.PmPageClientLeft() + (map.PmPageClientRight() - map.PmPageClientLeft()) * (4 - paramsRouter.ReserveRightColumnCount) / 4
        ElseIf subPageColumnsRight > 0 Then
            ' When the last column was moved off to the right, the final avenue is only 4 units
            ' wide.
            xAvenueRight = xAvenueLeft + 4
        End If
        avenue = map.AddAvenue(xAvenueLeft, xAvenueRight)
        ' Uses the counts left over from the last column in the loop.
        avenue.IncludeOnSubPage = Not (subPageColumnsRight > 1 OrElse subPageColumnsLeft <> 0)
        subPage = paramsRouter.SubPage
        If Not subPage Is Nothing Then
            For Each avenue In map.Avenues
                ' The sub page's left avenue is the first included avenue and its right avenue is
                ' the last included one.
                If avenue.IncludeOnSubPage AndAlso subPage.AvenueLeft Is Nothing Then subPage.AvenueLeft = avenue
                If avenue.IncludeOnSubPage Then subPage.AvenueRight = avenue
            Next
        End If
        ' The lines must exist before vertices are populated and lanes allocated. Avenues are
        ' respaced for vertical lanes only after horizontal lanes succeed.
        GetLineEndPoints(map, paramsRouter.PageBlocks)
        map.PopulateLineVerticies()
        map.RespaceStreetsForCrossingLines()
        map.AllocateAvenuesVLanes()
        If Not map.AllocateAvenuesHLanes() Then
            paramsRouter.FailureCode = PmRouterFailureCode.HLanesDontFit
            Return False
        Else
            map.RespaceAvenuesForVLanes()
            For Each avenue In map.Avenues
                If avenue.IncludeOnSubPage Then
                    ' Example: 3 vertical lanes at 0.1 per lane need an avenue wider than 0.3. A
                    ' width exactly equal to the minimum also fails.
                    minWidth = avenue.VLaneSet.VLanes.Count * map.RouterParams.PmAvenueMinimumWidthPerVLane
                    If avenue.Width <= minWidth Then
                        map.RouterParams.FailureCode = PmRouterFailureCode.AvenuesTooTight
                        Return False
                    End If
                End If
            Next
            If paramsRouter.ColorStreetsAndAvenues Then map.ColorMap()
            If Not map.RouterParams.SubPage Is Nothing Then map.AdjustLinesForSubPage()
            map.DrawLines()
            Return True
        End If
    End Function

#Region "collections"
    ''' <summary>
    ''' Only "I" attributes create lines. ValueAsPointedToBlock returns the source block and sets
    ''' attrName, which selects the source attribute. "O" and "P" attributes are skipped.
    ''' </summary>
    Shared Sub GetLineEndPoints(ByVal map As PmRoutingMap, ByVal collPageBlocks As VeltaLiaAsdBlockList)
        Dim pageobj As Visio.Page = map.RouterParams.VisioPage
        For Each asdBlock As VeltaLiaAsdBlockNode In collPageBlocks
            For Each attributeNode As VeltaLiaAsdBlockAttributeNode In asdBlock.Attributes
                Select Case attributeNode.AttributeType.Value
                    Case "I"

                        Dim attrName As String = String.Empty
                        Dim SourceBlock As VeltaLiaAsdBlockNode = attributeNode.ValueAsPointedToBlock(collPageBlocks, attrName)
                        If Not SourceBlock Is Nothing Then
                            Dim destShape As Visio.Shape
                            destShape = attributeNode.VisShape
                            Dim sourceAttr As VeltaLiaAsdBlockAttributeNode = SourceBlock.Attributes(attrName)


                            If Not sourceAttr Is Nothing Then
                                Dim sourceShape As Visio.Shape
                                sourceShape = sourceAttr.VisShape
                                ' A negative DiagOnlyDoFirstNLines means no limit; a non-negative
                                ' value stops lines being added once the count passes it.
                                If map.DiagOnlyDoFirstNLines < 0 OrElse map.Lines.Count <= map.DiagOnlyDoFirstNLines Then
                                    Dim linerouter As New PmRoutingLine(map)
                                    ' The destination input attribute becomes the right-hand end
                                    ' of the line and the source attribute the left-hand end.
                                    linerouter.AddVertexAttributeOnRight(attributeNode)
                                    linerouter.AddVertexAttributeOnLeft(sourceAttr)
                                    map.Lines.Add(linerouter)
                                    ' Pauses in the debugger, and only when one is attached, if
                                    ' either end vertex has Y above 16.
                                    If linerouter.Verticies(0).Y > 16 AndAlso System.Diagnostics.Debugger.IsAttached Then
                                        Stop
                                    End If
                                    If linerouter.Verticies(1).Y > 16 AndAlso System.Diagnostics.Debugger.IsAttached Then
                                        Stop
                                    End If
                                End If
                            Else
                                ' An input whose named source attribute can't be found gets line
                                ' pattern 2 and colour 2 on its own shape, and no line.
                                SwVisioShape.SetCellIntegerValue(destShape, "LinePattern", 2)
                                SwVisioShape.SetCellIntegerValue(destShape, "LineColor", 2) ' <red>

                            End If
                        Else

                        End If
                    Case "O"
                    Case "P"
                End Select
            Next
        Next

    End Sub
#End Region
End Class
End Namespace
