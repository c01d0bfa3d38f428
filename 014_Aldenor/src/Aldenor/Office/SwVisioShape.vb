' Wraps one Visio shape and provides error-tolerant helpers for deleting, ungrouping, reading and
' writing its ShapeSheet cells, building geometry, action and control rows, setting text and
' fonts, and searching subshapes. Most instance members pass the public Shape field to a Shared
' overload of the same name. The Shared methods therefore hold the logic and can be called without
' an instance. Cell access is by name and goes through CellExists first. The setters pass a flag
' that lets CellExists add a missing User. or Prop. row, so writing such a cell creates it. Many
' methods catch exceptions and report failure as False, Nothing, an empty string, 0 or -1 instead
' of throwing.
Imports Microsoft.Office.Interop.Visio
Imports Visio = Microsoft.Office.Interop.Visio

Namespace Aldenor.Office
Public Class SwVisioShape

    ''' <summary>
    ''' The wrapped shape, used by every instance member. It is public, so it can be replaced from
    ''' outside, and the instance Ungroup sets it to Nothing after a successful ungroup.
    ''' </summary>
    Public Shape As Microsoft.Office.Interop.Visio.Shape

    Public Sub New(visShape As Microsoft.Office.Interop.Visio.Shape)

        Shape = visShape

    End Sub

#Region "Shape - Fundamental routines"

    ''' <summary>
    ''' Unlike Ungroup, this leaves the Shape field unchanged after the delete.
    ''' </summary>
    Public Function Delete() As Boolean

        Return Delete(Shape)

    End Function


    ''' <summary>
    ''' Returns True only when Visio's Delete returns without throwing. Any exception, including the
    ''' one from a Nothing shape, is swallowed and reported as False.
    ''' </summary>
    Public Shared Function Delete(visShape As Microsoft.Office.Interop.Visio.Shape) As Boolean

        Try

            visShape.Delete()
            Return True

        Catch exc As Exception

            Return False

        End Try

    End Function


    Public Function Ungroup() As Boolean

        Return Ungroup(Shape)

    End Function

    ''' <summary>
    ''' Takes the shape ByRef so the caller's variable can be cleared on success. A shape with no
    ''' reachable application returns False before anything changes. Otherwise AlertResponse is set
    ''' to 1 for the duration of the call, and the previous value is restored on both the failure
    ''' and the success path, so the application's setting is left as it was found.
    ''' </summary>
    Public Shared Function Ungroup(ByRef visShape As Microsoft.Office.Interop.Visio.Shape) As Boolean

        Dim visApp As Microsoft.Office.Interop.Visio.Application

        visApp = GetApplication(visShape)

        If visApp Is Nothing Then Return False

        ' Saved before the change so that both exits below can put it back.
        Dim intOldAlertResponse As Short = visApp.AlertResponse

        SwVisioApplication.SetAlertResponse(visApp, 1)

        Try

            visShape.Ungroup()

        Catch exc As Exception

            SwVisioApplication.SetAlertResponse(visApp, intOldAlertResponse)

            Return False

        End Try

        SwVisioApplication.SetAlertResponse(visApp, intOldAlertResponse)

        ' After a successful ungroup the caller's reference becomes Nothing. Called from the
        ' instance Ungroup, this clears the Shape field itself, because a field passed ByRef is
        ' passed by reference; ShapeIsAvailable then returns False for this wrapper.
        visShape = Nothing

        Return True

    End Function


    Public Function ShapeType() As SwVisioConstants.ShapeTypes

        Return ShapeType(Shape)

    End Function


    ''' <summary>
    ''' Casts Visio's Type value to ShapeTypes. There is no Try here, so a Nothing or invalid shape
    ''' throws to the caller.
    ''' </summary>
    Public Shared Function ShapeType(visShape As Microsoft.Office.Interop.Visio.Shape) As SwVisioConstants.ShapeTypes
        Return visShape.Type
    End Function


    Public Function ShapeIsAvailable() As Boolean

        Return ShapeIsAvailable(Shape)

    End Function


    ''' <summary>
    ''' A shape counts as available only when it is not Nothing and its Stat reads exactly
    ''' visStatNormal. Any other status, or an exception while reading Stat, gives False.
    ''' GetDocument, GetApplication, GetContainingPage and GetUniqueID all check this before
    ''' touching the shape.
    ''' </summary>
    Public Shared Function ShapeIsAvailable(visShape As Microsoft.Office.Interop.Visio.Shape) As Boolean

        If visShape Is Nothing Then Return False

        Try

            Return (visShape.Stat = VisStatCodes.visStatNormal)

        Catch ex As Exception

            Return False

        End Try

    End Function

    Public Function GetDocument() As Microsoft.Office.Interop.Visio.Document

        Return GetDocument(Shape)

    End Function

    ''' <summary>
    ''' Returns Nothing both for an unavailable shape and for a failed read of Document.
    ''' </summary>
    Public Shared Function GetDocument(visShape As Microsoft.Office.Interop.Visio.Shape) As Microsoft.Office.Interop.Visio.Document

        If Not ShapeIsAvailable(visShape) Then Return Nothing

        Try

            Return visShape.Document

        Catch exc As Exception

            Return Nothing

        End Try

    End Function


    ''' <summary>
    ''' Used by Ungroup; returning Nothing here makes Ungroup fail with False before it touches the
    ''' alert setting.
    ''' </summary>
    Public Shared Function GetApplication(visShape As Microsoft.Office.Interop.Visio.Shape) As Microsoft.Office.Interop.Visio.Application

        If Not ShapeIsAvailable(visShape) Then Return Nothing

        Try

            Return visShape.Application

        Catch exc As Exception

            Return Nothing

        End Try

    End Function


    ''' <summary>
    ''' Exceptions from ContainingPage fall through to the final Return Nothing, so callers get the
    ''' same result for an unavailable shape and for a failed read.
    ''' </summary>
    Public Shared Function GetContainingPage(visShape As Microsoft.Office.Interop.Visio.Shape) As Microsoft.Office.Interop.Visio.Page

        If Not ShapeIsAvailable(visShape) Then Return Nothing

        Try

            Return visShape.ContainingPage

        Catch exc As Exception

        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Always returns a list, never Nothing. Neighbors are copied from the COM Selection into a
    ''' List, and intRelation is passed to SpatialNeighbors together with the two fixed arguments
    ''' shown. If the query or the enumeration throws, the list holds whatever was added before the
    ''' error, which may be nothing.
    ''' </summary>
    Public Shared Function GetSpatialNeighbors(visShape As Microsoft.Office.Interop.Visio.Shape, intRelation As Microsoft.Office.Interop.Visio.VisSpatialRelationCodes) As System.Collections.Generic.IEnumerable(Of Microsoft.Office.Interop.Visio.Shape)

        Dim list As New System.Collections.Generic.List(Of Microsoft.Office.Interop.Visio.Shape)

        Try

            Dim objSelection As Microsoft.Office.Interop.Visio.Selection = visShape.SpatialNeighbors(intRelation, 0, 16)

            For Each visNeighbor As Microsoft.Office.Interop.Visio.Shape In objSelection

                list.Add(visNeighbor)

            Next

        Catch exc As Exception

        End Try

        Return list

    End Function


    ''' <summary>
    ''' visGetOrMakeGUID makes Visio return the shape's existing unique ID or assign a new one, so
    ''' calling this getter can change the shape. An unavailable shape or a failure gives
    ''' String.Empty.
    ''' </summary>
    Public Shared Function GetUniqueID(visShape As Microsoft.Office.Interop.Visio.Shape) As String

        If Not ShapeIsAvailable(visShape) Then Return String.Empty

        Try

            Return visShape.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)

        Catch exc As Exception

        End Try

        Return String.Empty

    End Function


    ''' <summary>
    ''' Enum overload: converts section, row and column to Short and calls the Short overload, so
    ''' both overloads return Nothing on failure.
    ''' </summary>
    Public Shared Function GetCellSRC(visShape As Microsoft.Office.Interop.Visio.Shape, intSection As Microsoft.Office.Interop.Visio.VisSectionIndices, intRow As Microsoft.Office.Interop.Visio.VisRowIndices, intColumn As Microsoft.Office.Interop.Visio.VisCellIndices) As Microsoft.Office.Interop.Visio.Cell

        Return GetCellSRC(visShape, CShort(intSection), CShort(intRow), CShort(intColumn))

    End Function


    Public Shared Function GetCellSRC(visShape As Microsoft.Office.Interop.Visio.Shape, intSection As Short, intRow As Short, intColumn As Short) As Microsoft.Office.Interop.Visio.Cell

        Try

            ' A bad index or a Nothing shape throws inside the Try, and the method then returns
            ' Nothing. FindRowByName relies on this and skips any row whose cell comes back as
            ' Nothing.
            Return visShape.CellsSRC(intSection, intRow, intColumn)

        Catch exc As Exception

        End Try

        Return Nothing

    End Function


    Public Function FindRowByName(intSection As SwVisioConstants.Sections, strRowTag As String) As Short

        Return FindRowByName(Shape, intSection, strRowTag)

    End Function


    Public Function FindRowByName(intSection As Short, strRowTag As String) As Short

        Return FindRowByName(Shape, intSection, strRowTag)

    End Function


    ''' <summary>
    ''' Linear scan that returns the zero-based index of the first row whose name equals strRowTag.
    ''' It returns -1 when the tag is empty, when no row matches, or when RowCount fails. Each row's
    ''' name is read through its column-1 cell; a row whose cell or RowName can't be read is treated
    ''' as unnamed and skipped. DeleteRowByName passes the returned Short straight to DeleteRow.
    ''' </summary>
    Public Shared Function FindRowByName(visShape As Microsoft.Office.Interop.Visio.Shape, intSection As Short, strRowTag As String) As Short

        If strRowTag = String.Empty Then Return -1

        Try

            ' With RowCount 0 the range is 0 To -1, so the body never runs and the method returns
            ' -1.
            For i As Short = 0 To visShape.RowCount(intSection) - 1

                Dim visCell As Microsoft.Office.Interop.Visio.Cell = GetCellSRC(visShape, intSection, i, CShort(1))

                If visCell Is Nothing Then Continue For

                Dim strRowName As String = String.Empty

                Try

                    strRowName = visCell.RowName

                Catch exc As Exception

                End Try

                If strRowName = strRowTag Then

                    Return i

                End If

            Next

        Catch exc As Exception

        End Try

        Return -1

    End Function


    Public Sub DeleteRowByName(intSection As Short, strRowTag As String)

        DeleteRowByName(Shape, intSection, strRowTag)

    End Sub


    ''' <summary>
    ''' Removes the first row found under that name. A missing row and a DeleteRow failure are both
    ''' ignored silently, so callers can't tell whether anything was deleted.
    ''' </summary>
    Public Shared Sub DeleteRowByName(visShape As Microsoft.Office.Interop.Visio.Shape, intSection As Short, strRowTag As String)

        Dim rowIndex As Short = FindRowByName(visShape, intSection, strRowTag)

        If rowIndex = -1 Then Return

        Try

            visShape.DeleteRow(intSection, rowIndex)

        Catch exc As Exception

        End Try

    End Sub


    Public Sub DeleteCell(strCellID As String)

        DeleteCell(Shape, strCellID)

    End Sub


    ''' <summary>
    ''' Accepts an ID of the form User.Name or Prop.Name, with the prefix matched
    ''' case-insensitively, and deletes the whole named row. For example, "Prop.Cost" gives the
    ''' prefix "prop." and the row name Mid("Prop.Cost", 6) = "Cost". Any other prefix does nothing.
    ''' </summary>
    Public Shared Sub DeleteCell(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String)

        Dim strPrefix As String = Types.SwString.StrLeft(strCellID, 5).ToLower()

        If strPrefix = "user." Then

            DeleteRowByName(visShape, VisSectionIndices.visSectionUser, Mid(strCellID, 6))
            Return

        End If

        If strPrefix = "prop." Then

            DeleteRowByName(visShape, VisSectionIndices.visSectionProp, Mid(strCellID, 6))
            Return

        End If

    End Sub

