' Wraps a Visio page to locate two special shapes, returning each wrapped in a DsShape, or Nothing
' when none is found. A title block is any shape carrying the Prop.B99 cell; a table of contents
' is found by shape name prefix.
Imports Microsoft.Office.Interop

Public Class DsVisioPage
    Inherits Aldenor.Office.SwVisioPage

    Public Sub New(ByVal visPage As Microsoft.Office.Interop.Visio.Page)
        MyBase.New(visPage)
    End Sub


#Region " FindTitleBlock() & FindTableOfContents() "
    Public Function FindTitleBlock(Optional ByVal intTBShapeID As Integer = -1) As Aldenor.Applications.DesignerSuite.DsShape
        Return FindTitleBlock(Me.Page, intTBShapeID)
    End Function

    ''' <summary>
    ''' An ID of -1 means none was given. An invalid ID raises inside the Try and is swallowed, and
    ''' a shape with that ID that lacks Prop.B99 is ignored, so both cases fall back to scanning
    ''' every shape.
    ''' </summary>
    Public Shared Function FindTitleBlock(ByVal visPage As Visio.Page, Optional ByVal intTBShapeID As Integer = -1) As Aldenor.Applications.DesignerSuite.DsShape

        'If we have a passed shape ID, check it first
        If intTBShapeID <> -1 Then
            Dim shpTitleBlock As Microsoft.Office.Interop.Visio.Shape
            Try
                shpTitleBlock = visPage.Shapes.Item(intTBShapeID)
                If Not shpTitleBlock Is Nothing Then
                    If Aldenor.Office.SwVisioShape.CellExists(shpTitleBlock, "Prop.B99", False) Then
                        Return New Aldenor.Applications.DesignerSuite.DsShape(shpTitleBlock)
                    End If
                End If
            Catch
            End Try
        End If

        'If we didn't have a passed ID or didn't find it Iterate the shapes looking for a Title Block
        Dim shpSearch As Microsoft.Office.Interop.Visio.Shape
        ' Returns the first match in the page's Shapes order, so with two title blocks the earlier
        ' one wins.
        For Each shpSearch In visPage.Shapes
            If Aldenor.Office.SwVisioShape.CellExists(shpSearch, "Prop.B99", False) Then
                Return New Aldenor.Applications.DesignerSuite.DsShape(shpSearch)
            End If
        Next shpSearch

        FindTitleBlock = Nothing
    End Function

    Public Shared Function FindTableOfContents(ByVal visPage As Visio.Page) As Aldenor.Applications.DesignerSuite.DsShape

        Dim shpInstance As Microsoft.Office.Interop.Visio.Shape
        For Each shpInstance In visPage.Shapes
            'Loose filter based on name
            If shpInstance.Name.StartsWith("TableOfContents") Then
                Return New Aldenor.Applications.DesignerSuite.DsShape(shpInstance)
            End If
        Next shpInstance
        Return Nothing
    End Function
#End Region

End Class
