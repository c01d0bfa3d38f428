' Fills Word report templates for the Prometheus form: a template is opened read-only in a new
' Word instance, and each tag paragraph such as <PointList> or <Image> is either replaced with
' generated content or deleted. The merged generator walks the include flags in a fixed order and
' hands each chosen section to its own generator, stopping at the first one that leaves text in
' strError. Errors travel through a shared ByRef strError string rather than through exceptions,
' so the steps test it against String.Empty and callers must pass it in empty. A Visio overload
' places sequence pages on a drawing page instead.
#Region "Namespaces"

Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.IO

#End Region

Namespace Prometheus

Public Class VeltaLiaPrometheusDocument

    '--------------------------------------------------------------
    ' Public Constants
    '--------------------------------------------------------------
    Public Enum MergedDocumentInclude
        ''' <summary>
        ''' Values are distinct powers of two so they combine with Or into one mask; for example
        ''' PointList Or Image gives 1 + 16 = 17, while None (0) selects nothing, so every
        ''' placeholder handled by the merged generator is deleted.
        ''' </summary>
        None = 0
        PointList = 1
        SequenceOfOperations = 2
        Schematic = 4
        PartList = 8
        Image = 16
        LaborList = 32
    End Enum 'MergedDocumentInclude

    '--------------------------------------------------------------
    ' Public Shared Routines
    '--------------------------------------------------------------
    Public Shared Function FindPlaceHolderTag( _
            ByVal wordDoc As Word.Document, _
            ByVal strPlaceHolderTag As String, _
            ByRef strError As String _
        ) As Word.Paragraph

        ' Only the first paragraph whose text starts with the tag is returned, so the tag must
        ' begin its paragraph and any later copy of it is left in place.
        For Each wordParagraph As Word.Paragraph In wordDoc.Paragraphs
            Dim rngParagraph As Word.Range = wordParagraph.Range
            If rngParagraph.Text.StartsWith(strPlaceHolderTag) Then
                Return wordParagraph
            End If 'If rngParagraph.Text.StartsWith(strPlaceHolderTag)
        Next 'For Each wordParagraph As Word.Paragraph In wordDoc.Paragraphs

        ' strError is written only when no paragraph matches; a match leaves the caller's value
        ' untouched.
        strError = "Unable to find placeholder tag '" & strPlaceHolderTag & "' in template document"
        Return Nothing

    End Function 'FindPlaceHolderTag

    Public Shared Sub RemovePlaceHolderTag( _
        ByVal wordDoc As Word.Document, _
        ByVal strPlaceHolderTag As String, _
        ByRef strError As String)

        ' A missing tag is not fatal here: callers in this file pass String.Empty as the ByRef
        ' argument, so the message FindPlaceHolderTag writes goes into a temporary and is dropped.
        Dim placeHolderParagaph As Word.Paragraph = FindPlaceHolderTag(wordDoc, strPlaceHolderTag, strError)
        If placeHolderParagaph IsNot Nothing Then
            'If the placeholder paragraph is found delete the paragraph text associated with the placeholder tag
            placeHolderParagaph.Range.Delete()
        End If 'If placeHolderParagaph IsNot Nothing

    End Sub 'RemovePlaceHolderTag

    Public Shared Function GenerateSequenceDocument(ByVal frm As VeltaLiaFormPrometheus, _
        ByVal strUserTemplateFileName As String, _
        ByVal strPlaceHolderTag As String, _
        ByVal boolMakeVisible As Boolean, _
        ByRef strError As String) As Word.Document

        ' Each call starts its own Word process; it is quit here only when the template fails to
        ' open, otherwise the caller owns the returned document and its application.
        Dim wordApp As Word.Application = New Word.Application
        Dim wordDoc As Word.Document = Nothing
        Try
            ' The third argument opens the template read-only, so generation cannot write back to
            ' the user's template file.
            wordDoc = wordApp.Documents.Open(strUserTemplateFileName, , True)

        Catch ex As Exception
            strError = "Unable to open user template '" & strUserTemplateFileName & "': " & ex.Message
            wordApp.Quit()
            ' Jumping past generation leaves wordDoc as Nothing, which is what the function
            ' returns when the open fails.
            GoTo LEAVE_GenerateSchematicDrawing
        End Try 'Try wordDoc...Catch ex As Exception

        ' The Boolean result is not used; a failure shows only in strError, and the document is
        ' returned either way.
        GenerateEmbeddedSequenceDocument(frm, wordDoc, strPlaceHolderTag, strError)
        If boolMakeVisible Then
            wordApp.Visible = True
        End If 'If boolMakeVisible Then

LEAVE_GenerateSchematicDrawing:


        Return wordDoc


    End Function 'GenerateSequenceDocument

    Public Shared Function GenerateEmbeddedSequenceDocument(ByVal frm As VeltaLiaFormPrometheus, _
            ByVal docDestination As Word.Document, _
            ByVal strPlaceHolderTag As String, _
            ByRef strError As String) As Boolean

        frm.StatusText = "Generating Sequence of Operations Document..."

        'Compile Symbol Table as Variant Types
        Dim evalParams As New Aldenor.Data.Expressions.SwExpressionEvaluateParameters
        evalParams.SymbolTableVariantCollection = frm.GetSymbolValues

        Dim wordApp As Word.Application = docDestination.Application

        ' The section text comes from a fixed resource file, and ResourcesPath is joined to the
        ' name directly, so it needs its trailing separator.
        Dim strFileName As String = frm.ResourcesPath & "Sequence of Operations.doc"
        ' The source document is loaded into the destination's own Word application, so both
        ' documents live in the same Word process.
        Dim treeDoc As VeltaLiaPrometheusDocumentTree = _
            VeltaLiaPrometheusDocumentTree.LoadFromWordDocument(strFileName, _
            docDestination.Application, strError)
        ' These checks assume strError was empty on entry; any earlier text would skip generation
        ' and make the call report failure.
        If strError <> String.Empty Then GoTo LEAVE_GenerateEmbeddedSequenceDocument

        treeDoc.GenerateDocument(frm, docDestination, strPlaceHolderTag, strError)
        If strError <> String.Empty Then GoTo LEAVE_GenerateEmbeddedSequenceDocument

LEAVE_GenerateEmbeddedSequenceDocument:
        ' The loaded source document is closed without saving on both the error and the success
        ' path, so changes made to it are discarded.
        If treeDoc.WordDocument IsNot Nothing Then
            treeDoc.WordDocument.Close(False)
            treeDoc.WordDocument = Nothing
        End If

        frm.StatusText = String.Empty

        ' True means no step left an error message.
        Return strError = String.Empty

    End Function 'GenerateEmbeddedSequenceDocument

    Public Shared Function GenerateEmbeddedSequenceDocument(ByVal frm As VeltaLiaFormPrometheus, _
            ByVal visDoc As Microsoft.Office.Interop.Visio.Document, _
            ByVal strTemplatePageName As String, _
            ByVal strError As String) As Boolean

        Dim wordDoc As Word.Document = Nothing

        frm.StatusText = "Generating Embedded Sequence of Operations..."

        Dim visPage As Microsoft.Office.Interop.Visio.Page
        Try
            ' Pages.Item raises an exception when no page has the given name, which is turned into
            ' the error message here.
            visPage = visDoc.Pages.Item(strTemplatePageName)
        Catch ex As Exception
            strError = "Unable to find '" & strTemplatePageName & "' page in template drawing file: " & ex.Message
            GoTo LEAVE_GenerateEmbeddedSequenceDocument
        End Try 'Try visPage = Catch ex As Exception

        If wordDoc Is Nothing Then
            strError = "Unable to generate Sequence of Operations document: " & strError
        Else

            Aldenor.Office.Word.Document.Repaginate(wordDoc)

            Aldenor.Office.Word.Document.SelectPageText(wordDoc, 1)
            Dim visShape As Microsoft.Office.Interop.Visio.Shape
            Try
                visPage.PasteSpecial(49162, False, False)
                visShape = visPage.Shapes.Item(visPage.Shapes.Count)
            Catch ex As Exception
                strError = "Unable to paste Sequence of Operations (Page 1): " & ex.Message
                GoTo LEAVE_GenerateEmbeddedSequenceDocument
            End Try 'Try visPage.PasteSpecial(...) Catch ex As Exception

            ' With LocPinX at 0 and LocPinY bound to Height, the pin is the shape's top-left
            ' corner, so PinX 1 and PinY 10 put the first page's top-left at (1, 10), sized 6.5
            ' wide by 9 high.
            Aldenor.Office.SwVisioShape.SetCellDoubleValue(visShape, "LocPinX", 0) 'Collapse to left side of shape
            Aldenor.Office.SwVisioShape.SetCellFormula(visShape, "LocPinY", "Height") 'Use Top Side to pin Shape
            Aldenor.Office.SwVisioShape.SetCellDoubleValue(visShape, "PinX", 1)
            Aldenor.Office.SwVisioShape.SetCellDoubleValue(visShape, "PinY", 10)
            Aldenor.Office.SwVisioShape.SetCellDoubleValue(visShape, "Width", 6.5)
            Aldenor.Office.SwVisioShape.SetCellDoubleValue(visShape, "Height", 9)

            ' A second page goes beside the first: PinX 8 is the first page's left edge 1 plus its
            ' width 6.5 plus a 0.5 gap, at the same top of 10.
            If Aldenor.Office.Word.Document.PageCount(wordDoc) > 1 Then

                Aldenor.Office.Word.Document.SelectPageText(wordDoc, 2)
                Try
                    visPage.PasteSpecial(49162, False, False)
                    visShape = visPage.Shapes.Item(visPage.Shapes.Count)
                Catch ex As Exception
                    strError = "Unable to paste Sequence of Operations (Page 2): " & ex.Message
                    GoTo LEAVE_GenerateEmbeddedSequenceDocument
                End Try 'Try visPage.PasteSpecial(...) Catch ex As Exception

                Aldenor.Office.SwVisioShape.SetCellDoubleValue(visShape, "LocPinX", 0) 'Collapse to left side of shape
                Aldenor.Office.SwVisioShape.SetCellFormula(visShape, "LocPinY", "Height") 'Use Top Side to pin Shape
                Aldenor.Office.SwVisioShape.SetCellDoubleValue(visShape, "PinX", 8)
                Aldenor.Office.SwVisioShape.SetCellDoubleValue(visShape, "PinY", 10)
                Aldenor.Office.SwVisioShape.SetCellDoubleValue(visShape, "Width", 6.5)
                Aldenor.Office.SwVisioShape.SetCellDoubleValue(visShape, "Height", 9)

            End If 'If Aldenor.Office.Word.Document.PageCount(wordDoc) > 1 Then

            'Close or Quit Word
            Try
                ' Marking the document saved lets Quit close Word without a save prompt; any error
                ' from Quit is ignored.
                wordDoc.Saved = True
                wordDoc.Application.Quit()
            Catch ex As Exception

            End Try 'Try wordDoc.Saved = True Catch ex As Exception

        End If 'If wordDoc Is Nothing Then

LEAVE_GenerateEmbeddedSequenceDocument:

        Return strError = String.Empty

    End Function 'GenerateEmbeddedSequenceDocument

    Public Shared Function GenerateEmbeddedImage(ByVal frm As VeltaLiaFormPrometheus, _
            ByVal docDestination As Word.Document, _
            ByVal strPlaceHolderTag As String, _
            ByRef strError As String) As Boolean

        Dim wordApp As Word.Application = docDestination.Application

        ' The image shown in frm.pbxPage1 is passed to Word through the system clipboard,
        ' replacing whatever the clipboard held.
        Dim bmpImage As Bitmap = CType(frm.pbxPage1.Image, Bitmap)
        Clipboard.SetImage(bmpImage)

        Dim placeHolderParagaph As Word.Paragraph = _
            FindPlaceHolderTag(docDestination, strPlaceHolderTag, strError)
        If placeHolderParagaph Is Nothing Then
            ' This replaces the message FindPlaceHolderTag wrote, naming the destination document
            ' rather than the template.
            strError = "Unable to find placeholder tag '" & strPlaceHolderTag & "' in destination document"
        Else
            'Insert New Paragraph Mark After Placeholder Paragraph
            placeHolderParagaph.Range.InsertParagraphAfter()

            'Paste image at placeholder
            placeHolderParagaph.Range.Select()
            ' Pasting over the selected placeholder paragraph replaces the tag text with the
            ' bitmap inline; the paragraph mark inserted just before keeps the text that followed
            ' the tag out of the image's paragraph.
            docDestination.Application.Selection.PasteSpecial( _
                Placement:=Microsoft.Office.Interop.Word.WdOLEPlacement.wdInLine, _
                DataType:=Microsoft.Office.Interop.Word.WdPasteDataType.wdPasteBitmap)

        End If 'If placeHolderParagaph Is Nothing

        Return strError = String.Empty

    End Function 'GenerateEmbeddedImage

    Public Shared Function GenerateMergedDocument(ByVal frm As VeltaLiaFormPrometheus, _
            ByVal strUserTemplateFileName As String, _
            ByVal intIncludeFlags As MergedDocumentInclude, _
            ByVal boolMakeVisible As Boolean, _
            ByRef strError As String) As Microsoft.Office.Interop.Word.Document

        ' A new Word process is started per call; on any failure below it is quit, and on success
        ' it stays running with the returned document.
        Dim wordApp As Word.Application = New Word.Application
        Dim wordDoc As Word.Document = Nothing
        Try
            ' Read-only open keeps the template file itself unchanged while sections are merged
            ' into the opened copy.
            wordDoc = wordApp.Documents.Open(strUserTemplateFileName, , True)
        Catch ex As Exception
            strError = "Unable to open user template '" & strUserTemplateFileName & "': " & ex.Message
            GoTo LEAVE_GenerateMergedDocument

        End Try 'Try wordDoc = wordApp.Documents.Open(strUserTemplateFileName, , True)

        ' The Boolean overload does the section work; only strError is consulted afterwards.
        GenerateMergedDocument(frm, wordDoc, intIncludeFlags, boolMakeVisible, strError)

LEAVE_GenerateMergedDocument:
        ' On failure the half-built document is closed unsaved, Word is quit and Nothing is
        ' returned; when the template failed to open, wordDoc is still Nothing, so only Quit runs.
        If strError <> String.Empty AndAlso wordApp IsNot Nothing Then

            If wordDoc IsNot Nothing Then
                wordDoc.Close(False)
            End If 'If wordDoc IsNot Nothing Then

            wordApp.Quit()
            wordDoc = Nothing

        ElseIf boolMakeVisible Then

                ' Word is shown only on success; with boolMakeVisible False the instance stays
                ' hidden and belongs to the caller.
                wordApp.Visible = True

        End If 'If strError <> String.Empty AndAlso wordApp IsNot Nothing Then

            Return wordDoc

    End Function 'GenerateMergedDocument

    Public Shared Function GenerateMergedDocument(ByVal frm As VeltaLiaFormPrometheus, _
            ByVal docDestination As Word.Document, _
            ByVal intIncludeFlags As MergedDocumentInclude, _
            ByVal boolMakeVisible As Boolean, _
            ByRef strError As String) As Boolean

        frm.StatusText = "Generating Document..."

        ' Sections are handled in a fixed order: PointList, SequenceOfOperations, Schematic,
        ' Image, then PartList. For flags 17 (PointList Or Image) the point list and image are
        ' generated while the other three tags are deleted. The first error jumps to the exit,
        ' leaving the later placeholders in the document untouched.
        If ((intIncludeFlags And MergedDocumentInclude.PointList) > 0) Then
            VeltaLiaPrometheusSpreadsheet.GenerateEmbeddedPointListSpreadsheet(frm, docDestination, "<PointList>", strError)
            If strError <> String.Empty Then GoTo LEAVE_GenerateMergedDocument
        Else
            ' Deselected sections have their tag paragraph deleted; passing String.Empty discards
            ' the not-found message, so a template without that tag is still accepted.
            RemovePlaceHolderTag(docDestination, "<PointList>", String.Empty)
        End If 'If ((intIncludeFlags And MergedDocumentInclude.PointList) > 0) Then

        If ((intIncludeFlags And MergedDocumentInclude.SequenceOfOperations) > 0) Then
            GenerateEmbeddedSequenceDocument(frm, docDestination, _
                "<SequenceOfOperations>", strError)

            If strError <> String.Empty Then GoTo LEAVE_GenerateMergedDocument
        Else
            RemovePlaceHolderTag(docDestination, "<SequenceOfOperations>", String.Empty)
        End If 'If ((intIncludeFlags And MergedDocumentInclude.SequenceOfOperations) > 0) Then

        If ((intIncludeFlags And MergedDocumentInclude.Schematic) > 0) Then
            VeltaLiaPrometheusDrawing.GenerateEmbeddedSchematicDrawing(frm, docDestination, "<Schematic>", strError)
            If strError <> String.Empty Then GoTo LEAVE_GenerateMergedDocument
        Else
            RemovePlaceHolderTag(docDestination, "<Schematic>", String.Empty)
        End If 'If ((intIncludeFlags And MergedDocumentInclude.Schematic) > 0) Then

        If ((intIncludeFlags And MergedDocumentInclude.Image) > 0) Then
            GenerateEmbeddedImage(frm, docDestination, "<Image>", strError)
            If strError <> String.Empty Then GoTo LEAVE_GenerateMergedDocument
        Else
            RemovePlaceHolderTag(docDestination, "<Image>", String.Empty)
        End If 'If ((intIncludeFlags And MergedDocumentInclude.Image) > 0) Then

        'Insert PartList from Prometheus Grid
        If ((intIncludeFlags And MergedDocumentInclude.PartList) > 0) Then

            'Generate PartList Using List Table for Prometheus Grid
            Dim dtblPartList As DataTable = CType(frm.dgvPartList.DataSource, DataTable)
            ' The part-list grid must be bound to a DataTable, since the CType above throws on any
            ' other data source type.
            VeltaLiaPrometheusPartList.GenerateEmbeddedPartList(frm, docDestination, _
            "<PartList>", dtblPartList, _
            strError)
            If strError <> String.Empty Then GoTo LEAVE_GenerateMergedDocument

        Else
            RemovePlaceHolderTag(docDestination, "<PartList>", String.Empty)
        End If 'If MergedDocumentInclude.PartList Then

LEAVE_GenerateMergedDocument:
        ' The status text is cleared both on success and on every early exit through this label.
        frm.StatusText = String.Empty
        Return strError = String.Empty

    End Function 'GenerateMergedDocument

End Class 'VeltaLiaPrometheusDocument

End Namespace