#End Region

#Region "Shape - CreateRow functions"

    Public Function CreateActionRow(strMenuText As String, strActionFormula As String) As Integer

        Return CreateActionRow(Shape, strMenuText, strActionFormula)

    End Function


    ''' <summary>
    ''' Appends a row at the end of the Actions section, then fills its cells through the name-based
    ''' setters. This works because the row already exists; CellExists only creates missing User.
    ''' and Prop. rows. The SwVisioCellNames.Actions builders receive AddRow's index + 1, so a first
    ''' row at index 0 is named with 1, while the method returns the zero-based index. No Try
    ''' surrounds AddRow.
    ''' </summary>
    Public Shared Function CreateActionRow(visShape As Microsoft.Office.Interop.Visio.Shape, strMenuText As String, strActionFormula As String, Optional strButtonFace As String = "", Optional boolBeginGroup As Boolean = False) As Integer

        Dim index As Integer = visShape.AddRow(VisSectionIndices.visSectionAction, VisRowIndices.visRowLast, VisRowTags.visTagDefault)

        SetCellStringValue(visShape, SwVisioCellNames.Actions.Menu(index + 1), strMenuText)
        SetCellFormula(visShape, SwVisioCellNames.Actions.Action(index + 1), strActionFormula)

        If strButtonFace <> String.Empty Then

            SetCellStringValue(visShape, SwVisioCellNames.Actions.ButtonFace(index + 1), strButtonFace)

        End If

        ' BeginGroup is written only when True; otherwise the new row keeps its default value.
        If boolBeginGroup Then

            SetCellBooleanValue(visShape, SwVisioCellNames.Actions.BeginGroup(index + 1), boolBeginGroup)

        End If

        Return index

    End Function


    Public Function CreateControlRow(strXFormula As String, strYFormula As String, strXDynamicsFormula As String, strYDynamicsFormula As String, strXBehaviorFormula As String, strYBehaviorFormula As String) As Integer

        Return CreateControlRow(Shape, strXFormula, strYFormula, strXDynamicsFormula, strYDynamicsFormula, strXBehaviorFormula, strYBehaviorFormula)

    End Function


    ''' <summary>
    ''' Follows the same pattern as CreateActionRow, for the Controls section. The row is added
    ''' first, its six cells are set as formulas named with index + 1, and the zero-based index is
    ''' returned. SetCellFormula adds a leading = when it is missing, so plain expressions are
    ''' accepted.
    ''' </summary>
    Public Shared Function CreateControlRow(visShape As Microsoft.Office.Interop.Visio.Shape, strXFormula As String, strYFormula As String, strXDynamicsFormula As String, strYDynamicsFormula As String, strXBehaviorFormula As String, strYBehaviorFormula As String) As Integer

        Dim index As Integer = visShape.AddRow(VisSectionIndices.visSectionControls, VisRowIndices.visRowLast, VisRowTags.visTagDefault)

        SetCellFormula(visShape, SwVisioCellNames.Controls.X(index + 1), strXFormula)
        SetCellFormula(visShape, SwVisioCellNames.Controls.Y(index + 1), strYFormula)

        SetCellFormula(visShape, SwVisioCellNames.Controls.XDynamics(index + 1), strXDynamicsFormula)
        SetCellFormula(visShape, SwVisioCellNames.Controls.YDynamics(index + 1), strYDynamicsFormula)

        SetCellFormula(visShape, SwVisioCellNames.Controls.XBehavior(index + 1), strXBehaviorFormula)
        SetCellFormula(visShape, SwVisioCellNames.Controls.YBehavior(index + 1), strYBehaviorFormula)

        Return index

    End Function

    ''' <summary>
    ''' Inserts rowCount LineTo rows into the first geometry section at rowIndex and returns the
    ''' result of AddRows. A count below 1 returns -1 without calling Visio.
    ''' </summary>
    Public Shared Function GeometryAddRows(shp As Visio.Shape, rowIndex As Short, rowCount As Short) As Short

        ' Add one or more rows to a shape
        ' https://msdn.microsoft.com/en-us/library/office/ff768771.aspx
        If rowCount < 1 Then Return -1
        Return shp.AddRows(VisSectionIndices.visSectionFirstComponent, rowIndex, VisRowTags.visTagLineTo, rowCount)
    End Function

    ''' <summary>
    ''' Appends a geometry section after the last one, adds a component row at row 0 and sets that
    ''' row's X cell to =TRUE. The returned section index is what the LineTo, ArcTo and Ellipse
    ''' helpers take as intSection. No path vertex is added, so row 0 is the section's only row
    ''' afterwards.
    ''' </summary>
    Public Shared Function GeometryAddSection(shp As Visio.Shape) As Short

        ' Add an empty geometry section to this shape
        ' https://msdn.microsoft.com/en-us/library/office/ff767109.aspx

        Dim Index As Short = shp.AddSection(VisSectionIndices.visSectionLastComponent)
        ' Create a new variable to store first row index.
        Dim RowIndex As Short = shp.AddRow(Index, 0, VisRowTags.visTagComponent)
        ' Add row index as first parameter and set formula to TRUE
        shp.CellsSRC(Index, RowIndex, VisCellIndices.visX).Formula = "=TRUE"
        Return Index
    End Function

    ''' <summary>
    ''' Builds the section through the empty overload, then adds a MoveTo at row 1 for the start
    ''' point. Coordinates are written as CStr text and so become constant formulas; the string
    ''' overload below takes expressions instead.
    ''' </summary>
    Public Shared Function GeometryAddSection(shp As Visio.Shape, dblX As Double, dblY As Double) As Short

        Dim Index As Short = GeometryAddSection(shp)

        Dim Row2Index As Short
        ' Add a MoveTo row to the Shape to create a new path element.
        Row2Index = shp.AddRow(Index, 1, VisRowTags.visTagMoveTo)
        shp.CellsSRC(Index, Row2Index, VisCellIndices.visX).Formula = CStr(dblX)
        shp.CellsSRC(Index, Row2Index, VisCellIndices.visY).Formula = CStr(dblY)

        Return Index

    End Function

    ''' <summary>
    ''' Formula version of the overload above. StrEnsurePrefix is given "=", so X and Y may be
    ''' passed with or without a leading equals sign.
    ''' </summary>
    Public Shared Function GeometryAddSection(shp As Visio.Shape, strXFormula As String, strYFormula As String) As Short

        Dim Index As Short = GeometryAddSection(shp)

        Dim Row2Index As Short
        ' Add a MoveTo row to the Shape to create a new path element.
        Row2Index = shp.AddRow(Index, 1, VisRowTags.visTagMoveTo)
        shp.CellsSRC(Index, Row2Index, VisCellIndices.visX).Formula = Types.SwString.StrEnsurePrefix(strXFormula, "=")
        shp.CellsSRC(Index, Row2Index, VisCellIndices.visY).Formula = Types.SwString.StrEnsurePrefix(strYFormula, "=")

        Return Index

    End Function

    ''' <summary>
    ''' Inserts a LineTo row at 1 + intVertex, because row 0 holds the component row, and returns
    ''' the new row's index. With a MoveTo at row 1, passing intVertex 1 puts the first line end at
    ''' row 2, as CreateGeometrySectionWithLine does. A further vertex would use 2.
    ''' </summary>
    Public Shared Function GeometryAddLineTo(shp As Visio.Shape, intSection As Short, intVertex As Integer, dblX As Double, dblY As Double) As Short

        ' Add a LineTo row to the Shape to create a new path element.
        Dim Row2Index As Short = shp.AddRow(intSection, CShort(1 + intVertex), VisRowTags.visTagLineTo)
        shp.CellsSRC(intSection, Row2Index, VisCellIndices.visX).Formula = CStr(dblX)
        shp.CellsSRC(intSection, Row2Index, VisCellIndices.visY).Formula = CStr(dblY)

        Return Row2Index

    End Function

    ''' <summary>
    ''' Uses the same row placement as the numeric LineTo. Values go through StrEnsurePrefix, so
    ''' "Width*0.5" and "=Width*0.5" produce the same formula.
    ''' </summary>
    Public Shared Function GeometryAddLineTo(shp As Visio.Shape, intSection As Short, intVertex As Integer, strXFormula As String, strYFormula As String) As Short

        ' Add a LineTo row to the Shape to create a new path element.
        Dim Row2Index As Short = shp.AddRow(intSection, CShort(1 + intVertex), VisRowTags.visTagLineTo)
        shp.CellsSRC(intSection, Row2Index, VisCellIndices.visX).Formula = Types.SwString.StrEnsurePrefix(strXFormula, "=")
        shp.CellsSRC(intSection, Row2Index, VisCellIndices.visY).Formula = Types.SwString.StrEnsurePrefix(strYFormula, "=")

        Return Row2Index

    End Function

    ''' <summary>
    ''' Inserts an ArcTo row at 1 + intVertex and writes dblA into column 2, next to the X and Y
    ''' cells. The row index is held as a Short and widened to Integer on return.
    ''' </summary>
    Public Shared Function GeometryAddArcTo(shp As Visio.Shape, intSection As Short, intVertex As Integer, dblX As Double, dblY As Double, dblA As Double) As Integer

        ' Add an ArcTo row to the Shape to create a new path element.
        Dim Row2Index As Short = shp.AddRow(intSection, CShort(1 + intVertex), VisRowTags.visTagArcTo)
        shp.CellsSRC(intSection, Row2Index, VisCellIndices.visX).Formula = CStr(dblX)
        shp.CellsSRC(intSection, Row2Index, VisCellIndices.visY).Formula = CStr(dblY)
        shp.CellsSRC(intSection, Row2Index, 2).Formula = CStr(dblA)

        Return Row2Index

    End Function

    ''' <summary>
    ''' Writes columns 0 to 5 of a new EllipticalArcTo row in the order X, Y, A, B, C, D, each as
    ''' constant CStr text.
    ''' </summary>
    Public Shared Function GeometryAddEllipticalArcTo(shp As Visio.Shape, intSection As Short, intVertex As Integer, dblX As Double, dblY As Double, dblA As Double, dblB As Double, dblC As Double, dblD As Double) As Integer

        ' Add an Ellipse Arc row to the Shape to create a new path element.
        Dim Row2Index As Short = shp.AddRow(intSection, CShort(1 + intVertex), VisRowTags.visTagEllipticalArcTo)
        shp.CellsSRC(intSection, Row2Index, 0).Formula = CStr(dblX)
        shp.CellsSRC(intSection, Row2Index, 1).Formula = CStr(dblY)
        shp.CellsSRC(intSection, Row2Index, 2).Formula = CStr(dblA)
        shp.CellsSRC(intSection, Row2Index, 3).Formula = CStr(dblB)
        shp.CellsSRC(intSection, Row2Index, 4).Formula = CStr(dblC)
        shp.CellsSRC(intSection, Row2Index, 5).Formula = CStr(dblD)
        Return Row2Index
    End Function


    ''' <summary>
    ''' Adds an Ellipse row and fills columns 0 to 5 with X, Y, A, B, C, D. It then overwrites cell
    ''' (0, 0) of the section, the cell GeometryAddSection set to =TRUE, with the negation of
    ''' boolFill: the default False writes True, and boolFill True writes False.
    ''' </summary>
    Public Shared Function GeometryAddEllipse(shp As Visio.Shape, intSection As Short, intVertex As Integer, dblX As Double, dblY As Double, dblA As Double, dblB As Double, dblC As Double, dblD As Double, Optional boolFill As Boolean = False) As Integer

        ' Add an Ellipse row to the Shape to create a new path element.
        Dim Row2Index As Short = shp.AddRow(intSection, CShort(1 + intVertex), VisRowTags.visTagEllipse)
        shp.CellsSRC(intSection, Row2Index, 0).Formula = CStr(dblX)
        shp.CellsSRC(intSection, Row2Index, 1).Formula = CStr(dblY)
        shp.CellsSRC(intSection, Row2Index, 2).Formula = CStr(dblA)
        shp.CellsSRC(intSection, Row2Index, 3).Formula = CStr(dblB)
        shp.CellsSRC(intSection, Row2Index, 4).Formula = CStr(dblC)
        shp.CellsSRC(intSection, Row2Index, 5).Formula = CStr(dblD)

        shp.CellsSRC(intSection, 0, 0).Formula = CStr(Not boolFill)
        Return Row2Index
    End Function

    ''' <summary>
    ''' Thin alias for the coordinate overload of GeometryAddSection. The section then holds a
    ''' component row and a MoveTo at (dblX, dblY).
    ''' </summary>
    Public Shared Function CreateGeometrySection(visShape As Microsoft.Office.Interop.Visio.Shape, dblX As Double, dblY As Double) As Short

        ' Add an empty 1D geometry section to your shape
        Dim intSection As Short = GeometryAddSection(visShape, dblX, dblY)

        Return intSection

    End Function

    ''' <summary>
    ''' Produces a section with a component row, a MoveTo at (dblX1, dblY1) in row 1 and a LineTo at
    ''' (dblX2, dblY2) in row 2. Only the section index is returned; the LineTo row index kept in
    ''' row2 is discarded.
    ''' </summary>
    Public Shared Function CreateGeometrySectionWithLine(visShape As Microsoft.Office.Interop.Visio.Shape, dblX1 As Double, dblY1 As Double, dblX2 As Double, dblY2 As Double) As Short

        ' Add an empty 1D geometry section to your shape
        Dim intSection As Short = GeometryAddSection(visShape, dblX1, dblY1)
        Dim row2 As Integer = GeometryAddLineTo(visShape, intSection, 1, dblX2, dblY2)

        Return intSection

    End Function


    ''' <summary>
    ''' Formula counterpart of the numeric line builder, so both end points may refer to cells such
    ''' as Width or Height.
    ''' </summary>
    Public Shared Function CreateGeometrySectionWithLine(visShape As Microsoft.Office.Interop.Visio.Shape, strX1Formula As String, strY1Formula As String, strX2Formula As String, strY2Formula As String) As Short

        ' Add an empty 1D geometry section to your shape
        Dim intSection As Short = GeometryAddSection(visShape, strX1Formula, strY1Formula)
        Dim row2 As Integer = GeometryAddLineTo(visShape, intSection, 1, strX2Formula, strY2Formula)

        Return intSection

    End Function

    ''' <summary>
    ''' Describes the circle to the Ellipse row as its center plus two points one radius away, along
    ''' X and along Y. For center (2, 3) and radius 1, the cells get X 2, Y 3, A 3, B 3, C 2, D 4.
    ''' No MoveTo is added first, and the Ellipse row is requested at position 2.
    ''' </summary>
    Public Shared Function CreateGeometrySectionWithCircle(visShape As Microsoft.Office.Interop.Visio.Shape, dblCX As Double, dblCY As Double, dblRadius As Double, Optional boolFill As Boolean = False) As Short

        Dim intSection As Short = GeometryAddSection(visShape)

        Dim row As Integer = GeometryAddEllipse(visShape, intSection, 1, dblCX, dblCY, dblCX + dblRadius, dblCY, dblCX, dblCY + dblRadius, boolFill)

        Return intSection

    End Function


