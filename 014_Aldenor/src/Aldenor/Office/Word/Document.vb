' Automates Word through COM interop to fill documents from a parameter collection, and adds
' helpers for paging, selecting, finding, deleting, saving and closing. The three entry functions
' run the same pipeline: update styles, set document variables, swap tags (for example "<Name>" or
' "{Name}") for values or DOCVARIABLE fields, refresh fields, then save. Tag replacement depends
' on GetAllRangesWithText and AddShapeRangesToList to gather every text range in the body,
' headers, footers and text boxes. Most helpers report failure through a ByRef strError string or
' a returned message instead of throwing, and later steps run only while that string is still
' empty.
Imports Microsoft.Office.Interop.Word
Imports Word = Microsoft.Office.Interop.Word
Imports Aldenor.Types

Namespace Aldenor.Office.Word
Partial Public Class Document
    ''' <summary>
    ''' Returns the hosting Word application, or Nothing when doc is Nothing or when reading the
    ''' property throws, for example on a disconnected COM object.
    ''' </summary>
    Public Shared Function GetApplication(ByVal doc As Microsoft.Office.Interop.Word.Document) As Microsoft.Office.Interop.Word.Application
        Try
            Return doc?.Application
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Gets the page count from Word's statistics engine and returns 0 on any failure;
    ''' SelectPageText treats 0 as meaning no page is valid.
    ''' </summary>
    Public Shared Function PageCount(ByVal wordDoc As Microsoft.Office.Interop.Word.Document) As Integer
        Dim intPageCount As Integer

        Try
            intPageCount = wordDoc.ComputeStatistics(WdStatistic.wdStatisticPages)
            Return intPageCount
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Switching to print layout and straight back leaves the pane in normal view, whatever view it
    ''' was in before.
    ''' </summary>
    Public Shared Sub Repaginate(ByVal wordDoc As Microsoft.Office.Interop.Word.Document)
        wordDoc.ActiveWindow.ActivePane.View.Type = WdViewType.wdPrintView
        wordDoc.ActiveWindow.ActivePane.View.Type = WdViewType.wdNormalView
    End Sub

    ''' <summary>
    ''' An empty strSaveAs saves in place, and any other value saves under that path. Returns
    ''' String.Empty on success or the exception message on failure, so callers can assign the
    ''' result straight to their error string.
    ''' </summary>
    Public Shared Function Save(ByVal wordDoc As Microsoft.Office.Interop.Word.Document, Optional ByVal strSaveAs As String = "") As String
        Try
            If strSaveAs = String.Empty Then
                wordDoc.Save()
            Else
                wordDoc.SaveAs(strSaveAs)
            End If
        Catch ex As Exception
            Return ex.Message
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Selects the text of the given page and copies it to the clipboard as a picture.
    ''' </summary>
    Public Shared Sub SelectPageText(ByVal wordDoc As Microsoft.Office.Interop.Word.Document, ByVal intPageNumber As Integer)
        Dim intPageCount As Integer
        Dim objSelection As Selection

        ' A page count of 0 from a failed PageCount makes every page number fail the range check
        ' below, so the method exits without touching the selection.
        intPageCount = PageCount(wordDoc)

        ' Don/t attempt to extract text if incorrect page number specified.
        If intPageNumber < 1 OrElse intPageNumber > intPageCount Then
            Exit Sub
        End If

        ' Pages before the last extend the selection to the start of the following page. The last
        ' page has no following page, so it extends to the end of the document instead.
        If intPageNumber < intPageCount Then
            objSelection = wordDoc.Application.Selection
            objSelection.ExtendMode = False
            ' Example for page 3 of 5: GoTo with name "3" puts the insertion point at the start of
            ' page 3, and the next GoTo with count 1 and extend on stretches the selection to the
            ' start of page 4.
            objSelection.GoTo(WdGoToItem.wdGoToPage, WdGoToDirection.wdGoToNext, , CStr(intPageNumber))

            ' Select to the start of the next page.
            objSelection.ExtendMode = True
            objSelection.GoTo(WdGoToItem.wdGoToPage, WdGoToDirection.wdGoToNext, 1, "")
            objSelection.CopyAsPicture()
        Else
            ' Selecting the last page in the an WordDoc.
            objSelection = wordDoc.Application.Selection
            objSelection.ExtendMode = False
            ' Go to the last page in the source document.
            objSelection.GoTo(WdGoToItem.wdGoToPage, WdGoToDirection.wdGoToNext, , CStr(intPageNumber))
            ' Select to the end of the document.
            objSelection.ExtendMode = True
            objSelection.EndKey(WdUnits.wdStory, WdMovementType.wdExtend)
            objSelection.CopyAsPicture()
        End If
    End Sub

    '*************************************************************************************************************************************************************************************************************'
    'NOTE: Loads a Word template, iterates through the SwParameterCollection, replaces all Tags with their appropriate values, and saves the new document at the specified location'
    '*************************************************************************************************************************************************************************************************************'
    Public Shared Function GenerateWordDocumentAndReplaceDocumentVariablesAndTags(ByVal strTemplateFullPath As String, ByVal params As SwParameterCollection, ByVal strTempPath As String, ByRef strError As String, Optional ByVal boolShowWord As Boolean = False, Optional ByVal strSaveAsFullPath As String = "", Optional ByVal boolSaveChangesIntoOriginalFile As Boolean = False, Optional ByVal boolParmsFormatedWithBraces As Boolean = False, Optional ByVal boolUpdateStyles As Boolean = True) As Microsoft.Office.Interop.Word.Document
        ' Returns the opened document even when a step fails, so the caller owns it, must check
        ' strError, and must close it.
        Dim newDoc As Microsoft.Office.Interop.Word.Document = Nothing

        If strTemplateFullPath = String.Empty Then Return newDoc

        'Open Template in Word
        newDoc = Application.OpenDocument(strTemplateFullPath, Not boolSaveChangesIntoOriginalFile, boolShowWord, False, strError, Nothing, False)
        If newDoc Is Nothing Then Return newDoc

        Try
            ' Runs the steps in a fixed order and stops at the first one that leaves strError
            ' non-empty. Fields are refreshed only after both variables and tags have been
            ' written.
            If boolUpdateStyles Then newDoc.UpdateStyles()

            'Assign Variables to the Template
            SetDocumentVariableValues(newDoc, params, strError)
            If strError <> String.Empty Then Return newDoc

            'Replace Tags with Values
            ReplaceTagsWithRealValues(newDoc, params, strError, boolParmsFormatedWithBraces)
            If strError <> String.Empty Then Return newDoc

            'Update Document Variables
            UpdateFields(newDoc, strError)
            If strError <> String.Empty Then Return newDoc

            'Save New Document 
            'gets saved as the same filename if no SaveAs Path is Specified
            If strSaveAsFullPath <> String.Empty Then
                ' After SaveAs the document refers to the new path, so the final Save further down
                ' writes to that copy and not to the template.
                strError = Save(newDoc, strSaveAsFullPath)
                If strError <> String.Empty Then Return newDoc
            End If

            'Show Document
            If boolShowWord Then newDoc.Application.Visible = True

            ' Turns off the print preview that UpdateFields opens as its last step.
            newDoc.Application.PrintPreview = False

            'Save Document
            newDoc.Save()
        Catch ex As Exception
            strError = "An error has occured while creating the document and replacing the document variables: " & ex.Message
        End Try

        Return newDoc
    End Function

    '*************************************************************************************************************
    'NOTE: Opens a Word document and replaces all Tags with their appropriate values, then saves it at a location
    '*************************************************************************************************************
    Public Shared Function OpenDocumentAndReplaceTags(ByVal strTemplateFullPath As String, ByVal params As SwParameterCollection, ByRef strError As String, Optional ByVal boolShowWord As Boolean = False, Optional ByVal strSaveAsFullPath As String = "", Optional ByVal boolParmsFormatedWithBraces As Boolean = False, Optional ByVal boolUpdateStyles As Boolean = True) As Microsoft.Office.Interop.Word.Document
        ' Same pipeline as GenerateWordDocumentAndReplaceDocumentVariablesAndTags, without setting
        ' document variables, updating fields or the final in-place save. Unless a SaveAs path is
        ' given, the replaced text stays unsaved in the open document.
        Dim newDoc As Microsoft.Office.Interop.Word.Document = Nothing

        If strTemplateFullPath = String.Empty Then Return newDoc

        'Open Template in Word
        newDoc = Application.OpenDocument(strTemplateFullPath, True, boolShowWord, False, strError, Nothing, False)
        If newDoc Is Nothing Then Return newDoc

        Try
            If boolUpdateStyles Then newDoc.UpdateStyles()

            'Replace Tags with Values
            ReplaceTagsWithRealValues(newDoc, params, strError, boolParmsFormatedWithBraces)
            If strError <> String.Empty Then Return newDoc

            'Save New Document 
            If strSaveAsFullPath <> String.Empty Then
                strError = Save(newDoc, strSaveAsFullPath)
                If strError <> String.Empty Then Return newDoc
            End If

            'Show Document
            If boolShowWord Then newDoc.Application.Visible = True

            newDoc.Application.PrintPreview = False
        Catch ex As Exception
            strError = "Unable to update document: " & ex.Message
        End Try

        Return newDoc
    End Function

    '***************************************************************************************************************************************************************************************************************************************************************
    ' Loads a Word template, iterates through the SwParameterCollection, replaces all document variables or Tags with their appropriate values, and saves the new document at the specified location
    '***************************************************************************************************************************************************************************************************************************************************************
    Public Shared Function ReplaceDocumentVariablesAndTags(
        ByVal docWord As Microsoft.Office.Interop.Word.Document,
        ByVal params As SwParameterCollection,
        ByRef strError As String,
        Optional ByVal boolShowWord As Boolean = False,
        Optional ByVal strSaveAsFullPath As String = "",
        Optional ByVal boolParmsFormatedWithBraces As Boolean = False,
        Optional ByVal boolUpdateStyles As Boolean = True,
        Optional boolReplaceTagsWithDocVariables As Boolean = False,
        Optional boolCloseDocWhenFinished As Boolean = False
    ) As SwMessageCollection
        ' Progress lines and any final error are gathered in the returned collection, and the
        ' outcome is also left in strError. A Nothing document returns an empty collection with
        ' strError untouched.
        Dim listMessages As New SwMessageCollection

        If docWord Is Nothing Then Return listMessages

        Try
            'Update Styles
            If boolUpdateStyles Then docWord.UpdateStyles()

            'Assign Variables to the Template
            listMessages.AddMessage("Assigning Variables", 0, 0)
            SetDocumentVariableValues(docWord, params, strError)
            ' Exit Try skips the remaining steps but still reaches the block after End Try, so
            ' every failure is recorded as an error message.
            If strError <> String.Empty Then Exit Try

            'Replace Tags with Values
            If boolReplaceTagsWithDocVariables Then
                ' With boolReplaceTagsWithDocVariables set, tags become DOCVARIABLE fields through
                ' ReplaceTagsWithFieldCodes rather than literal text.
                ReplaceTagsWithFieldCodes(docWord, params, strError, boolParmsFormatedWithBraces)
                If strError <> String.Empty Then Exit Try
            Else
                listMessages.AddMessage("Replacing Tags with Values", 0, 0)
                ReplaceTagsWithRealValues(docWord, params, strError, boolParmsFormatedWithBraces)
                If strError <> String.Empty Then Exit Try
            End If

            'Update Document Variables
            listMessages.AddMessage("Updating Document Variables", 0, 0)
            ' Errors from UpdateFields are written to strError, so the check below stops before
            ' saving.
            UpdateFields(docWord, strError)
            If strError <> String.Empty Then Exit Try

            listMessages.AddMessage("Saving Changes", 0, 0)
            'Save New Document 
            'gets saved as the same filename if no SaveAs Path is Specified
            If strSaveAsFullPath <> String.Empty Then
                ' Both branches go through Save, which saves in place for an empty path. Its
                ' returned message replaces whatever strError held.
                strError = Save(docWord, strSaveAsFullPath)
            Else
                strError = Save(docWord, "")
            End If
            If strError <> String.Empty Then Exit Try

            'Show Document
            If boolShowWord Then
                docWord.Application.Visible = True
            Else
                ' The document is closed only when it is kept hidden and the caller asked for it.
                ' Once it is closed, the caller's docWord reference must not be used again.
                docWord.Application.Visible = False
                If boolCloseDocWhenFinished Then
                    docWord.Close()
                End If
            End If
        Catch ex As Exception
            strError = "An error has occured while replacing the document variables: " & ex.Message
        End Try

        If strError <> String.Empty Then
            listMessages.AddError("Unable to Generate Document: " & strError, 0, 0)
        End If

        ' Writes the full message log to the debug output, one entry per line.
        Debug.Write(listMessages.GetMessageLog(True, vbCrLf, 0, False))

        Return listMessages
    End Function

    '**********************************************************************************************************
    'NOTE: Iterates through each section of the document and deletes text in each text frame matching passed-in
    '**********************************************************************************************************
    Public Shared Sub DeleteTextInAllSections(ByVal wdDoc As Microsoft.Office.Interop.Word.Document, ByVal strFindText As String)
        ' The shapes are copied into a list first, so deleting a shape does not disturb the
        ' collection being enumerated.
        For Each shp As Shape In wdDoc.Shapes.Cast(Of Shape)().ToList()
            ' Any shape that throws while being read, such as one without a text frame, is skipped
            ' silently. Each shape whose text contains strFindText is deleted whole, not just the
            ' matching text.
            Try
                Dim XVal As Single = shp.Top
                Dim strText As String
                Dim txtFrame As TextFrame
                Dim txtRange As Microsoft.Office.Interop.Word.Range

                shp.Select()
                txtFrame = shp.TextFrame
                txtRange = txtFrame.TextRange
                strText = txtRange.Text

                If strText.Contains(strFindText) Then
                    shp.Delete()
                End If

            Catch ex As Exception

            End Try
        Next

        ' doc.Range() covers the main text story. A successful Find moves myRng onto the match, so
        ' Delete removes only the first occurrence, searched without matching case or whole words.
        Dim myRng As Microsoft.Office.Interop.Word.Range = wdDoc.Range()
        myRng.Find.Execute(strFindText, False, False)

        If myRng.Find.Found Then
            myRng.Delete()
        End If

    End Sub

    '**************************************************************************************************************************************
    'NOTE: Iterates through each section of the document and attempts to find text in each text frame matching passed-in, and returns or deletes it.
    '**************************************************************************************************************************************
    Public Shared Function FindTextInAllSections(ByVal wdDoc As Microsoft.Office.Interop.Word.Document, ByVal strFindText As String, Optional ByVal deleteItem As Boolean = False) As Microsoft.Office.Interop.Word.Range
        ' Returns the text range of the first shape whose text contains strFindText, or else the
        ' first match in the main story. It returns Nothing when nothing is found or when
        ' deleteItem removed the match.
        For Each shp As Shape In wdDoc.Shapes
            Try
                Dim XVal As Single = shp.Top
                Dim strText As String = String.Empty
                Dim txtFrame As TextFrame
                Dim txtRange As Microsoft.Office.Interop.Word.Range

                shp.Select()
                txtFrame = shp.TextFrame
                txtRange = txtFrame.TextRange
                strText = txtRange.Text

                If strText.Contains(strFindText) Then
                    If deleteItem Then
                        shp.Delete()
                        Return Nothing
                    Else
                        Return shp.TextFrame.TextRange
                    End If
                End If

            Catch ex As Exception

            End Try
        Next

        Dim myRng As Microsoft.Office.Interop.Word.Range = wdDoc.Range()
        ' When Find succeeds, myRng is narrowed to the matched text, so the returned or deleted
        ' range is the match itself and not the whole document.
        myRng.Find.Execute(strFindText, False, False)

        If myRng.Find.Found Then
            If deleteItem Then
                myRng.Delete()
                Return Nothing
            Else
                Return myRng
            End If
        Else
            Return Nothing
        End If

    End Function

    '************************************************************************
    ' Selects all elements in the document.
    '************************************************************************
    Public Shared Sub SelectAll(ByVal doc As Microsoft.Office.Interop.Word.Document)
        Try
            ' Errors are swallowed, so a failed selection leaves the previous selection in place.
            doc.Range().Select()
        Catch ex As Exception
        End Try
    End Sub

    '************************************************************************
    ' Unselects all elements in the document.
    '************************************************************************
    Public Shared Sub UnselectAll(ByVal doc As Microsoft.Office.Interop.Word.Document)
        Try
            ' Range(0, 0) is an empty range at the start of the document, so selecting it
            ' collapses the selection there.
            doc.Range(0, 0).Select()
        Catch ex As Exception
        End Try
    End Sub

    '************************************************************************
    ' Finds the passed in text and replaces it with alternate text.
    '************************************************************************
    Public Shared Sub FindAndReplaceAll(ByVal doc As Microsoft.Office.Interop.Word.Document, ByVal strFindText As String, ByVal strReplaceText As String)
        Try
            ' Replacement acts on the current selection, so the whole document is selected first,
            ' then collapsed again afterwards.
            SelectAll(doc)

            With doc.Application.Selection.Find
                .Text = strFindText
                .Replacement.Text = strReplaceText
                .Forward = True
                ' The search wraps and matches literally without regard to case, so "abc" also
                ' replaces "ABC". Any exception is swallowed, which can leave the whole document
                ' selected.
                .Wrap = WdFindWrap.wdFindContinue
                .Format = False
                .MatchCase = False
                .MatchWholeWord = False
                .MatchWildcards = False
                .MatchSoundsLike = False
                .MatchAllWordForms = False
            End With
            doc.Application.Selection.Find.Execute(Replace:=WdReplace.wdReplaceAll)

            UnselectAll(doc)
        Catch ex As Exception
        End Try
    End Sub

    '************************************************************************
    ' Closes the document without saving changes.
    '************************************************************************
    Public Shared Sub CloseNoSave(ByRef wdDoc As Microsoft.Office.Interop.Word.Document)
        ' Alerts are turned off so Word shows no save prompt, then restored to the level read
        ' beforehand. Because wdDoc is ByRef, the caller's variable is set to Nothing even when
        ' closing throws.
        If wdDoc Is Nothing Then Exit Sub

        Try
            Dim app As Microsoft.Office.Interop.Word.Application = wdDoc.Application
            Dim am As WdAlertLevel = app.DisplayAlerts

            app.DisplayAlerts = WdAlertLevel.wdAlertsNone
            wdDoc.Close(WdSaveOptions.wdDoNotSaveChanges)

            app.DisplayAlerts = am
        Catch ex As Exception

        End Try

        wdDoc = Nothing
    End Sub

    ''' <summary>
    ''' Same close sequence as CloseNoSave, but wdDoc is passed ByVal and is not cleared, so the
    ''' caller still holds a reference to the closed document.
    ''' </summary>
    Public Shared Sub BadCloseNoSave(ByVal wdDoc As Microsoft.Office.Interop.Word.Document)
        If wdDoc Is Nothing Then Exit Sub

        Try
            Dim app As Microsoft.Office.Interop.Word.Application = wdDoc.Application
            Dim am As WdAlertLevel = app.DisplayAlerts

            app.DisplayAlerts = WdAlertLevel.wdAlertsNone
            wdDoc.Close(WdSaveOptions.wdDoNotSaveChanges)

            app.DisplayAlerts = am
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ranges are gathered once before the loop. A failure with one parameter overwrites strError
    ''' and moves on to the next parameter, so only the last failure's message remains.
    ''' </summary>
    Public Shared Sub ReplaceTagsWithRealValues(ByVal doc As Microsoft.Office.Interop.Word.Document, ByVal params As SwParameterCollection, ByRef strError As String, Optional ByVal boolParmsFormatedWithBraces As Boolean = False)
        Dim listRanges As List(Of Microsoft.Office.Interop.Word.Range) = GetAllRangesWithText(doc)
        For Each mapping As SwParameter In params
            'Loop through each Range in the Document
            Debug.WriteLine("Mapping field " & mapping.ToString)
            Try
                Dim strFind As String = mapping.ParameterName
                If boolParmsFormatedWithBraces Then
                    ' Example: ParameterName "Client" is searched as "{Client}" when
                    ' boolParmsFormatedWithBraces is set, and as "<Client>" otherwise.
                    strFind = "{" & strFind & "}"
                Else
                    strFind = "<" & strFind & ">"
                End If

                For Each document_range As Microsoft.Office.Interop.Word.Range In listRanges
                    Dim intLoops As Integer = 1
                    ' Each pass duplicates the range, finds one occurrence and overwrites it. The
                    ' loop ends when the tag is gone from the range, Find misses it, or the pass
                    ' cap is hit.
                    Do While document_range.Text.Contains(strFind)
                        ' Each pass searches a fresh duplicate of the range, because a successful
                        ' Find narrows the searched range to the match.
                        Dim work_range As Microsoft.Office.Interop.Word.Range = document_range.Duplicate

                        With work_range.Find
                            .Text = strFind
                            .MatchWholeWord = True
                            .Forward = True
                            .Wrap = WdFindWrap.wdFindContinue
                        End With
                        If Not work_range.Find.Execute() Then Exit Do

                        work_range.Text = mapping.ParameterValue

                        intLoops += 1
                        ' intLoops starts at 1 and grows by one after each replacement, so a
                        ' single range gets at most 100 replacements per tag.
                        If intLoops > 100 Then
                            ' Prevent infinite loops
                            Exit Do
                        End If
                    Loop
                Next
            Catch ex As Exception
                strError = "An error has occured while replacing tags with values: " & ex.Message
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Returns True when any range contained strFind. Every match is first overwritten with a
    ''' single space, and a DOCVARIABLE field is then added over it. For strFind "&lt;Client&gt;"
    ''' the field text is strDocVariablePrefix followed by "Client ".
    ''' </summary>
    Public Shared Function ReplaceTagWithFieldCode(ByVal listRanges As List(Of Microsoft.Office.Interop.Word.Range), ByVal mapping As SwParameter, ByVal strFind As String, ByVal strDocVariablePrefix As String, ByRef strError As String) As Boolean
        Dim boolChanges As Boolean = False
        For Each document_range As Microsoft.Office.Interop.Word.Range In listRanges
            document_range.Select()

            'Loop through each Range in the Document
            If document_range.Text IsNot Nothing AndAlso document_range.Text.Contains(strFind) Then
                Dim strInsertText As String = strDocVariablePrefix & mapping.ParameterName

                Dim work_range As Microsoft.Office.Interop.Word.Range = document_range.Duplicate
                ' Positional arguments are the find text, match case off and whole word off.
                work_range.Find.Execute(strFind, False, False)

                Do While work_range.Find.Found AndAlso work_range.Text IsNot Nothing AndAlso work_range.Text.Contains(strFind)
                    work_range.Text = " "
                    work_range.Fields.Add(work_range, Microsoft.Office.Interop.Word.WdFieldType.wdFieldDocVariable, strInsertText & " ", False)
                    ' After a field is inserted, the search restarts on a fresh duplicate of the
                    ' whole range. The loop ends once Find no longer reports a match.
                    work_range = document_range.Duplicate
                    work_range.Find.Execute(strFind, False, False)
                Loop

                boolChanges = True
            End If
        Next
        Return boolChanges
    End Function

    ''' <summary>
    ''' Collects the body, the three headers and three footers of every section, text-box ranges in
    ''' those headers and footers, and the text of the document's own shapes. Only non-Nothing
    ''' ranges with non-blank text are returned, in collection order.
    ''' </summary>
    Public Shared Function GetAllRangesWithText(ByVal doc As Microsoft.Office.Interop.Word.Document) As List(Of Microsoft.Office.Interop.Word.Range)
        Dim listRangesNonSort As New List(Of Microsoft.Office.Interop.Word.Range)
        For Each section As Section In doc.Sections
            listRangesNonSort.Add(section.Range)
            section.Range.Select()
            listRangesNonSort.Add(section.Headers(WdHeaderFooterIndex.wdHeaderFooterEvenPages).Range)
            listRangesNonSort.Add(section.Headers(WdHeaderFooterIndex.wdHeaderFooterFirstPage).Range)
            listRangesNonSort.Add(section.Headers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Range)
            listRangesNonSort.Add(section.Footers(WdHeaderFooterIndex.wdHeaderFooterEvenPages).Range)
            listRangesNonSort.Add(section.Footers(WdHeaderFooterIndex.wdHeaderFooterFirstPage).Range)
            listRangesNonSort.Add(section.Footers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Range)

            ' Pauses 100 ms for each section, so a ten-section document waits about one second
            ' here.
            System.Threading.Thread.Sleep(100)

            AddShapeRangesToList(listRangesNonSort, section.Headers(WdHeaderFooterIndex.wdHeaderFooterEvenPages).Shapes)
            AddShapeRangesToList(listRangesNonSort, section.Headers(WdHeaderFooterIndex.wdHeaderFooterFirstPage).Shapes)
            AddShapeRangesToList(listRangesNonSort, section.Headers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Shapes)
            AddShapeRangesToList(listRangesNonSort, section.Footers(WdHeaderFooterIndex.wdHeaderFooterEvenPages).Shapes)
            AddShapeRangesToList(listRangesNonSort, section.Footers(WdHeaderFooterIndex.wdHeaderFooterFirstPage).Shapes)
            AddShapeRangesToList(listRangesNonSort, section.Footers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Shapes)
        Next
        AddShapeRangesToList(listRangesNonSort, doc.Shapes)

        Dim listRanges As New List(Of Microsoft.Office.Interop.Word.Range)
        For Each range_item As Microsoft.Office.Interop.Word.Range In listRangesNonSort
            If range_item Is Nothing Then
                'already added
            ElseIf range_item.Text Is Nothing Then
                'nothing to do
            ElseIf range_item.Text.Trim = String.Empty Then
                'nothing to do
            Else
                'Add it
                listRanges.Add(range_item)
            End If
        Next

        ' Runs after collection, once the selecting and activating above is done.
        SwLateBinding.WordTurnReadingLayoutOff(doc)
        Return listRanges
    End Function

    ''' <summary>
    ''' Each shape is selected and activated before its text frame is read. A shape that throws, for
    ''' example one without a text frame, is skipped, and so is a failure while enumerating the
    ''' collection.
    ''' </summary>
    Private Shared Sub AddShapeRangesToList(ByVal listRanges As List(Of Microsoft.Office.Interop.Word.Range), ByVal shapes As Shapes)
        Try
            For Each shape_item As Microsoft.Office.Interop.Word.Shape In shapes
                Try
                    shape_item.Select()
                    shape_item.Activate()

                    Dim textFrame As Microsoft.Office.Interop.Word.TextFrame = shape_item.TextFrame

                    ' HasText is a tri-state integer, so 0 means no text and any other value, such
                    ' as -1 for true, adds the range.
                    If textFrame.HasText = 0 Then
                        'nothing to do
                    Else
                        listRanges.Add(textFrame.TextRange)
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub


    '************************************************************************'
    ' Updates all Document Variables       '
    '************************************************************************'
    Public Shared Sub UpdateFields(ByVal doc As Microsoft.Office.Interop.Word.Document, ByRef strError As String)
        Dim rngDoc As Microsoft.Office.Interop.Word.Range
        Try
            ' Updates fields in the body, then in every header, then in text shapes, and finally
            ' in each section's body, headers and footers once more. Any exception outside the
            ' inner handlers ends the method and sets strError.
            rngDoc = doc.Range(doc.Content.Start, doc.Content.End)
            rngDoc.Fields.Update()

            For i As Integer = 1 To doc.Sections.Count
                ' Enumerating the Headers collection reaches each header kind a section has.
                ' Footers are updated only in the per-section pass further down.
                For Each header As HeaderFooter In doc.Sections.Item(i).Headers
                    header.Range.Fields.Update()
                Next
            Next

            If doc.Shapes.Count <> 0 Then
                Try
                    ' When Word is hidden the document is activated before its shapes are visited.
                    If doc.Application.Visible = False Then
                        doc.Activate()
                    End If
                    For Each shape As Shape In doc.Shapes
                        If ShapeHasText(shape) Then
                            'change made to try and fix slow headers and footers
                            If shape.Type = Microsoft.Office.Core.MsoShapeType.msoPicture Then
                                ' Shapes of type msoPicture are skipped even when they report
                                ' text. A failed update on one shape is ignored so the remaining
                                ' shapes are still updated.
                                Continue For
                            End If
                            Try
                                shape.TextFrame.ContainingRange.Fields.Update()
                            Catch ex As Exception
                            End Try
                        End If
                    Next shape
                Catch ex As Exception

                End Try
            End If

            With doc
                For headerCount As Integer = 1 To .Sections.Count
                    With .Sections(headerCount)
                        .Range.Fields.Update()
                        .Headers(WdHeaderFooterIndex.wdHeaderFooterEvenPages).Range.Fields.Update()
                        .Headers(WdHeaderFooterIndex.wdHeaderFooterFirstPage).Range.Fields.Update()
                        .Headers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Range.Fields.Update()
                        .Footers(WdHeaderFooterIndex.wdHeaderFooterEvenPages).Range.Fields.Update()
                        .Footers(WdHeaderFooterIndex.wdHeaderFooterFirstPage).Range.Fields.Update()
                        .Footers(WdHeaderFooterIndex.wdHeaderFooterPrimary).Range.Fields.Update()
                    End With
                Next
            End With

            ' Leaves the document in print preview.
            ' GenerateWordDocumentAndReplaceDocumentVariablesAndTags and
            ' OpenDocumentAndReplaceTags turn this off afterwards through
            ' Application.PrintPreview.
            doc.PrintPreview()
        Catch ex As Exception
            strError = "An error has occured while updating document variables: " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' A shape whose TextFrame cannot be read, or that has none, counts as having no text, so
    ''' callers never see the exception.
    ''' </summary>
    Private Shared Function ShapeHasText(ByVal shape As Shape) As Boolean
        Try
            Return shape.TextFrame IsNot Nothing AndAlso shape.TextFrame.HasText <> 0
        Catch ex As Exception
            Return False
        End Try
    End Function


End Class
End Namespace
