' Helpers for Visio pages: shape lookup, page naming, page-sheet size cells, status checks and
' copying one page's content onto another. CopyPage drives the Visio user interface rather than
' the object model. It activates a drawing window through ActivateVisioWindow, selects everything,
' and goes through the clipboard. It therefore depends on ActivateVisioWindow having made the
' right page active before each use of ActiveWindow. Page-sheet cells are read and written through
' SwVisioShape.
Imports Microsoft.Office.Interop.Visio
Imports Visio = Microsoft.Office.Interop.Visio

Namespace Aldenor.Office
Public Class SwVisioPage
    ''' <summary>
    ''' Set only by the constructor; none of the shared methods read it.
    ''' </summary>
    Public Page As Visio.Page
    
    Public Sub New(visPage As Visio.Page)
        Page = visPage
    End Sub
    
    ''' <summary>
    ''' Case-insensitive; returns the first match, and Nothing when none matches. strShapeName must
    ''' not be Nothing.
    ''' </summary>
    Public Shared Function FindShapeByName(visPage As Visio.Page, strShapeName As String) As Visio.Shape
        strShapeName = strShapeName.ToLower
        
        For Each visShape As Visio.Shape In visPage.Shapes
            If visShape.Name.ToLower = strShapeName Then
                Return visShape
            End If
        Next
        
        Return Nothing
    End Function
    
    Public Shared Function FindShapeById(visPage As Visio.Page, intShapeId As Integer) As Visio.Shape
        Try
            Return visPage.Shapes.ItemFromID(intShapeId)
        Catch ex As Exception
            
        End Try
        
        Return Nothing
    End Function
    
    Public Shared Sub SetPageName(visPage As Visio.Page, strPageName As String)
        Try
            ' A name Visio rejects is ignored silently, leaving the old name.
            visPage.Name = strPageName
        Catch ex As Exception
            
        End Try
    End Sub
    
    Public Shared Function PageWidth(visPage As Visio.Page) As Double
        Return SwVisioShape.GetCellDoubleValue(visPage.PageSheet, "PageWidth")
    End Function
    
    Public Shared Function PageHeight(visPage As Visio.Page) As Double
        Return SwVisioShape.GetCellDoubleValue(visPage.PageSheet, "PageHeight")
    End Function
    
    ''' <summary>
    ''' Writes four fixed values into the page sheet, with width 17 greater than height 11.
    ''' </summary>
    Public Shared Sub SetToLedgerLandscape(visPage As Visio.Page)
        SwVisioShape.SetCellDoubleValue(visPage.PageSheet, "PageWidth", 17)
        SwVisioShape.SetCellDoubleValue(visPage.PageSheet, "PageHeight", 11)
        SwVisioShape.SetCellDoubleValue(visPage.PageSheet, "DrawingSizeType", 0)
        SwVisioShape.SetCellDoubleValue(visPage.PageSheet, "PageKind", 3)
            
    End Sub
    
    Public Shared Sub CopyPage(visPageSource As Visio.Page, visPageDestination As Visio.Page, Optional boolCopyPageSheetProperties As Boolean = False)
        ' Delete destination page contents
        If visPageDestination.Shapes.Count > 0 Then
            ' Clearing happens first, so an empty source still leaves the destination empty after
            ' the early return.
            ActivateVisioWindow(visPageDestination)
            visPageDestination.Application.ActiveWindow.SelectAll()
            visPageDestination.Application.ActiveWindow.Selection.Delete()
        End If
    
        If visPageSource.Shapes.Count = 0 Then
            Return
        End If
    
        ' Copy
        Dim boolMultiple As Boolean = visPageSource.Shapes.Count > 1
    
        ActivateVisioWindow(visPageSource)
        visPageSource.Application.ActiveWindow.SelectAll()
        If boolMultiple Then
            ' Grouping makes Selection.Item(1) a single shape whose pin stands for the whole set.
            visPageSource.Application.ActiveWindow.Selection.Group()
        End If
    
        visPageSource.Application.ActiveWindow.Selection.Copy()
        ' The pin is read before Undo, because Undo removes the temporary group and Item(1) would
        ' then be an ordinary shape.
        Dim dblPinX As Double = SwVisioShape.GetCellDoubleValue(visPageSource.Application.ActiveWindow.Selection.Item(1), "PinX")
        Dim dblPinY As Double = SwVisioShape.GetCellDoubleValue(visPageSource.Application.ActiveWindow.Selection.Item(1), "PinY")
        If boolMultiple Then
            ' Reverts the temporary group so the source page keeps its original shapes.
            visPageSource.Application.Undo()
        End If
        visPageSource.Application.ActiveWindow.DeselectAll()
    
        ' Paste
        ActivateVisioWindow(visPageDestination)
        visPageDestination.Application.ActiveWindow.Paste()
    
        ' Item(1) is the pasted group or single shape; giving it the source pin places the content
        ' at the same position it had on the source page.
        SwVisioShape.SetCellDoubleValue(visPageDestination.Application.ActiveWindow.Selection.Item(1), "PinX", dblPinX)
        SwVisioShape.SetCellDoubleValue(visPageDestination.Application.ActiveWindow.Selection.Item(1), "PinY", dblPinY)
    
        If boolMultiple Then
            ' Ungrouping restores the individual shapes that were grouped only for copying.
            visPageDestination.Application.ActiveWindow.Selection.Item(1).Ungroup()
        End If
    
        visPageDestination.Application.ActiveWindow.DeselectAll()
    End Sub
    
    ''' <summary>
    ''' Uses the first drawing window showing the page's document and switches it to the page. If no
    ''' such window exists, nothing changes and later ActiveWindow calls act on whatever window is
    ''' active.
    ''' </summary>
    Public Shared Sub ActivateVisioWindow(page As Visio.Page)
        For Each window As Visio.Window In page.Application.Windows
            If window.[Type] <> VisWinTypes.visDrawing Then
                Continue For
            End If

            If window.Document IsNot page.Document Then
                Continue For
            End If

            window.Activate()
            If window.Page IsNot page Then
                window.Page = page
            End If

            Exit For
        Next
    End Sub
    
    Public Shared Function FormatPageAndFileName(visPage As Visio.Page) As String
        ' For a page "Page-1" in "Drawing1.vsdx" this gives 'Page-1' [Drawing1.vsdx].
        Return "'" & visPage.Name & "' [" & visPage.Document.Name & "]"
    End Function
    
    Public Shared Function GetDocument(visPage As Visio.Page) As Visio.Document
        If Not PageIsAvailable(visPage) Then
            Return Nothing
        End If
        
        Try
            Return visPage.Document
        Catch ex As Exception
            
        End Try
        
        Return Nothing
    End Function
    
    
    ''' <summary>
    ''' Only Stat 0 counts here, unlike DocumentIsOpen, which also accepts 16.
    ''' </summary>
    Public Shared Function PageIsAvailable(visPage As Visio.Page) As Boolean
        If visPage Is Nothing Then
            Return False
        End If
        
        Try
            Return visPage.Stat = 0
        Catch ex As Exception
            
        End Try
        
        Return False
    End Function
    
    ''' <summary>
    ''' -1 stands for an unavailable page or a failed ID read.
    ''' </summary>
    Public Shared Function GetPageID(visPage As Visio.Page) As Integer
        If Not PageIsAvailable(visPage) Then
            Return -1
        End If
        
        Try
            Return visPage.ID
        Catch ex As Exception
            
        End Try
        
        Return -1
    End Function
    
    
End Class
End Namespace