#End Region

#Region "Shape - Get and set cell routines"

    Public Function CellExists(strCellID As String) As Boolean

        Return CellExists(Shape, strCellID)

    End Function


    ''' <summary>
    ''' Looks for the cell anywhere on the shape. When boolCreateRow is True, it adds a missing
    ''' User. or Prop. row by name, comparing the prefix case-insensitively. An ID that starts with
    ''' the case-sensitive text Prop gets .Value appended before the check, so "Prop.Cost" is tested
    ''' as "Prop.Cost.Value". Each new Prop row also gets its invisible flag cell set to =True. Any
    ''' other prefix, or any exception, yields False.
    ''' </summary>
    Public Shared Function CellExists(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String, Optional boolCreateRow As Boolean = False) As Boolean

        Try

            Dim strActualCellID As String = strCellID

            If strCellID.StartsWith("Prop") Then

                strActualCellID = strCellID & ".Value"

            End If

            If visShape.CellExists(strActualCellID, VisExistsFlags.visExistsAnywhere) Then Return True

            If Not boolCreateRow Then Return False

            Dim strPrefix As String = Types.SwString.StrLeft(strCellID, 5).ToLower()

            If strPrefix = "user." Then

                visShape.AddNamedRow(VisSectionIndices.visSectionUser, Mid(strCellID, 6), VisRowTags.visTagDefault)

                Return True

            End If

            If strPrefix = "prop." Then

                Dim intIndex As Short = visShape.AddNamedRow(VisSectionIndices.visSectionProp, Mid(strCellID, 6), VisRowTags.visTagDefault)

                visShape.CellsSRC(Visio.VisSectionIndices.visSectionProp, intIndex, Visio.VisCellIndices.visCustPropsInvis).Formula = "=True"

                Return True

            End If

            Return False

        Catch exc As Exception

            Return False

        End Try

    End Function

    Public Function GetCellFormula(strCellID As String) As String

        Return GetCellFormula(Shape, strCellID)

    End Function


    ''' <summary>
    ''' Reads FormulaU, the universal-syntax formula, only after CellExists confirms the cell
    ''' without creating it. A missing cell therefore gives String.Empty and never adds a row.
    ''' </summary>
    Public Shared Function GetCellFormula(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String) As String

        Try

            If CellExists(visShape, strCellID) Then

                Return visShape(strCellID).FormulaU

            End If

            Return String.Empty

        Catch exc As Exception

            Return String.Empty

        End Try

    End Function


    Public Function GetCellStringValue(strCellID As String) As String

        Return GetCellStringValue(Shape, strCellID)

    End Function

    ''' <summary>
    ''' Returns the cell's result as text from ResultStr. A missing cell or a failure also gives
    ''' String.Empty, which callers can't tell apart from a stored empty value.
    ''' </summary>
    Public Shared Function GetCellStringValue(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String) As String

        Try

            If CellExists(visShape, strCellID) Then

                Return visShape(strCellID).ResultStr(0)

            End If

            Return String.Empty

        Catch exc As Exception

            Return String.Empty

        End Try

    End Function


    Public Function GetCellBooleanValue(strCellID As String) As Boolean

        Return GetCellBooleanValue(Shape, strCellID)

    End Function


    ''' <summary>
    ''' Reads the integer result and treats any nonzero value as True, so 2 or -1 also read as True.
    ''' Missing cells read as False.
    ''' </summary>
    Public Shared Function GetCellBooleanValue(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String) As Boolean

        Try

            If CellExists(visShape, strCellID) Then

                Return (visShape(strCellID).ResultInt(0, 0) <> 0)

            End If

            Return False

        Catch exc As Exception

            Return False

        End Try

    End Function


    Public Function GetCellIntegerValue(strCellID As String) As Integer

        Return GetCellIntegerValue(Shape, strCellID)

    End Function


    ''' <summary>
    ''' Missing cells and failures both return 0, which callers can't tell apart from a stored 0.
    ''' </summary>
    Public Shared Function GetCellIntegerValue(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String) As Integer

        Try

            If CellExists(visShape, strCellID) Then

                Return visShape(strCellID).ResultInt(0, 0)

            End If

            Return 0

        Catch exc As Exception

            Return 0

        End Try

    End Function


    Public Function GetCellDoubleValue(strCellID As String) As Double

        Return GetCellDoubleValue(Shape, strCellID)

    End Function


    ''' <summary>
    ''' The edge getters, the Ratio helpers and GetWindowsFont all build on this. A missing Width or
    ''' Height therefore reads as 0 in every one of them.
    ''' </summary>
    Public Shared Function GetCellDoubleValue(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String) As Double

        Try

            If CellExists(visShape, strCellID) Then

                Return visShape(strCellID).Result(0)

            End If

            Return 0

        Catch exc As Exception

            Return 0

        End Try

    End Function


    Public Function SetCellStringValue(strCellID As String, strValue As String) As Boolean

        Return SetCellStringValue(Shape, strCellID, strValue)

    End Function


    ''' <summary>
    ''' Creates the row when needed, then writes the value as a quoted string literal with every
    ''' embedded quote doubled. For example, a"b becomes the formula ="a""b". Returns False when the
    ''' cell can't be found or created, or when the write throws.
    ''' </summary>
    Public Shared Function SetCellStringValue(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String, strValue As String) As Boolean

        Try

            If Not CellExists(visShape, strCellID, True) Then

                Return False

            Else

                visShape(strCellID).Formula = "=""" & Types.SwString.StrNotNull(strValue).Replace("""", """""") & """"

                Return True

            End If

        Catch exc As Exception

            Return False

        End Try

    End Function


    Public Function SetCellDoubleValue(strCellID As String, dblValue As Double) As Boolean

        Return SetCellDoubleValue(Shape, strCellID, dblValue)

    End Function


    ''' <summary>
    ''' Writes "=" plus Double.ToString, so the cell ends up holding a constant and any earlier
    ''' formula in it is replaced.
    ''' </summary>
    Public Shared Function SetCellDoubleValue(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String, dblValue As Double) As Boolean

        Try

            If Not CellExists(visShape, strCellID, True) Then

                Return False

            Else

                visShape(strCellID).Formula = "=" & dblValue.ToString()

                Return True

            End If

        Catch exc As Exception

            Return False

        End Try

    End Function


    Public Function SetCellIntegerValue(strCellID As String, intValue As Integer) As Boolean

        Return SetCellIntegerValue(Shape, strCellID, intValue)

    End Function


    ''' <summary>
    ''' Works like SetCellDoubleValue for an Integer; CellExists may add a User. or Prop. row first.
    ''' </summary>
    Public Shared Function SetCellIntegerValue(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String, intValue As Integer) As Boolean

        Try

            If Not CellExists(visShape, strCellID, True) Then

                Return False

            Else

                visShape(strCellID).Formula = "=" & intValue.ToString()

                Return True

            End If

        Catch exc As Exception

            Return False

        End Try

    End Function


    ''' <summary>
    ''' Depth-first: writes the shape itself, then recurses into each member of its Shapes
    ''' collection. The results of the individual writes are ignored, so a subshape that rejects the
    ''' cell doesn't stop the walk.
    ''' </summary>
    Public Shared Sub SetCellIntegerValueRecursively(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String, intValue As Integer)

        SetCellIntegerValue(visShape, strCellID, intValue)

        For Each visShapeSub As Microsoft.Office.Interop.Visio.Shape In visShape.Shapes
            SetCellIntegerValueRecursively(visShapeSub, strCellID, intValue)
        Next

    End Sub


    Public Function SetCellBooleanValue(strCellID As String, boolValue As Boolean) As Boolean

        Return SetCellBooleanValue(Shape, strCellID, boolValue)

    End Function


    ''' <summary>
    ''' Stores booleans as =1 or =0, which GetCellBooleanValue reads back through its nonzero test.
    ''' </summary>
    Public Shared Function SetCellBooleanValue(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String, boolValue As Boolean) As Boolean

        Try

            If Not CellExists(visShape, strCellID, True) Then

                Return False

            Else

                visShape(strCellID).Formula = "=" & Types.SwString.IIf(boolValue, "1", "0")

                Return True

            End If

        Catch exc As Exception

            Return False

        End Try

    End Function


    Public Function SetCellFormula(strCellID As String, strFormula As String) As Boolean

        Return SetCellFormula(Shape, strCellID, strFormula)

    End Function


    ''' <summary>
    ''' Prepends = when the formula lacks one and writes it. If the write fails, it tries to put
    ''' back the formula read before the change, so a rejected formula leaves the cell as it was.
    ''' The old formula is read after CellExists has created any missing row and outside the Try, so
    ''' an error while reading it reaches the caller.
    ''' </summary>
    Public Shared Function SetCellFormula(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String, strFormula As String) As Boolean

        If Not CellExists(visShape, strCellID, True) Then Return False

        Dim strOldFormula As String = visShape(strCellID).Formula

        Try

            If Not strFormula.StartsWith("=") Then strFormula = "=" & strFormula

            visShape(strCellID).Formula = strFormula

            Return True

        Catch exc As Exception

            Try

                visShape(strCellID).Formula = strOldFormula

            Catch

            End Try

            Return False

        End Try

    End Function


    ''' <summary>
    ''' Dispatches on VariantType to the matching typed setter, and DateTime values are stored as
    ''' their ToString text. A variant type not listed falls out of the Select, and the function
    ''' then returns its default, False.
    ''' </summary>
    Public Shared Function SetCellVariant(visShape As Microsoft.Office.Interop.Visio.Shape, strCellID As String, varResult As Types.SwVariant) As Boolean

        Select Case varResult.VariantType

            Case Types.SwVariantType.String

                Return SetCellStringValue(visShape, strCellID, varResult.ValString)

            Case Types.SwVariantType.Boolean

                Return SetCellBooleanValue(visShape, strCellID, varResult.ValBoolean)

            Case Types.SwVariantType.Integer

                Return SetCellIntegerValue(visShape, strCellID, varResult.ValInteger)

            Case Types.SwVariantType.Double

                Return SetCellDoubleValue(visShape, strCellID, varResult.ValDouble)

            Case Types.SwVariantType.DateTime

                Return SetCellStringValue(visShape, strCellID, varResult.ValDateTime.ToString())

        End Select

    End Function


    Public Shared Function GetShapeWidth(visShape As Microsoft.Office.Interop.Visio.Shape) As Double

        Return GetCellDoubleValue(visShape, "Width")

    End Function

    Public Shared Function SetShapeWidth(visShape As Microsoft.Office.Interop.Visio.Shape, dblWidth As Double) As Boolean

        Return SetCellDoubleValue(visShape, "Width", dblWidth)

    End Function

    Public Shared Function GetShapeHeight(visShape As Microsoft.Office.Interop.Visio.Shape) As Double

        Return GetCellDoubleValue(visShape, "Height")

    End Function


    Public Shared Function SetShapeHeight(visShape As Microsoft.Office.Interop.Visio.Shape, dblHeight As Double) As Boolean

        Return SetCellDoubleValue(visShape, "Height", dblHeight)

    End Function

    Public Shared Function GetShapePinX(visShape As Microsoft.Office.Interop.Visio.Shape) As Double

        Return GetCellDoubleValue(visShape, "PinX")

    End Function


    Public Shared Function SetShapePinX(visShape As Microsoft.Office.Interop.Visio.Shape, dblPinX As Double) As Boolean

        Return SetCellDoubleValue(visShape, "PinX", dblPinX)

    End Function

    Public Shared Function GetShapePinY(visShape As Microsoft.Office.Interop.Visio.Shape) As Double

        Return GetCellDoubleValue(visShape, "PinY")

    End Function


    Public Shared Function SetShapePinY(visShape As Microsoft.Office.Interop.Visio.Shape, dblPinY As Double) As Boolean

        Return SetCellDoubleValue(visShape, "PinY", dblPinY)

    End Function

    Public Shared Function GetShapeLocPinX(visShape As Microsoft.Office.Interop.Visio.Shape) As Double

        Return GetCellDoubleValue(visShape, "LocPinX")

    End Function


    Public Shared Function SetShapeLocPinX(visShape As Microsoft.Office.Interop.Visio.Shape, dblLocPinX As Double) As Boolean

        Return SetCellDoubleValue(visShape, "LocPinX", dblLocPinX)

    End Function

    Public Shared Function GetShapeLocPinY(visShape As Microsoft.Office.Interop.Visio.Shape) As Double

        Return GetCellDoubleValue(visShape, "LocPinY")

    End Function


    Public Shared Function SetShapeLocPinY(visShape As Microsoft.Office.Interop.Visio.Shape, dblLocPinY As Double) As Boolean

        Return SetCellDoubleValue(visShape, "LocPinY", dblLocPinY)

    End Function


    ''' <summary>
    ''' Edges are derived, not stored: bottom = PinY - LocPinY and top = bottom + Height. With PinY
    ''' 5, LocPinY 1 and Height 2, the bottom is 4 and the top is 6.
    ''' </summary>
    Public Shared Function GetShapeTop(visShape As Microsoft.Office.Interop.Visio.Shape) As Double

        Return GetShapeBottom(visShape) + GetShapeHeight(visShape)

    End Function

    ''' <summary>
    ''' Moves the shape vertically by turning the top into a bottom and then into a PinY. With
    ''' Height 2 and LocPinY 1, a top of 6 gives bottom 4 and PinY 5. Height and LocPinY are left
    ''' unchanged.
    ''' </summary>
    Public Shared Function SetShapeTop(visShape As Microsoft.Office.Interop.Visio.Shape, dblTop As Double) As Boolean

        Dim dblBottom As Double

        dblBottom = dblTop - GetShapeHeight(visShape)

        Return SetShapeBottom(visShape, dblBottom)

    End Function


    Public Shared Function GetShapeBottom(visShape As Microsoft.Office.Interop.Visio.Shape) As Double

        Return GetShapePinY(visShape) - GetShapeLocPinY(visShape)

    End Function

    ''' <summary>
    ''' Only PinY is written; the current LocPinY is added so the shape's bottom edge lands on
    ''' dblBottom.
    ''' </summary>
    Public Shared Function SetShapeBottom(visShape As Microsoft.Office.Interop.Visio.Shape, dblBottom As Double) As Boolean

        Dim dblPinY As Double

        dblPinY = dblBottom + GetShapeLocPinY(visShape)

        Return SetShapePinY(visShape, dblPinY)

    End Function


    ''' <summary>
    ''' Left = PinX - LocPinX; for example, PinX 3 and LocPinX 0.5 give 2.5.
    ''' </summary>
    Public Shared Function GetShapeLeft(visShape As Microsoft.Office.Interop.Visio.Shape) As Double

        Return GetShapePinX(visShape) - GetShapeLocPinX(visShape)

    End Function

    Public Shared Function SetShapeLeft(visShape As Microsoft.Office.Interop.Visio.Shape, dblLeft As Double) As Boolean

        Dim dblPinX As Double

        dblPinX = dblLeft + GetShapeLocPinX(visShape)

        Return SetShapePinX(visShape, dblPinX)

    End Function

    Public Shared Function GetShapeRight(visShape As Microsoft.Office.Interop.Visio.Shape) As Double

        Return GetShapeLeft(visShape) + GetShapeWidth(visShape)

    End Function

    ''' <summary>
    ''' Turns the right edge into a left edge using the current Width, then into a PinX, so the
    ''' shape moves without resizing.
    ''' </summary>
    Public Shared Function SetShapeRight(visShape As Microsoft.Office.Interop.Visio.Shape, dblRight As Double) As Boolean

        Dim dblLeft As Double

        dblLeft = dblRight - GetShapeWidth(visShape)

        Return SetShapeLeft(visShape, dblLeft)

    End Function


    ''' <summary>
    ''' The instance properties read and write the cells by name on each access, with no caching.
    ''' Setter failures are lost because the Boolean result of the setter is ignored.
    ''' </summary>
    Public Property Width() As Double

        Get

            Return GetCellDoubleValue("Width")

        End Get

        Set(value As Double)

            SetCellDoubleValue("Width", value)

        End Set

    End Property

    Public Property Height() As Double

        Get

            Return GetCellDoubleValue("Height")

        End Get

        Set(value As Double)

            Me.SetCellDoubleValue("Height", value)

        End Set

    End Property

    Public Property PinX() As Double

        Get

            Return GetCellDoubleValue("PinX")

        End Get

        Set(value As Double)

            SetCellDoubleValue("PinX", value)

        End Set

    End Property

    Public Property PinY() As Double

        Get

            Return GetCellDoubleValue("PinY")

        End Get

        Set(value As Double)

            SetCellDoubleValue("PinY", value)

        End Set

    End Property

    Public Property LocPinX() As Double

        Get

            Return GetCellDoubleValue("LocPinX")

        End Get

        Set(value As Double)

            SetCellDoubleValue("LocPinX", value)

        End Set

    End Property

    Public Property LocPinY() As Double

        Get

            Return GetCellDoubleValue("LocPinY")

        End Get

        Set(value As Double)

            SetCellDoubleValue("LocPinY", value)

        End Set

    End Property

    Public Property FlipX() As Boolean

        Get

            Return GetCellBooleanValue("FlipX")

        End Get

        Set(value As Boolean)

            SetCellBooleanValue("FlipX", value)

        End Set

    End Property

    Public Property FlipY() As Boolean

        Get

            Return GetCellBooleanValue("FlipY")

        End Get

        Set(value As Boolean)

            SetCellBooleanValue("FlipY", value)

        End Set

    End Property

    Public Property Angle() As Double

        Get

            Return GetCellDoubleValue("Angle")

        End Get

        Set(value As Double)

            SetCellDoubleValue("Angle", value)

        End Set

    End Property

    ''' <summary>
    ''' The instance edge properties repeat the Shared GetShape* arithmetic through the cell
    ''' properties, so every read fetches PinX, LocPinX and the other cells again.
    ''' </summary>
    Public ReadOnly Property Left() As Double
        Get
            Return PinX - LocPinX
        End Get
    End Property

    Public ReadOnly Property Top() As Double
        Get
            Return Bottom + Height
        End Get
    End Property


    Public ReadOnly Property Right() As Double
        Get
            Return Left + Width
        End Get
    End Property


    Public ReadOnly Property Bottom() As Double
        Get
            Return PinY - LocPinY
        End Get
    End Property


    ''' <summary>
    ''' Sets Width before Height. The two writes are independent, so a failure of one doesn't stop
    ''' the other.
    ''' </summary>
    Public Sub SetSize(dblWidth As Double, dblHeight As Double)

        Width = dblWidth
        Height = dblHeight

    End Sub


    Public Sub SetPinLocation(dblPinX As Double, dblPinY As Double)

        PinX = dblPinX
        PinY = dblPinY

    End Sub

    Public Function RatioToWidth(dblXValue As Double) As Double

        Return RatioToWidth(Shape, dblXValue)

    End Function

    ''' <summary>
    ''' Expresses an absolute X as a fraction of the shape's Width, using SwDouble.Divide with 0 as
    ''' its third argument. It is declared as an instance method, although it only uses the shape
    ''' passed in.
    ''' </summary>
    Public Function RatioToWidth(visShape As Microsoft.Office.Interop.Visio.Shape, dblXValue As Double) As Double

        Return Types.SwDouble.Divide(dblXValue, GetCellDoubleValue(visShape, "Width"), 0)

    End Function


    Public Function RatioToWidthFormula(dblXValue As Double) As String

        Return RatioToWidthFormula(Shape, dblXValue)

    End Function

    ''' <summary>
    ''' Builds a formula that scales with the shape. For example, Width 4 and dblXValue 1 give ratio
    ''' 0.25 and "=Width*0.25", so the point stays at a quarter of the width after resizing.
    ''' </summary>
    Public Function RatioToWidthFormula(visShape As Microsoft.Office.Interop.Visio.Shape, dblXValue As Double) As String

        Return "=Width*" & RatioToWidth(visShape, dblXValue).ToString()

    End Function

    Public Function RatioToHeight(dblYValue As Double) As Double

        Return RatioToHeight(Shape, dblYValue)

    End Function

    Public Function RatioToHeight(visShape As Microsoft.Office.Interop.Visio.Shape, dblYValue As Double) As Double

        Return Types.SwDouble.Divide(dblYValue, GetCellDoubleValue(visShape, "Height"), 0)

    End Function

    Public Function RatioToHeightFormula(dblYValue As Double) As String

        Return RatioToHeightFormula(Shape, dblYValue)

    End Function

    ''' <summary>
    ''' Height counterpart: Height 2 and dblYValue 0.5 give "=Height*0.25".
    ''' </summary>
    Public Function RatioToHeightFormula(visShape As Microsoft.Office.Interop.Visio.Shape, dblYValue As Double) As String

        Return "=Height*" & RatioToHeight(visShape, dblYValue).ToString()

    End Function

    Public Function GetCellArrayLength(strPropCellPrefix As String) As Integer

        Return GetCellArrayLength(Shape, strPropCellPrefix)

    End Function

    ''' <summary>
    ''' A cell array keeps its element count in the cell named by
    ''' SwVisioCellNames.CellArray.CellArrayLength for the prefix. A missing length cell reads as 0.
    ''' </summary>
    Public Shared Function GetCellArrayLength(visShape As Microsoft.Office.Interop.Visio.Shape, strPropCellPrefix As String) As Integer

        Return GetCellIntegerValue(visShape, SwVisioCellNames.CellArray.CellArrayLength(strPropCellPrefix))

    End Function

    Public Function SetCellArrayLength(strPropCellPrefix As String, intLength As Integer) As Boolean

        Return SetCellArrayLength(Shape, strPropCellPrefix, intLength)

    End Function


    ''' <summary>
    ''' The length is written through SetCellIntegerValue, which may create the row that holds it.
    ''' </summary>
    Public Shared Function SetCellArrayLength(visShape As Microsoft.Office.Interop.Visio.Shape, strPropCellPrefix As String, intLength As Integer) As Boolean

        Return SetCellIntegerValue(visShape, SwVisioCellNames.CellArray.CellArrayLength(strPropCellPrefix), intLength)

    End Function


    Public Function GetCellArrayStringValue(strPropCellPrefix As String, intIndex As Integer) As String

        Return GetCellArrayStringValue(Shape, strPropCellPrefix, intIndex)

    End Function


    Public Shared Function GetCellArrayStringValue(visShape As Microsoft.Office.Interop.Visio.Shape, strPropCellPrefix As String, intIndex As Integer) As String

        Return GetCellStringValue(visShape, SwVisioCellNames.CellArray.CellArrayRef(strPropCellPrefix, intIndex))

    End Function


    Public Function SetCellArrayStringValue(strPropCellPrefix As String, intIndex As Integer, strValue As String) As Boolean

        Return SetCellArrayStringValue(Shape, strPropCellPrefix, intIndex, strValue)

    End Function


    Public Shared Function SetCellArrayStringValue(visShape As Microsoft.Office.Interop.Visio.Shape, strPropCellPrefix As String, intIndex As Integer, strValue As String) As Boolean

        Return SetCellStringValue(visShape, SwVisioCellNames.CellArray.CellArrayRef(strPropCellPrefix, intIndex), strValue)

    End Function


    Public Sub ResizeCellArray(strPropCellPrefix As String, intNewSize As Integer)

        ResizeCellArray(Shape, strPropCellPrefix, intNewSize)

    End Sub


    ''' <summary>
    ''' Grows or shrinks the Prop rows named prefix_1, prefix_2 and so on to match intNewSize, then
    ''' records the new length. Growing from 2 to 4 adds prefix_3 and prefix_4; shrinking from 4 to
    ''' 2 deletes prefix_3 and prefix_4. On Error Resume Next lets each step continue after a
    ''' failure, so the length is written even if some rows couldn't be added or removed.
    ''' </summary>
    Public Shared Sub ResizeCellArray(visShape As Microsoft.Office.Interop.Visio.Shape, strPropCellPrefix As String, intNewSize As Integer)

        On Error Resume Next

        Dim intOldSize As Integer

        intOldSize = GetCellArrayLength(visShape, strPropCellPrefix)

        If intNewSize > intOldSize Then

            For i As Integer = intOldSize + 1 To intNewSize

                visShape.AddNamedRow(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionProp, strPropCellPrefix & "_" & i, Microsoft.Office.Interop.Visio.VisRowTags.visTagDefault)

            Next

        ElseIf intNewSize < intOldSize Then

            For i As Integer = intNewSize + 1 To intOldSize

                DeleteRowByName(visShape, Visio.VisSectionIndices.visSectionProp, strPropCellPrefix & "_" & i)

            Next

        End If

        SetCellArrayLength(visShape, strPropCellPrefix, intNewSize)

    End Sub


    Public Function SetCellArray(strValues As String(), strPropCellPrefix As String) As Boolean

        Return SetCellArray(Shape, strValues, strPropCellPrefix)

    End Function


    ''' <summary>
    ''' Resizes first, then writes each value with an index starting at 1, matching
    ''' ResizeCellArray's row numbering. It always returns True, because failures of individual
    ''' writes are not reported. An empty array sets the length to 0 and writes nothing.
    ''' </summary>
    Public Shared Function SetCellArray(visShape As Microsoft.Office.Interop.Visio.Shape, strValues As String(), strPropCellPrefix As String) As Boolean

        ResizeCellArray(visShape, strPropCellPrefix, strValues.Length)

        Dim i As Integer = 0
        For Each strValue As String In strValues

            i = i + 1

            SetCellArrayStringValue(visShape, strPropCellPrefix, i, strValue)

        Next

        Return True

    End Function

#End Region

#Region "Shape - Font properties and routines"

    Public Function GetFontName() As String

        Return GetFontName(Shape)

    End Function


    ''' <summary>
    ''' Char.Font holds a numeric font ID, which is turned into a name through the document's Fonts
    ''' collection. There is no Try here, so an unknown ID throws to the caller.
    ''' </summary>
    Public Shared Function GetFontName(shp As Visio.Shape) As String

        Dim intFont As Integer = GetCellIntegerValue(shp, "Char.Font")
        Return shp.Document.Fonts.ItemFromID(intFont).Name

    End Function

    Public Function GetWindowsFont() As System.Drawing.Font

        Return GetWindowsFont(Shape)

    End Function


    ''' <summary>
    ''' Builds a System.Drawing.Font from the Char.Font, Char.Size and Char.Style cells. Char.Size
    ''' is multiplied by 72, the inverse of SetFontSize, which divides points by 72 before storing;
    ''' a stored 0.125 becomes 9 points. Char.Style is masked with &amp;H7, so only its lowest three
    ''' bits reach the FontStyle argument.
    ''' </summary>
    Public Shared Function GetWindowsFont(shp As Visio.Shape) As System.Drawing.Font

        Dim strFontName As String = GetFontName(shp)
        Dim dblFontSize As Double = GetCellDoubleValue(shp, "Char.Size")
        Dim intFontStyle As System.Drawing.FontStyle = GetCellIntegerValue(shp, "Char.Style") And &H7

        Dim winFont As New System.Drawing.Font(strFontName, CType(dblFontSize * 72, Single), intFontStyle)

        Return winFont

    End Function

    Public Sub SetFontSize(dblFontSizeInPoints As Double, Optional intFontStyle As Integer = -1)

        SetFontSize(Shape, dblFontSizeInPoints, intFontStyle)

    End Sub


    ''' <summary>
    ''' Stores the size as points divided by 72, so 12 points is written as about 0.1667. The style
    ''' cell is written only when intFontStyle differs from the -1 default.
    ''' </summary>
    Public Shared Sub SetFontSize(visShape As Microsoft.Office.Interop.Visio.Shape, dblFontSizeInPoints As Double, Optional intFontStyle As Integer = -1)

        SetCellDoubleValue(visShape, "Char.Size", dblFontSizeInPoints / 72)

        If Not intFontStyle = -1 Then

            SetCellIntegerValue(visShape, "Char.Style", intFontStyle)

        End If

    End Sub

#End Region

#Region "Shape - Paragraph and text flow properties and routines"

    Public Sub SetTabStops(dblTabStopsInInches As Double(), Optional strAlignments As String() = Nothing)

        SetTabStops(Shape, dblTabStopsInInches, strAlignments)

    End Sub


    ''' <summary>
    ''' Writes row 0 of the tab section. Cell 0 gets the number of stops, and each stop i uses
    ''' column i * 3 + 1 for its position and i * 3 + 2 for its alignment, so two stops use columns
    ''' 1, 2, 4 and 5. Positions are formatted with the invariant culture plus an " in" unit, giving
    ''' a period decimal separator whatever the current culture. Only the first letter of each
    ''' alignment string counts, case-insensitively; missing or unknown alignments give 0.
    ''' </summary>
    Public Shared Sub SetTabStops(visShape As Microsoft.Office.Interop.Visio.Shape, dblTabStopsInInches As Double(), Optional strAlignments As String() = Nothing)

        visShape.CellsSRC(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionTab, 0, 0).FormulaU = dblTabStopsInInches.Length

        For i As Integer = 0 To dblTabStopsInInches.Length - 1

            visShape.CellsSRC(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionTab, 0, i * 3 + 1).FormulaU = dblTabStopsInInches(i).ToString(System.Globalization.CultureInfo.InvariantCulture) & " in"

            Dim intAlign As Integer = 0

            If Not strAlignments Is Nothing Then

                If i < strAlignments.Length Then

                    Select Case Types.SwString.StrLeft(strAlignments(i), 1).ToUpper()

                        Case "L"

                            intAlign = 0

                        Case "C"

                            intAlign = 1

                        Case "R"

                            intAlign = 2

                        Case "."

                            intAlign = 3

                        Case ","

                            intAlign = 4

                        Case Else

                            intAlign = 0

                    End Select

                End If

            End If

            visShape.CellsSRC(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionTab, 0, i * 3 + 2).FormulaU = intAlign.ToString()

        Next

    End Sub

