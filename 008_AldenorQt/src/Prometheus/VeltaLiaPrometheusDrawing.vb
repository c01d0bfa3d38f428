' Builds Visio drawings from templates by reading custom Prop cells on each shape, evaluating them
' against the form's symbol values, and then moving, deleting, scripting and ungrouping shapes to
' match. GenerateSchematicDrawing and GenerateDsDrawingDocument each open a copy of a template in
' a new hidden Visio instance and pass it to ProcessDrawing. ProcessDrawing scans every page into
' one SchematicShapeList through ScanShape and hands that list to ProcessShapeList.
' GenerateEmbeddedSchematicDrawing reuses the schematic path and pastes the result into a Word
' document. In the Ds path, script lines reach GenerateDsDrawingBifCallback through evalParams,
' whose Shape field ProcessShapeList sets to the shape being scripted; errors come back as
' strings, and an empty string means success.
Imports Microsoft.Office.Interop.Visio
Imports Visio = Microsoft.Office.Interop.Visio
Imports Word = Microsoft.Office.Interop.Word
Imports Aldenor.Types
Imports Aldenor.Office
Imports Aldenor.Data.Expressions


Namespace Prometheus

Public Class VeltaLiaPrometheusDrawing


#Region "Schematic"

    ''' <summary>
    ''' One Visio shape that carries a nonempty Prop.SwShapeName, with its Sw properties copied out
    ''' by ScanShape so later passes can read them without going back to the cells.
    ''' </summary>
    Public Class SchematicShape
        Public Shape As Visio.Shape
        Public PageIndex As Integer
        ''' <summary>
        ''' PinX and PinY are captured at scan time, so a substitute can still be placed at its
        ''' master's position after the master shape is deleted or moved.
        ''' </summary>
        Public PinX As Double
        Public PinY As Double
        'Cell Value data
        Public SwShapeName As String
        Public SwCondition As String
        Public SwShapeType As SwShapeType
        Public SwChoiceMaster As String
        Public SwChoiceMasterSchematicShape As SchematicShape
        Public SwShapePriority As Integer
        Public SwShapeUngroup As Boolean
        Public SwShapeScriptCode As String
    End Class

    ''' <summary>
    ''' Holds scanned shapes in page and shape order; AddShapes skips shapes without an Sw name and
    ''' stops at the first shape whose type is invalid.
    ''' </summary>
    Public Class SchematicShapeList
        Inherits List(Of SchematicShape)

        ''' <summary>
        ''' Comparison lowercases both sides, so "Valve1" matches "VALVE1"; the first match in list
        ''' order wins, and Nothing is returned when none match.
        ''' </summary>
        Public Function FindBySwShapeName(ByVal strSwShapeName As String) As SchematicShape
            strSwShapeName = strSwShapeName.ToLower
            For Each schemShape As SchematicShape In Me
                If schemShape.SwShapeName.ToLower = strSwShapeName Then
                    Return schemShape
                End If
            Next

            Return Nothing
        End Function


        Public Overloads Sub Add(ByVal schemShape As SchematicShape)
            MyBase.Add(schemShape)
        End Sub


        ''' <summary>
        ''' ScanShape resets strError for every shape, so a nonempty value means the current shape
        ''' failed; shapes added before it stay in the list. An empty collection leaves strError as
        ''' the caller passed it.
        ''' </summary>
        Public Sub AddShapes(ByVal shapes As Shapes, ByRef strError As String)
            For Each visShape As Shape In shapes
                Dim schemShape As SchematicShape = ScanShape(visShape, strError)
                If strError <> "" Then
                    Return
                End If

                If Not schemShape Is Nothing Then
                    Me.Add(schemShape)
                End If
            Next
        End Sub


        ''' <summary>
        ''' Same scan as the Shapes overload, but over a list collected in advance; ProcessShapeList
        ''' uses it for group members gathered before ungrouping.
        ''' </summary>
        Public Sub AddShapes(ByVal listVisioShapes As List(Of Shape), ByRef strError As String)
            For Each visShape As Shape In listVisioShapes
                Dim schemShape As SchematicShape = ScanShape(visShape, strError)
                If strError <> "" Then
                    Return
                End If

                If Not schemShape Is Nothing Then
                    Me.Add(schemShape)
                End If
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Enqueues the list's shapes in list order, so they dequeue in the order they were scanned.
    ''' </summary>
    Public Class SchematicShapeQueue
        Inherits Queue(Of SchematicShape)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal listSchematicShapes As SchematicShapeList)
            MyBase.New()

            For Each schemShape As SchematicShape In listSchematicShapes
                Me.Enqueue(schemShape)
            Next
        End Sub

    End Class


    ''' <summary>
    ''' Returns Nothing with an empty strError for shapes that are not schematic shapes (no name
    ''' after trimming). Returns Nothing with a message for an unrecognised type, so callers must
    ''' test strError before the returned value.
    ''' </summary>
    Private Shared Function ScanShape(ByVal visShape As Visio.Shape, ByRef strError As String) As SchematicShape
        strError = String.Empty

        Dim strSwShapeName As String = SwVisioShape.GetCellStringValue(visShape, "Prop.SwShapeName").Trim

        If strSwShapeName = String.Empty Then
            Return Nothing
        End If

        Dim schemShape As New SchematicShape

        schemShape.SwShapeName = strSwShapeName

        schemShape.SwCondition = SwVisioShape.GetCellStringValue(visShape, "Prop.SwCondition").Trim

        Dim strSwShapeType As String = SwVisioShape.GetCellStringValue(visShape, "Prop.SwShapeType").Trim

        ' Type text is trimmed and lowercased, so " ChoiceMaster " is accepted; an empty type
        ' falls to Case Else and is reported as invalid.
        Select Case strSwShapeType.ToLower
            Case "onoff"
                schemShape.SwShapeType = SwShapeType.OnOff

            Case "choicemaster"
                schemShape.SwShapeType = SwShapeType.ChoiceMaster

            Case "choicesubstitute"
                schemShape.SwShapeType = SwShapeType.ChoiceSubstitute

            Case "text"
                schemShape.SwShapeType = SwShapeType.Text

            Case Else
                strError = "Invalid Shape Type '" & strSwShapeType & "' in shape named '" & strSwShapeName & "'"
                Return Nothing
        End Select

        schemShape.SwChoiceMaster = SwVisioShape.GetCellStringValue(visShape, "Prop.SwChoiceMaster").Trim

        schemShape.SwShapePriority = SwVisioShape.GetCellIntegerValue(visShape, "Prop.SwShapePriority")
        schemShape.SwShapeUngroup = SwVisioShape.GetCellBooleanValue(visShape, "Prop.SwShapeUngroup")

        schemShape.SwShapeScriptCode = SwVisioShape.GetCellStringValue(visShape, "Prop.SwShapeScriptCode").Trim

        ' The shape's parent is cast to a Page to get its index.
        schemShape.PageIndex = CType(visShape.Parent, Visio.Page).Index

        schemShape.Shape = visShape
        schemShape.PinX = SwVisioShape.GetCellDoubleValue(visShape, "PinX")
        schemShape.PinY = SwVisioShape.GetCellDoubleValue(visShape, "PinY")

        Return schemShape
    End Function

    ''' <summary>
    ''' Unknown is the default of a new SchematicShape; ScanShape either assigns one of the other
    ''' four values or returns Nothing.
    ''' </summary>
    Public Enum SwShapeType
        Unknown
        OnOff
        ChoiceMaster
        ChoiceSubstitute
        Text
    End Enum

    ''' <summary>
    ''' All pages go into one list before any processing, so a substitute can find a ChoiceMaster on
    ''' another page. Any scan error aborts before a shape is changed.
    ''' </summary>
    Private Shared Function ProcessDrawing(ByVal frm As VeltaLiaFormPrometheus, ByVal visDoc As Visio.Document, ByVal evalParams As SwExpressionEvaluateParameters) As String
        Dim strError As String = String.Empty
        Dim schematicShapes As New SchematicShapeList

        For Each visPage As Visio.Page In visDoc.Pages
            schematicShapes.AddShapes(visPage.Shapes, strError)

            If strError <> String.Empty Then
                Return strError
            End If
        Next

        ' The modules named here are removed only when every shape processed without error; on
        ' failure the document is left as it is for the caller to close.
        strError = ProcessShapeList(frm, schematicShapes, evalParams)
        If strError <> String.Empty Then
        Else
            SwVbe.RemoveModule(visDoc, "modSwTools")
            SwVbe.RemoveModule(visDoc, "frmSwShapeProperties")
            SwVbe.RemoveModule(visDoc, "SwUtilities")
        End If

        Return strError
    End Function

    ''' <summary>
    ''' Runs two passes over the same list. The first pass completes before anything is deleted, so
    ''' every master is still in the list when substitutes look it up and text expressions are
    ''' evaluated. The second pass applies conditions and scripts and recurses into ungrouped
    ''' members. In a recursive call the list holds only the group's members, so a substitute there
    ''' can only find a master inside the same group.
    ''' </summary>
    Private Shared Function ProcessShapeList(ByVal frm As VeltaLiaFormPrometheus, ByVal listSchematicShapes As SchematicShapeList, ByVal evalParams As SwExpressionEvaluateParameters) As String
        Dim strError As String = String.Empty


        ' This first sets all text properties, then goes through and deletes
        ' shapes as necessary, hooking up the choice masters while deleting the substitutes
        ' After this sub completes there should be NO choice substitutes left
        '   i.e. All substitutes should be deleted, or handled by their masters.

        ' Process any text substitutions

        For Each schemShape As SchematicShape In listSchematicShapes
            ' Process Text for all types of shapes

            Select Case schemShape.SwShapeType
                ' Substitutes are moved onto their master's stored pin, not the live cell value.
                ' For example, a master scanned at PinX 2.5, PinY 4 places each of its substitutes
                ' at 2.5, 4.
                Case SwShapeType.ChoiceSubstitute
                    Dim schemShapeMaster As SchematicShape = listSchematicShapes.FindBySwShapeName(schemShape.SwChoiceMaster)
                    If schemShapeMaster Is Nothing Then
                        strError = "Unable to find ChoiceMaster shape '" & schemShape.SwChoiceMaster & "' for shape '" & schemShape.SwShapeName & "'"

                        Return strError
                    End If

                    SwVisioShape.SetCellDoubleValue(schemShape.Shape, "PinX", schemShapeMaster.PinX)

                    SwVisioShape.SetCellDoubleValue(schemShape.Shape, "PinY", schemShapeMaster.PinY)

                Case SwShapeType.Text
                    ' The text expression is evaluated and its result written back into the same
                    ' Prop.SwTextExpression cell, so after this pass the cell holds text, not the
                    ' expression.
                    Dim strSwTextExpression As String = SwVisioShape.GetCellStringValue(schemShape.Shape, "Prop.SwTextExpression")

                    If strSwTextExpression <> String.Empty Then
                        Dim strSwText As String = frm.EvaluateExpression(strSwTextExpression, evalParams, strError)
                        If strError <> String.Empty Then
                            strError = "Error in text expression '" & strSwTextExpression & "' in shape '" & schemShape.SwShapeName & "': " & strError
                            Return strError
                        End If
                        SwVisioShape.SetCellStringValue(schemShape.Shape, "Prop.SwTextExpression", strSwText)
                    End If

            End Select
        Next

        For Each schemShape As SchematicShape In listSchematicShapes
            Dim boolDeleteShape As Boolean

            ' Loop over the shapes, processing the condition shape formulas
            '   If the expression evaluates false, delete the shape.

            ' Also, if the property is set to ungroup this shape, create new shapes
            '   list of the shapes in the group
            '   Then perform this same thing on the new list  RECURSIVELY

            If schemShape.SwCondition = String.Empty Then
                boolDeleteShape = False
            Else
                ' EvaluateConditionBoolean returning False marks the shape for deletion. An
                ' evaluation error leaves the loop, and the message is returned at the end.
                boolDeleteShape = Not frm.EvaluateConditionBoolean(schemShape.SwCondition, evalParams, strError)

                If strError <> String.Empty Then
                    strError = "Error in condition expression '" & schemShape.SwCondition & "' in shape '" & schemShape.SwShapeName & "': " & strError
                    Exit For
                End If
            End If

            If boolDeleteShape = True Then
                schemShape.Shape.Delete()
            Else
                ' Applied to every shape that survives its condition, through the recursive
                ' setter.
                SwVisioShape.SetCellIntegerValueRecursively(schemShape.Shape, "LineColor", 0)

                ' Delete SwTool Schematic data
                For j As Integer = schemShape.Shape.Section(VisSectionIndices.visSectionUser).Count - 1 To 0 Step -1
                    ' The loop runs from the last User row down to row 0, so deleting row j does
                    ' not shift the rows still to be checked. A row is removed when the first
                    ' eight characters of its column-0 result, upper-cased, are "SW TOOLS".
                    If UCase(Left(schemShape.Shape.CellsSRC(VisSectionIndices.visSectionUser, j, 0).ResultStr(0), 8)) = "SW TOOLS" Then
                        schemShape.Shape.DeleteRow(VisSectionIndices.visSectionUser, j)
                    End If
                Next

                ' If this shape has an OLD double click event
                '   Copy that string to the new property at the shape level
                Dim strDoubleClickFormula As String = SwVisioShape.GetCellStringValue(schemShape.Shape, "Prop.SwShapeOldDblClickEvent")
                If strDoubleClickFormula <> String.Empty Then
                    SwVisioShape.SetCellFormula(schemShape.Shape, "EventDblClick", strDoubleClickFormula)
                End If

                ' This code handles multiple expressions when the
                '   script code contains multiple expressions on separate lines
                If schemShape.SwShapeScriptCode <> String.Empty Then
                    ' The cast needs the caller to pass a
                    ' GenerateDrawingExpressionEvaluateParameters; both generators do. Setting
                    ' Shape here is how the SETSHAPECELLVALUE callback knows which shape to
                    ' change.
                    CType(evalParams, VeltaLiaPrometheusDrawing.GenerateDrawingExpressionEvaluateParameters).Shape = schemShape.Shape

                    ' Lines are evaluated one at a time in order, and empty lines are skipped; the
                    ' first failing line stops all further processing of the drawing.
                    Dim arrLines() As String = SwString.SplitLines(schemShape.SwShapeScriptCode, True)

                    For Each strLine As String In arrLines
                        If strLine <> String.Empty Then
                            ' Run the procedure in the string
                            ' The Shape object is passed through evalParams

                            strDoubleClickFormula = frm.EvaluateExpression(strLine, evalParams, strError)

                            ' Every script line must evaluate to the exact string "True". Any
                            ' other result stops the whole drawing; the evaluation error, or else
                            ' the returned text, becomes the error message.
                            If strDoubleClickFormula <> "True" Then
                                If strError = String.Empty Then strError = strDoubleClickFormula
                                strError = "Unable to evaluate expression '" & strLine & "' in Shape '" & schemShape.SwShapeName & "': " & strError
                                Return strError
                            End If
                        End If
                    Next
                End If

                ' Only shapes flagged for ungrouping whose Type is 2 are handled here.
                If schemShape.SwShapeUngroup AndAlso schemShape.Shape.Type = 2 Then
                    ' Members are copied into a plain list before Ungroup is called, so the list
                    ' still holds their references for scanning afterwards.
                    Dim listGroupVisioShapes As New List(Of Visio.Shape)
                    For Each visShape2 As Visio.Shape In schemShape.Shape.Shapes
                        listGroupVisioShapes.Add(visShape2)
                    Next

                    Try
                        schemShape.Shape.Ungroup()
                    Catch ex As Exception
                        strError = "Unable to ungroup shape '" & schemShape.Shape.Name & ": " & ex.Message
                        Exit For
                    End Try

                    ' Members are scanned into a fresh list rather than added to the one being
                    ' looped over, so the outer loop never visits them.
                    Dim listGroupSchematicShapes As New SchematicShapeList
                    listGroupSchematicShapes.AddShapes(listGroupVisioShapes, strError)

                    If strError <> String.Empty Then
                        Return strError
                    End If

                    ' The same two passes run on the members, so nested flagged groups are
                    ' ungrouped level by level.
                    strError = ProcessShapeList(frm, listGroupSchematicShapes, evalParams)
                    If strError <> String.Empty Then
                        Return strError
                    End If

                End If

            End If
        Next

        Return strError
    End Function

    ''' <summary>
    ''' On success the returned document is still open in its own Visio instance, and the caller
    ''' must close it. On a processing error, Visio is quit and Nothing is returned with the message
    ''' in strError. Exceptions from opening or processing quit Visio and are rethrown.
    ''' </summary>
    Public Shared Function GenerateSchematicDrawing(ByVal frm As VeltaLiaFormPrometheus, ByVal boolEmbedPointListAndSoe As Boolean, ByVal boolMakeVisible As Boolean, ByRef strError As String) As Visio.Document
        frm.StatusText = "Generating Schematic Drawing..."

        Dim evalParams As New GenerateDrawingExpressionEvaluateParameters
        evalParams.SymbolTableVariantCollection = frm.GetSymbolValues

        ' The path is joined by plain concatenation, so ResourcesPath must already end with a
        ' directory separator.
        Dim strTemplateDrawingPath As String = frm.ResourcesPath & "Schematic.vsd"

        Dim visioApplication As Visio.Application = New Visio.Application

        ' Get this Visible = False for testing phases
        visioApplication.Visible = False

        ' Lets the form repaint the status text before the slow Visio work starts.
        System.Windows.Forms.Application.DoEvents()

        Dim visioDoc As Visio.Document = Nothing
        Try
            ' visOpenCopy opens a copy of the template, so the template file itself is not
            ' changed.
            visioDoc = visioApplication.Documents.OpenEx(strTemplateDrawingPath, VisOpenSaveArgs.visOpenCopy)

            strError = ProcessDrawing(frm, visioDoc, evalParams)
        Catch
            ' Errors raised while shutting Visio down are ignored, so the original exception is
            ' the one rethrown.
            Try
                visioApplication.AlertResponse = 1
                visioApplication.Quit()
            Catch
            End Try
            Throw
        End Try
        If strError <> String.Empty Then
        Else
            If boolMakeVisible = True Then
                visioApplication.ActiveWindow.WindowState = VisWindowStates.visWSMaximized

                visioApplication.Visible = True
                SwVisioApplication.Maximize(visioApplication)
            End If
        End If

        frm.StatusText = String.Empty

        ' AlertResponse is set before Close and Quit, as on every shutdown path in this class.
        If strError <> String.Empty AndAlso Not visioApplication Is Nothing Then
            visioApplication.AlertResponse = 1

            visioDoc.Close()
            visioApplication.Quit()

            visioDoc = Nothing
        End If

        Return visioDoc
    End Function

    ''' <summary>
    ''' Generates the schematic hidden, copies the active page's shapes (except the first one found
    ''' with a Prop.B1 cell) and pastes them as a metafile picture at the first Word paragraph whose
    ''' text begins with the placeholder tag. The Visio instance is closed on every path that
    ''' produced a document. Returns True only when strError ends up empty.
    ''' </summary>
    Public Shared Function GenerateEmbeddedSchematicDrawing(ByVal frm As VeltaLiaFormPrometheus, ByVal wordDoc As Word.Document, ByVal strPlaceHolderTag As String, ByRef strError As String) As Boolean
        frm.StatusText = "Generating Embedded Schematic..."

        Dim visioDoc As Visio.Document = GenerateSchematicDrawing(frm, False, False, strError)
        ' The error branch is taken when either no document came back or an error message was set.
        If (Not visioDoc Is Nothing AndAlso strError = String.Empty) = False Then
            strError = "Unable to generate Schematic drawing: " & strError

        Else
            ' Not visible yet, now we need to Copy the schematic and Paste it here

            ' Find the 'B1' named shape (the border), and copy everything except it

            Dim visPage As Visio.Page = visioDoc.Application.ActivePage
            Dim visWindow As Visio.Window = visioDoc.Application.ActiveWindow

            Dim BorderShape As Visio.Shape = Nothing
            ' Only the active page's shapes are searched and copied, so other pages of the
            ' schematic are not embedded.
            For Each visShape As Visio.Shape In visPage.Shapes
                If SwVisioShape.CellExists(visShape, "Prop.B1", False) = True Then
                    BorderShape = visShape
                    Exit For
                End If
            Next

            ' Selecting everything and then deselecting the border shape yields a selection of all
            ' other shapes, which Copy places on the clipboard.
            visWindow.SelectAll()
            If Not BorderShape Is Nothing Then
                visWindow.Select(BorderShape, VisSelectArgs.visDeselect)
            End If
            visWindow.Selection.Copy()

            ' Find the drawing paragraph in the Word document
            Dim wordParagraph As Word.Paragraph = Nothing

            ' StartsWith compares case-sensitively, and the first matching paragraph is used.
            For Each para As Word.Paragraph In wordDoc.Paragraphs
                If para.Range.Text.StartsWith(strPlaceHolderTag) = True Then
                    wordParagraph = para
                    Exit For
                End If
            Next

            If wordParagraph Is Nothing Then
                strError = "Unable to find placeholder tag '" & strPlaceHolderTag & "' in destination document"
            Else
                ' Insert a Paragraph after the one found here
                wordParagraph.Range.InsertParagraphAfter()

                ' Paste Special into the paragraph
                wordParagraph.Range.Select()

                ' The paste lands on the selected range of the tag paragraph, and the paragraph
                ' inserted after it follows the picture.
                wordDoc.Application.Selection.PasteSpecial(, , Word.WdOLEPlacement.wdInLine, , Word.WdPasteDataType.wdPasteMetafilePicture)
            End If
        End If

        ' The generated document exists only to be copied, so it is closed whether or not the
        ' paste succeeded.
        If Not visioDoc Is Nothing Then
            Dim visioApp As Visio.Application = visioDoc.Application
            visioApp.AlertResponse = 1

            visioDoc.Close()
            visioApp.Quit()

            visioDoc = Nothing
        End If

        frm.StatusText = String.Empty

        Return (strError = String.Empty)
    End Function

#End Region

#Region "Generate Ds 2005 Drawing"
    ''' <summary>
    ''' Chooses the template from the symbol table's ControllerConfiguration, checks that the
    ''' configuration exists and that the template has a 'System' page, and then processes it as
    ''' ProcessDrawing does. Every failure jumps to ExitFunction, which quits Visio and returns
    ''' Nothing. On success the document is returned open and shown maximised.
    ''' </summary>
    Public Shared Function GenerateDsDrawingDocument(ByVal frm As VeltaLiaFormPrometheus, ByVal boolEmbedPointListAndSoe As Boolean, ByRef strError As String) As Visio.Document
        Dim visioApplication As Visio.Application = Nothing
        Dim visDoc As Visio.Document = Nothing

        ' The configuration name is taken from the symbol table, because of the possibility
        '   that there are multiple configurations

        frm.StatusText = "Generating Designer Suite 2005 Drawing..."

        Dim evalParams As New GenerateDrawingExpressionEvaluateParameters
        evalParams.SymbolTableVariantCollection = frm.GetSymbolValues
        ' Unlike the schematic path, this path installs the custom function callback, so script
        ' lines can call SETSHAPECELLVALUE.
        evalParams.CustomBifCallback = AddressOf Aldenor.Qt.Prometheus.VeltaLiaPrometheusDrawing.GenerateDsDrawingBifCallback


        Dim svConfiguration As SwVariant = evalParams.SymbolTableVariantCollection("ControllerConfiguration")

        If svConfiguration Is Nothing Then
            strError = "Unable to find defined value for ControllerConfiguration property."
            GoTo ExitFunction
        End If
        Dim strConfiguration As String = svConfiguration.ToString
        ' A value of "0" is treated the same as an empty one: no configuration selected.
        If strConfiguration = "0" OrElse strConfiguration = String.Empty Then
            strError = "There is no selected Controller Configuration"
            GoTo ExitFunction
        End If

        ' The configuration lookup only confirms that the name is known before the template path
        ' is built from it.
        Dim config As ConfigurationInfo = frm.Configurations.FindByConfigurationName(strConfiguration)

        If config Is Nothing Then
            strError = "Cannot find configuration with name '" & strConfiguration & "'"
            GoTo ExitFunction
        End If

        ' For a configuration named "Alpha", the template is ResourcesPath & "Alpha.Ds.vsd".
        Dim strDrawingPath As String = frm.ResourcesPath & strConfiguration & ".Ds.vsd"

        visioApplication = New Visio.Application

        ' Get this Visible = False for testing phases
        visioApplication.Visible = False

        visioApplication.Visible = False

        System.Windows.Forms.Application.DoEvents()

        Try
            visDoc = visioApplication.Documents.OpenEx(strDrawingPath, VisOpenSaveArgs.visOpenCopy)
        Catch ex As Exception
            strError = "Unable to open template '" & strDrawingPath & "': " & ex.Message
            GoTo ExitFunction
        End Try

        Dim pageSystem As Visio.Page
        Try
            ' An absent page makes Item throw, which is turned into an error message and handled
            ' by the common exit.
            pageSystem = visDoc.Pages.Item("System")
        Catch ex As Exception
            strError = "Unable to find 'System' page in template drawing file: " & ex.Message
            GoTo ExitFunction
        End Try


        strError = ProcessDrawing(frm, visDoc, evalParams)
        If strError <> String.Empty Then
            GoTo ExitFunction
        End If

        Try
            visioApplication.ActiveWindow.WindowState = VisWindowStates.visWSMaximized

            visioApplication.Visible = True
            SwVisioApplication.Maximize(visioApplication)
        Catch ex As Exception
            ' A failure while showing the window is swallowed. Because strError is still empty,
            ' the processed document is returned anyway.
            visioApplication = Nothing


        End Try

ExitFunction:
        frm.StatusText = String.Empty

        ' Shutdown errors are ignored so the first error message is the one reported.
        If strError <> String.Empty AndAlso Not visioApplication Is Nothing Then
            Try
                visioApplication.AlertResponse = 1
                If Not visDoc Is Nothing Then
                    visDoc.Close()
                End If
                visioApplication.Quit()

            Catch ex As Exception

            End Try

            visDoc = Nothing
        End If


        Return visDoc
    End Function


#End Region


#Region "Generate Ds Drawing BifCallback"
    ''' <summary>
    ''' Handles custom function calls from evaluated script lines. The first parameter names the
    ''' command, and only SETSHAPECELLVALUE is recognised. Any error is returned as an error variant
    ''' rather than thrown.
    ''' </summary>
    Public Shared Function GenerateDsDrawingBifCallback(ByVal exprNode As SwExpressionNode, ByVal evalParams As SwExpressionEvaluateParameters) As SwVariant
        Dim strError As String = String.Empty

        Dim resultVariant As SwVariant = Nothing

        Dim paramVariantCollection As New SwVariantCollection

        ' First put the command into the variant, then set the other variants
        Dim strCommandName As String = exprNode.ParametersOneBased(1).Evaluate(evalParams).CastTo(SwVariantType.String, "").ValString
        ' The command name is trimmed and upper-cased, so "setShapeCellValue " matches.
        Select Case strCommandName.ToUpper.Trim
            Case "SETSHAPECELLVALUE"
                ' Expects a command string, a cell name string and a value of any type. A failed
                ' check exits the Select, and any message it put in strError is returned as an
                ' error variant.
                If exprNode.EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String, SwVariantType.String, SwVariantType.Any}, paramVariantCollection, strError) = False Then
                    Exit Select
                End If

                ' The target is the shape ProcessShapeList stored before running the current
                ' script line; without one the call fails.
                Dim visShape As Visio.Shape = CType(evalParams, VeltaLiaPrometheusDrawing.GenerateDrawingExpressionEvaluateParameters).Shape

                If visShape Is Nothing Then
                    strError = "Unable to Set Shape Cell.  No shape is specified."
                Else
                    ' With parameters "SetShapeCellValue", "Prop.Label", 3, the cell name is
                    ' "Prop.Label" and the Integer branch below writes 3 through
                    ' SetCellIntegerValue.
                    Dim strCellFormula As String = paramVariantCollection(2).ValString
                    Dim svSetValue As SwVariant = paramVariantCollection(3)

                    Dim result As Boolean = False

                    ' The setter is chosen by the value's variant type. A type not listed here
                    ' leaves result False without an error, so the call returns a False Boolean
                    ' rather than an error.
                    Select Case svSetValue.VariantType
                        Case SwVariantType.Boolean
                            result = SwVisioShape.SetCellBooleanValue(visShape, strCellFormula, svSetValue.ValBoolean)

                        Case SwVariantType.Integer
                            result = SwVisioShape.SetCellIntegerValue(visShape, strCellFormula, svSetValue.ValInteger)

                        Case SwVariantType.Double
                            result = SwVisioShape.SetCellDoubleValue(visShape, strCellFormula, svSetValue.ValDouble)

                        Case SwVariantType.String
                            result = SwVisioShape.SetCellStringValue(visShape, strCellFormula, svSetValue.ValString)

                        ' Dates are written as strings produced by SwDate.Format with the pattern
                        ' shown.
                        Case SwVariantType.DateTime
                            result = SwVisioShape.SetCellStringValue(visShape, strCellFormula, SwDate.Format(svSetValue.ValDateTime, "mm/dd/yyyy"))

                        Case SwVariantType.Error
                            strError = svSetValue.ValString
                            result = False

                        Case SwVariantType.Identifier
                            strError = "Unable to set cell to Identifier value"
                            result = False

                        Case SwVariantType.Null
                            strError = "Unable to set cell value to Null value"
                            result = False

                    End Select

                    resultVariant = New SwVariant(result)

                End If

            Case Else
                strError = "Unknown CALL function: " & strCommandName
        End Select

        ' An error message takes precedence over any result, so Error, Identifier and Null values
        ' all come back as error variants.
        If strError <> String.Empty Then
            Return New SwVariant(SwVariantType.Error, strError)
        End If

        Return resultVariant

    End Function

#End Region  ' GenerateDrawing BifCallback




    ''' <summary>
    ''' Adds the shape currently being scripted to the standard evaluation parameters, so
    ''' ProcessShapeList and the custom callback can share it.
    ''' </summary>
    Public Class GenerateDrawingExpressionEvaluateParameters
        Inherits SwExpressionEvaluateParameters

        ''' <summary>
        ''' Assigned by ProcessShapeList before a shape's script lines run, and read by
        ''' GenerateDsDrawingBifCallback.
        ''' </summary>
        Public Shape As Visio.Shape
    End Class

End Class

End Namespace