#End Region

#Region "Shape - Text routines"

    Public Function SetText(strText As String) As Boolean

        Return SetTextFormula("=""" & Types.SwString.StrNotNull(strText).Replace("""", """""") & """")

    End Function


    ''' <summary>
    ''' Sets the text by wrapping strText in a quoted string literal, doubling embedded quotes as
    ''' SetCellStringValue does, and inserting it as a custom field through SetTextFormula.
    ''' </summary>
    Public Shared Function SetText(visShape As Microsoft.Office.Interop.Visio.Shape, strText As String) As Boolean

        Return SetTextFormula(visShape, "=""" & Types.SwString.StrNotNull(strText).Replace("""", """""") & """")

    End Function


    Public Function SetTextFormula(strTextFormula As String) As Boolean

        Return SetTextFormula(Shape, strTextFormula)

    End Function

    ''' <summary>
    ''' Adds strTextFormula as a custom field through the shape's Characters object. Any exception,
    ''' including one from an invalid formula, returns False.
    ''' </summary>
    Public Shared Function SetTextFormula(visShape As Microsoft.Office.Interop.Visio.Shape, strTextFormula As String) As Boolean

        Try

            visShape.Characters.AddCustomField(strTextFormula, 0)

            Return True

        Catch exc As Exception

            Return False

        End Try

    End Function

    Public Sub SetTextMargins(dblMarginPoints As Double)

        SetTextMargins(Shape, dblMarginPoints)

    End Sub


    ''' <summary>
    ''' Applies the same margin, in points, to all four text margin cells as formulas with a pt
    ''' unit; a margin of 4 gives "4 pt". SetCellFormula adds the leading =.
    ''' </summary>
    Public Shared Sub SetTextMargins(visShape As Microsoft.Office.Interop.Visio.Shape, dblMarginPoints As Double)

        SetCellFormula(visShape, "LeftMargin", dblMarginPoints.ToString() & " pt")
        SetCellFormula(visShape, "RightMargin", dblMarginPoints.ToString() & " pt")
        SetCellFormula(visShape, "TopMargin", dblMarginPoints.ToString() & " pt")
        SetCellFormula(visShape, "BottomMargin", dblMarginPoints.ToString() & " pt")

    End Sub

    ''' <summary>
    ''' Assigns named text, line and fill styles. No Try wraps these assignments, so a failure
    ''' reaches the caller.
    ''' </summary>
    Public Shared Sub SetTextOnlyShape(visShape As Microsoft.Office.Interop.Visio.Shape)

        visShape.TextStyle = "Normal"
        visShape.LineStyle = "Text Only"
        visShape.FillStyle = "Text Only"

    End Sub


    ''' <summary>
    ''' Maps Left, Center and Right to 0, 1 and 2, and writes the value to the horizontal alignment
    ''' cell of paragraph row 0 only.
    ''' </summary>
    Public Shared Sub SetTextHorizontalAlignment(visShape As Microsoft.Office.Interop.Visio.Shape, align As System.Windows.Forms.HorizontalAlignment)

        Dim value As Integer

        Select Case align
            Case System.Windows.Forms.HorizontalAlignment.Left
                value = 0
            Case System.Windows.Forms.HorizontalAlignment.Center
                value = 1
            Case System.Windows.Forms.HorizontalAlignment.Right
                value = 2
        End Select

        visShape.CellsSRC(VisSectionIndices.visSectionParagraph, 0, VisCellIndices.visHorzAlign).FormulaU = value.ToString()

    End Sub


    Public Shared Sub SetTextHorizontalAlignmentFormula(visShape As Microsoft.Office.Interop.Visio.Shape, strFormula As String)

        visShape.CellsSRC(VisSectionIndices.visSectionParagraph, 0, VisCellIndices.visHorzAlign).FormulaU = Types.SwString.StrEnsurePrefix(strFormula, "=")

    End Sub

    ''' <summary>
    ''' Maps Top, Center and Bottom to 0, 1 and 2 for the text block's vertical alignment cell in
    ''' the Object section.
    ''' </summary>
    Public Shared Sub SetTextVerticalAlignment(visShape As Microsoft.Office.Interop.Visio.Shape, align As System.Windows.Forms.VisualStyles.VerticalAlignment)

        Dim value As Integer

        Select Case align
            Case System.Windows.Forms.VisualStyles.VerticalAlignment.Top
                value = 0
            Case System.Windows.Forms.VisualStyles.VerticalAlignment.Center
                value = 1
            Case System.Windows.Forms.VisualStyles.VerticalAlignment.Bottom
                value = 2
        End Select

        visShape.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowText, VisCellIndices.visTxtBlkVerticalAlign).FormulaU = value.ToString()

    End Sub

    ''' <summary>
    ''' Writes the line spacing cell of paragraph row 0 as a negated percentage, so 120 becomes
    ''' "-120%".
    ''' </summary>
    Public Shared Sub SetTextLineSpacing(visShape As Microsoft.Office.Interop.Visio.Shape, intPercent As Integer)

        visShape.CellsSRC(Visio.VisSectionIndices.visSectionParagraph, 0, Visio.VisCellIndices.visSpaceLine).FormulaU = "-" & intPercent.ToString() & "%"

    End Sub

#End Region

#Region "Shape - Control handles"

    ''' <summary>
    ''' Passes intControlIndex unchanged to the Controls name builders, whereas CreateControlRow
    ''' names its cells with AddRow's index + 1. A caller holding CreateControlRow's return value
    ''' therefore adds 1 to reach the same row.
    ''' </summary>
    Public Sub SetControlHandlePosition(intControlIndex As Integer, dblX As Double, dblY As Double)

        SetCellDoubleValue(SwVisioCellNames.Controls.X(intControlIndex), dblX)
        SetCellDoubleValue(SwVisioCellNames.Controls.Y(intControlIndex), dblY)

    End Sub


#End Region

#Region "Shape - Handling shape flags"

    ''' <summary>
    ''' Sets or clears six protection cells together through SetCellBooleanValue, so each is written
    ''' as =1 or =0 and any formula already in it is overwritten.
    ''' </summary>
    Public Sub LockDown(boolLocked As Boolean)

        SetCellBooleanValue("NoObjHandles", boolLocked)
        SetCellBooleanValue("NoCtlHandles", boolLocked)
        SetCellBooleanValue("NoAlignBox", boolLocked)
        SetCellBooleanValue("LockSelect", boolLocked)
        SetCellBooleanValue("LockMoveX", boolLocked)
        SetCellBooleanValue("LockMoveY", boolLocked)

    End Sub

#End Region

#Region "Shape - Searching for subshapes"

    ''' <summary>
    ''' Searches direct subshapes only, in collection order, and returns the first whose cell text
    ''' equals strValue. Returns Nothing when no subshape matches.
    ''' </summary>
    Public Shared Function FindSubShapeByCellValue(shp As Visio.Shape, strCellID As String, strValue As String) As Visio.Shape

        For Each subShape As Visio.Shape In shp.Shapes

            If GetCellStringValue(subShape, strCellID) = strValue Then

                Return subShape

            End If

        Next

        Return Nothing

    End Function


    ''' <summary>
    ''' Returns the first direct subshape whose Name equals strName, or Nothing. Shapes inside
    ''' nested groups are not searched.
    ''' </summary>
    Public Shared Function FindSubShapeByName(shp As Visio.Shape, strName As String) As Visio.Shape

        For Each subShape As Visio.Shape In shp.Shapes

            If subShape.Name = strName Then

                Return subShape

            End If

        Next

        Return Nothing

    End Function

#End Region

End Class
End Namespace
