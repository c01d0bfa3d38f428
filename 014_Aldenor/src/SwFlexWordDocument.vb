' Wraps an Open XML word-processing package so callers can open it from a file or from an already
' open package, edit its content, fill document variables and tagged parameters, and save it back.
' Loading goes through LoadFile, which sets Document and the stored path, and most members that
' touch Document first check it for Nothing and then do nothing. Paragraph-level work runs on
' SwFlexWordParagraph wrappers built by the Paragraphs property over headers, body and footers.
' Variable and style work edits the settings and style parts directly. SaveAs writes a copy,
' closes the open package and reloads the copy, so element references taken before a save belong
' to the closed package. The file and save methods report failures through a ByRef strError string
' that callers test for being non-empty.
Imports System.IO
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports Aldenor.IO
Imports Aldenor.Types

''' <summary>
''' Keeps at most one open package in Document; loading replaces it without closing the previous
''' one, so callers switching files should call CloseDocument first.
''' </summary>
Public Class SwFlexWordDocument
    ''' <summary>
    ''' Public and writable, so callers can swap the package directly; IsReadOnly and the stored
    ''' path are not updated when they do, and Save relies on both.
    ''' </summary>
    Public Document As WordprocessingDocument = Nothing
    ''' <summary>
    ''' Set from the open mode by each loader; Save refuses to write while it is True, and SaveAs
    ''' reloads with the same value.
    ''' </summary>
    Private IsReadOnly As Boolean = False
    ''' <summary>
    ''' Path that Save writes back to. It stays empty until a successful LoadFile, a path given to
    ''' the package constructor, or a successful SaveAs; LoadFileInPlace leaves it as it was.
    ''' </summary>
    Private mvarDocumentLocation As String = String.Empty
    Public ReadOnly Property DocumentLocation As String
        Get
            Return mvarDocumentLocation
        End Get
    End Property


    ''' <summary>
    ''' Builds a fresh list of wrappers on each read, in the order header parts, body, footer parts,
    ''' so every read is a full scan. Any exception yields an empty list rather than the paragraphs
    ''' gathered so far.
    ''' </summary>
    Public ReadOnly Property Paragraphs As List(Of SwFlexWordParagraph)
        Get
            ' With no package loaded, an empty list is returned rather than Nothing, so callers
            ' can loop without a check.
            If Document Is Nothing Then Return New List(Of SwFlexWordParagraph)

            Try
                Dim listOfParagraphs As New List(Of SwFlexWordParagraph)

                'HEADER PARTS
                For Each hdrPart In Document.MainDocumentPart.HeaderParts
                    For Each p In hdrPart.RootElement.Descendants(Of Wordprocessing.Paragraph).ToList
                        Dim newP = New SwFlexWordParagraph(p, Document)
                        listOfParagraphs.Add(newP)
                    Next
                Next

                'DOCUMENT BODY
                Dim docBody As Body = Document.MainDocumentPart.Document.Body
                ' Descendants includes paragraphs nested in tables, so table cell paragraphs
                ' appear here in document order alongside top-level ones.
                For Each p In docBody.Descendants(Of Wordprocessing.Paragraph).ToList
                    Dim newP = New SwFlexWordParagraph(p, Document)
                    listOfParagraphs.Add(newP)
                Next

                'FOOTER PARTS
                For Each footPart In Document.MainDocumentPart.FooterParts
                    For Each p In footPart.RootElement.Descendants(Of Wordprocessing.Paragraph).ToList
                        Dim newP = New SwFlexWordParagraph(p, Document)
                        listOfParagraphs.Add(newP)
                    Next
                Next

                Return listOfParagraphs

            Catch ex As Exception
                Return New List(Of SwFlexWordParagraph)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Leaves Document as Nothing; members that check for it then do nothing until LoadFile or
    ''' LoadFileInPlace is called.
    ''' </summary>
    Public Sub New()
        'no setup needed
    End Sub
    ''' <summary>
    ''' Wraps a package the caller already opened, taking read-only state from its access mode.
    ''' Without strDocumentFullPath, Save reports a missing path, though SaveAs still works and sets
    ''' the path.
    ''' </summary>
    Public Sub New(fdoc As WordprocessingDocument, Optional strDocumentFullPath As String = "")
        Me.Document = fdoc
        Me.IsReadOnly = fdoc.FileOpenAccess = IO.FileAccess.Read
        mvarDocumentLocation = strDocumentFullPath
    End Sub
    ''' <summary>
    ''' On failure Document stays Nothing and the message lands in strError, so callers must test
    ''' strError after construction.
    ''' </summary>
    Public Sub New(strFullPath As String, ByRef strError As String, Optional boolReadOnly As Boolean = False)
        LoadFile(strFullPath, strError, boolReadOnly)
    End Sub
    ''' <summary>
    ''' Returns Nothing whenever strError is non-empty after loading, so the caller gets either a
    ''' loaded instance or Nothing plus a message.
    ''' </summary>
    Public Shared Function OpenFile(strFullPath As String, ByRef strError As String, Optional boolReadOnly As Boolean = False) As SwFlexWordDocument
        Dim oDoc As New SwFlexWordDocument(strFullPath, strError, boolReadOnly)

        If strError <> String.Empty Then
        Else
            Return oDoc
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Opens through a stream from SwFile.OpenFileAsStream rather than by path. An existing
    ''' Document is replaced without being closed, and any exception becomes a message in strError;
    ''' Document keeps its old value when Open itself throws.
    ''' </summary>
    Public Sub LoadFile(strFullPath As String, ByRef strError As String, Optional boolReadOnly As Boolean = False)
        Try
            Me.IsReadOnly = boolReadOnly
            Dim docOpenSettings As New DocumentFormat.OpenXml.Packaging.OpenSettings
            ' With AutoSave off, closing or disposing the package does not write changes back to
            ' its source, which SaveAs depends on when it closes the package after writing the
            ' copy.
            docOpenSettings.AutoSave = False
            Dim docStream As Stream = SwFile.OpenFileAsStream(strFullPath, strError, True)

            ' Any message from the stream call stops the load before WordprocessingDocument.Open
            ' is reached; Document and the stored path are only set on the success branch.
            If strError <> String.Empty Then
                strError = $"Unable to open '{strFullPath}': {strError}"
                Exit Sub
            Else
                ' The editable flag is the inverse of boolReadOnly, keeping the package's open
                ' mode in step with IsReadOnly, which Save checks.
                Dim wordDoc As WordprocessingDocument = WordprocessingDocument.Open(docStream, Not boolReadOnly, docOpenSettings)
                Me.Document = wordDoc
                mvarDocumentLocation = strFullPath
            End If

        Catch ex As Exception
            strError = $"Unable to open '{strFullPath}': {ex.Message}"
        End Try

    End Sub
    ''' <summary>
    ''' Opens the file by path instead of through a separate stream. Unlike LoadFile it leaves the
    ''' stored path untouched, so Save only works afterwards if a path was set earlier.
    ''' </summary>
    Public Sub LoadFileInPlace(strFullPath As String, ByRef strError As String, Optional boolReadOnly As Boolean = False)
        Try
            Me.IsReadOnly = boolReadOnly
            Dim docOpenSettings As New DocumentFormat.OpenXml.Packaging.OpenSettings
            docOpenSettings.AutoSave = False

            Dim wordDoc As WordprocessingDocument = WordprocessingDocument.Open(strFullPath, Not boolReadOnly, docOpenSettings)
            Me.Document = wordDoc

        Catch ex As Exception
            strError = $"Unable to open '{strFullPath}': {ex.Message}"
        End Try
    End Sub
    ''' <summary>
    ''' Writes back to the stored path by delegating to SaveAs with overwrite allowed, which also
    ''' closes and reopens the package. Each refusal sets strError and leaves the package open and
    ''' unchanged.
    ''' </summary>
    Public Sub Save(ByRef strError As String)
        If Document Is Nothing Then
            strError = "Unable to save Document: Document Object not set to instance of object"
        ElseIf Me.IsReadOnly Then
            strError = "Unable to save Document: Document set to read-only"
        Else
            If Me.DocumentLocation = String.Empty Then
                strError = "Unable to save Document: Document does not have path."
            Else
                SaveAs(DocumentLocation, strError)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes a copy of the open package to strPathToSave, then closes the current package and
    ''' reopens the saved file, so afterwards Document is a new object. strError is never cleared
    ''' here, so callers should pass it empty: a message already present on entry makes the method
    ''' stop right after closing, leaving Document pointing at the closed package.
    ''' </summary>
    Public Sub SaveAs(strPathToSave As String, ByRef strError As String,
                      Optional boolAllowOverwrite As Boolean = True,
                      Optional boolEnsureUniqueFileName As Boolean = False,
                      Optional boolEnsurePathExists As Boolean = False)

        If Document Is Nothing Then
            strError = "Unable to save Document: Document object reference not set to instance of object"
        Else
            Try
                ' Both parts are split off up front because the unique-name branch rebuilds the
                ' full path from them.
                Dim strBasePath As String = SwFile.FileSpecPath(strPathToSave, True)
                Dim strFileName As String = SwFile.FileSpecFileName(strPathToSave)

                ' The existence check only applies when overwrite and unique naming are both off;
                ' with unique naming on, a fresh name is chosen instead of failing. For example,
                ' overwrite off, unique off and an existing file gives the error and no write.
                If Not boolAllowOverwrite Then
                    If Not boolEnsureUniqueFileName Then
                        If SwFile.FileExists(strPathToSave) Then
                            strError = "Unable to save Document: Document Exists in the specified path."
                            Exit Sub
                        End If
                    End If
                End If

                If boolEnsurePathExists Then
                    SwDirectory.DirectoryEnsureExists(strBasePath)
                End If

                ' GetUniqueFileNameForSave receives the directory, the original file name and the
                ' pattern ' (0)'; its result is appended to strBasePath to form the path actually
                ' written.
                If boolEnsureUniqueFileName Then
                    strPathToSave = strBasePath & SwFile.GetUniqueFileNameForSave(strBasePath, strFileName, " (0)")
                End If

                ' Document.SaveAs writes the package to the new path and returns a second package
                ' opened on it; that one is closed and disposed at once because the file is
                ' reopened below through LoadFile.
                Dim DocAs As WordprocessingDocument = Document.SaveAs(strPathToSave)
                DocAs.Close()
                DocAs.Dispose()
                ' The original package must be closed before reloading, since LoadFile replaces
                ' Document without closing it.
                CloseDocument(strError)
                If strError <> String.Empty Then Exit Sub

                ' Reloading reuses IsReadOnly, so a package loaded read-only stays read-only after
                ' a SaveAs to a new path, and a later Save still refuses.
                LoadFile(strPathToSave, strError, IsReadOnly)
                If strError <> String.Empty Then Exit Sub

                mvarDocumentLocation = strPathToSave

            Catch ex As Exception
                strError = $"Unable to save Document: {ex.Message}"
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Closes and disposes the package but leaves Document referencing it, so the Is Nothing guards
    ''' in other members do not detect a closed package. strError is only written when closing
    ''' throws.
    ''' </summary>
    Public Sub CloseDocument(ByRef strError As String)
        If Document Is Nothing Then Exit Sub
        Try
            Document.Close()
            Document.Dispose()
        Catch ex As Exception
            strError = $"Unable to close Document: {ex.Message}"
        End Try
    End Sub

    ''' <summary>
    ''' Merges another docx file by copying its document variables and then cloning each top-level
    ''' body element onto the end of this body. Only the variables and body content move across;
    ''' nothing else from the source package is copied here. Once the source has opened, the Finally
    ''' block closes it.
    ''' </summary>
    Public Sub AppendFile(strPath As String, ByRef strError As String)

        ' With no package loaded, the method returns without setting strError, unlike the other
        ' refusals below.
        If Document Is Nothing Then
            Exit Sub
        End If

        If SwFile.FileExists(strPath) = False Then
            strError = "Unable to merge Files: Path not found"
            Exit Sub
        End If

        ' The check looks only at the text after the last dot, so a file with a different
        ' extension is refused before any attempt to open it.
        If SwString.StrRightAfterLastString(strPath, ".", "") <> "docx" Then
            strError = "Unable to merge Files: Document must be ""docx"" file."
            Exit Sub
        End If

        Dim oDoc = New SwFlexWordDocument(strPath, strError)
        If strError <> String.Empty Then
            strError = $"Unable to merge Files: {strError}"
        Else
            Try
                ' Variables go through AddDocumentVariable with overwrite off, so a name already
                ' present here keeps its value and the source value is dropped.
                For Each dv In oDoc.GetAllIndividualDocumentVariables
                    AddDocumentVariable(dv, False)
                Next

                ' Only the source's direct body children are read; nested content such as table
                ' rows travels inside them when each is cloned.
                Dim elementList As OpenXmlElementList = oDoc.Document.MainDocumentPart.Document.Body.ChildElements
                For Each child In elementList

                    ' The source body's section properties are skipped, so only this document's
                    ' own body-level section settings remain after the merge.
                    If child.GetType.Equals(GetType(SectionProperties)) Then

                    Else
                        ' InsertElementAtEnd appends a clone, leaving the source tree intact until
                        ' it is closed below.
                        InsertElementAtEnd(child)
                    End If

                Next
            Finally
                ' strError is passed in again, so a close failure here replaces any earlier
                ' message, while a successful close leaves it as it was.
                oDoc.CloseDocument(strError)
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Copies another open wrapper's paragraphs onto this body, one clone at a time. The source's
    ''' Paragraphs property includes its header and footer paragraphs and paragraphs nested in
    ''' tables, so all of these arrive as plain top-level body paragraphs. fDoc is not closed here;
    ''' its owner stays responsible for it.
    ''' </summary>
    Public Sub AppendFile(fDoc As SwFlexWordDocument, ByRef strError As String)

        ' A missing source is ignored silently, with strError left as it was.
        If fDoc Is Nothing OrElse fDoc.Document Is Nothing Then
            Exit Sub
        End If

        Try
            ' Assigning unique Id
            Dim altChunkId As String = "AltChunkID1"
            Dim mainPart As MainDocumentPart = Document.MainDocumentPart
            Dim chunk As AlternativeFormatImportPart = mainPart.AddAlternativeFormatImportPart(
               AlternativeFormatImportPartType.WordprocessingML, altChunkId)
            Dim mainDocBody As Body = Document.MainDocumentPart.Document.Body

            ' Inserting the paragraphs of the other document
            For Each p In fDoc.Paragraphs
                ' Each clone goes after whatever is currently the last direct paragraph of the
                ' body, which after the first insert is the previous clone, so source order is
                ' kept. A body with no direct paragraph makes Last throw, which is reported
                ' through strError.
                mainDocBody.InsertAfter(p.Paragraph.CloneNode(True), mainDocBody.Elements(Of Paragraph).Last)
            Next

            Dim docAsStream As New MemoryStream()
            docAsStream.Position = 0L

        Catch ex As Exception
            strError = $"Unable to Merge Documents: {ex.Message}"
        End Try

    End Sub

    ''' <summary>
    ''' The element itself is attached, not a clone, so it must not already belong to another tree;
    ''' the SDK rejects appending an element that already has a parent.
    ''' </summary>
    Public Sub InsertParagraphAtEnd(p As Wordprocessing.Paragraph)
        If Document Is Nothing Then Exit Sub
        Document.MainDocumentPart.Document.Body.AppendChild(p)
    End Sub
    ''' <summary>
    ''' Sets the wrapper's ParentDocument to this package before attaching its underlying paragraph,
    ''' which, as above, is attached rather than cloned.
    ''' </summary>
    Public Sub InsertParagraphAtEnd(p As SwFlexWordParagraph)
        If Document Is Nothing Then Exit Sub
        p.ParentDocument = Document
        Document.MainDocumentPart.Document.Body.AppendChild(p.Paragraph)
    End Sub
    ''' <summary>
    ''' The wrapper is built with no parent document; the overload above fills that in when it
    ''' attaches the paragraph.
    ''' </summary>
    Public Sub InsertParagraphAtEndOfDocument(strText As String)
        If Document Is Nothing Then Exit Sub
        Dim p As New SwFlexWordParagraph(strText, Nothing)
        InsertParagraphAtEnd(p)
    End Sub
    ''' <summary>
    ''' Unlike the single-paragraph overloads, each paragraph is cloned, so the source paragraphs
    ''' can stay where they are in another tree.
    ''' </summary>
    Public Sub InsertParagraphsAtEnd(listP As IEnumerable(Of Wordprocessing.Paragraph))
        If Document Is Nothing Then Exit Sub

        For Each p In listP
            Document.MainDocumentPart.Document.Body.AppendChild(p.CloneNode(True))
        Next
    End Sub

    ''' <summary>
    ''' Bookmark removal happens on xmlPart itself before cloning, so the caller's element loses
    ''' them too. Only direct BookmarkStart and BookmarkEnd children are removed, not ones deeper
    ''' inside.
    ''' </summary>
    Public Sub InsertElementAtEnd(xmlPart As OpenXmlElement, Optional boolRemoveBookmarks As Boolean = False)
        If Document Is Nothing Then Exit Sub
        If boolRemoveBookmarks Then
            xmlPart.RemoveAllChildren(Of BookmarkStart)()
            xmlPart.RemoveAllChildren(Of BookmarkEnd)()
        End If
        Document.MainDocumentPart.Document.Body.AppendChild(xmlPart.CloneNode(True))
    End Sub
    ''' <summary>
    ''' When stripping bookmarks, top-level bookmark elements in the list are skipped entirely and
    ''' the others lose their direct bookmark children in place; each remaining element is then
    ''' appended as a clone. There is no Document check here, so with no package loaded the source
    ''' elements are still stripped even though nothing is appended.
    ''' </summary>
    Public Sub InsertElementsAtEnd(listOXml As OpenXmlElementList, Optional boolRemoveBookmarks As Boolean = False)
        For Each x In listOXml
            If boolRemoveBookmarks Then
                If x.GetType Is GetType(Wordprocessing.BookmarkStart) OrElse
                     x.GetType Is GetType(Wordprocessing.BookmarkEnd) Then
                    Continue For
                Else
                    x.RemoveAllChildren(Of BookmarkStart)()
                    x.RemoveAllChildren(Of BookmarkEnd)()
                End If
            End If
            InsertElementAtEnd(x)
        Next
    End Sub
    ''' <summary>
    ''' Appends the section-ending paragraph from GetPageBreakParagraph to the body; with no package
    ''' loaded, InsertParagraphAtEnd does nothing.
    ''' </summary>
    Public Sub InsertPageBreakToEndOfDocument()
        Dim ppb As Paragraph = GetPageBreakParagraph()
        InsertParagraphAtEnd(ppb)
    End Sub
    ''' <summary>
    ''' An element without a parent is ignored because InsertAfterSelf needs a parent to insert
    ''' into; the new paragraph becomes the element's next sibling.
    ''' </summary>
    Public Sub InsertPageBreakAfterElement(element As OpenXmlElement)
        If element Is Nothing OrElse element.Parent Is Nothing Then Exit Sub
        Dim ppb As Paragraph = GetPageBreakParagraph()

        element.InsertAfterSelf(ppb)
    End Sub
    ''' <summary>
    ''' Produces an empty paragraph whose properties hold section properties containing only a
    ''' NextPage section type, which makes this paragraph the last one of a section. No page size,
    ''' margins or header references go into these section properties.
    ''' </summary>
    Private Function GetPageBreakParagraph() As Paragraph
        Dim p As New Wordprocessing.Paragraph
        Dim pp As New ParagraphProperties
        Dim sb = New SectionProperties
        Dim sbb As New SectionType With {.Val = SectionMarkValues.NextPage}
        sb.Append(sbb)
        pp.SectionProperties = sb
        p.ParagraphProperties = pp

        Return p
    End Function
    ''' <summary>
    ''' Has no Document check, so it throws with no package loaded, and it appends tbl itself, so
    ''' tbl must not already have a parent.
    ''' </summary>
    Public Sub AddTableToEnd(tbl As Table)
        Document.MainDocumentPart.Document.Body.Append(tbl)
    End Sub

    ''' <summary>
    ''' Returns the first DocumentVariables container in the settings, creating and appending an
    ''' empty one when none exists, so even a read can add a settings element. A package without a
    ''' settings part makes this throw.
    ''' </summary>
    Public Function GetDocVariableListLocation() As DocumentVariables
        If Document Is Nothing Then Return Nothing

        Dim docVars As List(Of DocumentVariables) = Document.MainDocumentPart.DocumentSettingsPart.Settings.Descendants(Of DocumentVariables).ToList
        Dim varList As DocumentVariables = Nothing

        If docVars.Count = 0 Then
            varList = New DocumentVariables
            Document.MainDocumentPart.DocumentSettingsPart.Settings.Append(varList)
        Else
            varList = docVars(0)
        End If

        Return varList
    End Function
    ''' <summary>
    ''' Flattens the children of every DocumentVariables container into one list of live elements,
    ''' so changing a returned variable's value changes the document. Any failure, including a child
    ''' that fails the cast to DocumentVariable, discards the whole list and returns an empty one.
    ''' </summary>
    Public Function GetAllIndividualDocumentVariables() As List(Of DocumentVariable)
        If Document Is Nothing Then Return New List(Of DocumentVariable)

        Try
            Dim listOfIndDocVar As New List(Of DocumentVariable)
            Dim listOfDocVars As List(Of DocumentVariables) = Document.MainDocumentPart.DocumentSettingsPart.Settings.Descendants(Of DocumentVariables).ToList

            For Each dv In listOfDocVars
                For Each item In dv
                    Dim docVar As DocumentVariable = CType(item, DocumentVariable)
                    listOfIndDocVar.Add(docVar)
                Next
            Next

            Return listOfIndDocVar
        Catch ex As Exception
            Return New List(Of DocumentVariable)
        End Try

    End Function
    ''' <summary>
    ''' Each variable's value comes from EvaluateFieldCode on its own name, and a blank or
    ''' whitespace result is stored as a single space. A variable lacking a Name or Val makes this
    ''' throw, since both are read and written without a check.
    ''' </summary>
    Public Sub SetDocumentVariableValues(fxwParams As SwFlexWordParameters)
        Dim varList As List(Of DocumentVariable) = GetAllIndividualDocumentVariables()
        For Each dv In varList
            Dim varValue As String = fxwParams.EvaluateFieldCode(dv.Name.Value, False)
            If varValue.Trim = String.Empty Then varValue = " "
            dv.Val.Value = varValue
        Next
    End Sub
    ''' <summary>
    ''' Runs in two stages: variable values in the settings are refreshed, then DOCVARIABLE fields
    ''' in the main body get their displayed text replaced with those values. Headers and footers
    ''' are not scanned, because the field search runs only over the main document part. With no
    ''' package loaded, the first stage does nothing and the next line throws.
    ''' </summary>
    Public Sub UpdateDocumentVariablesAndFieldCodes(fxwParams As SwFlexWordParameters)
        Me.SetDocumentVariableValues(fxwParams)

        Dim listOfDocumentVariable As List(Of Wordprocessing.DocumentVariable) = Document.MainDocumentPart.DocumentSettingsPart.Settings.Descendants(Of Wordprocessing.DocumentVariable).ToList
        ' The dictionary keeps the first evaluation for each name, so a second variable with the
        ' same name gets that same value. Values here are not padded, so a blank evaluation
        ' replaces the single space written by SetDocumentVariableValues with an empty string.
        Dim varDictionary = New Dictionary(Of String, String)
        For Each dv In listOfDocumentVariable
            Dim dvName As String = dv.Name.Value
            Dim dvVal As String = fxwParams.EvaluateFieldCode(dvName, False)
            If Not varDictionary.ContainsKey(dvName) Then varDictionary.Add(dvName, dvVal)
        Next

        For Each dv In listOfDocumentVariable
            ' Variables with no name are skipped here.
            If dv.Name Is Nothing Then Continue For
            If Not varDictionary.ContainsKey(dv.Name.Value) Then Continue For
            dv.Val = New StringValue(varDictionary(dv.Name.Value))
        Next

        ' Every FieldChar in the main document part is collected, but only Begin markers start a
        ' match; the begin run and its next three Run siblings are then expected to form the
        ' field.
        Dim fieldChars As List(Of DocumentFormat.OpenXml.Wordprocessing.FieldChar) = Document.MainDocumentPart.Document.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.FieldChar).ToList
        For Each fcBegin In fieldChars
            ' An exception on one field is swallowed so the remaining fields are still processed.
            Try
                If fcBegin.FieldCharType.Value <> FieldCharValues.Begin Then Continue For

                ' NextSibling(Of Run) passes over elements of other types, such as bookmarks,
                ' between runs. If any of the four runs is missing, the field is left alone.
                Dim fcBeginRun As Wordprocessing.Run = TryCast(fcBegin.Parent, Wordprocessing.Run)
                If fcBeginRun Is Nothing Then Continue For

                Dim fcCodeRun As Wordprocessing.Run = fcBeginRun.NextSibling(Of Wordprocessing.Run)
                If fcCodeRun Is Nothing Then Continue For

                Dim fcEndRun As Wordprocessing.Run = fcCodeRun.NextSibling(Of Wordprocessing.Run)
                If fcEndRun Is Nothing Then Continue For

                ' Only the fourth run's first Text is rewritten; the third run is used only to
                ' reach the fourth, so the result text must sit exactly two runs after the
                ' instruction run.
                Dim fcTextRun As Wordprocessing.Run = fcEndRun.NextSibling(Of Wordprocessing.Run)
                If fcTextRun Is Nothing Then Continue For

                Dim fcCode As Wordprocessing.FieldCode = fcCodeRun.GetFirstChild(Of Wordprocessing.FieldCode)
                If fcCode Is Nothing Then Continue For
                Dim fcText As Wordprocessing.Text = fcTextRun.GetFirstChild(Of Wordprocessing.Text)
                If fcText Is Nothing Then Continue For

                ' The variable name is everything after "DOCVARIABLE " up to any switch, trimmed,
                ' so " DOCVARIABLE Client \* MERGEFORMAT " yields "Client". The dictionary lookup
                ' below needs an exact match.
                Dim docVarName As String = SwString.StrRightAfterString(fcCode.Text, "DOCVARIABLE ", "").Split("\"c)(0).Trim()
                If docVarName = String.Empty Then Continue For
                If varDictionary.ContainsKey(docVarName) = False Then Continue For
                ' Replacing only the first Text of that run leaves any further Text elements in
                ' the same run unchanged.
                fcText.Text = varDictionary(docVarName)
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Finds tag names written as &lt;Name&gt; in the combined text of each paragraph, headers and
    ''' footers included, and returns each once in order of first appearance. A tag split across two
    ''' paragraphs is not found, because matching runs per paragraph.
    ''' </summary>
    Public Function GetAllFieldCodes() As List(Of String)
        Dim lstFieldCodes = New List(Of String)
        If Document Is Nothing Then Return lstFieldCodes

        ' The pattern excludes angle brackets inside, so "<<Client>>" yields "Client", and "<>"
        ' yields nothing because at least one character must sit between the brackets.
        Dim fieldRegex As New Regex("<[^<>]+>")
        For Each p In Paragraphs()
            Dim ptext = p.GetAllText()
            For Each fieldMatch As Match In fieldRegex.Matches(ptext)
                Dim fieldString = fieldMatch.Value
                ' Mid strips the brackets: for "<Client Name>", length 13, Mid(s, 2, 11) gives
                ' "Client Name".
                Dim fieldName As String = Mid(fieldString, 2, fieldString.Length - 2)
                ' SwList.ContainsCaseInsensitive decides what counts as a duplicate; the first
                ' spelling added is the one returned.
                If SwList.ContainsCaseInsensitive(lstFieldCodes, fieldName) = False Then
                    lstFieldCodes.Add(fieldName)
                End If
            Next
        Next

        Return lstFieldCodes
    End Function

    ''' <summary>
    ''' Fills a document from fxwParams: variables first, then tags in each paragraph, then a save
    ''' to the given path or the stored one, and optionally a close. Progress and any final error
    ''' are collected in the returned SwMessageCollection, which is written to debug output before
    ''' returning.
    ''' </summary>
    Public Function ReplaceDocumentVariablesAndTags(fxwParams As SwFlexWordParameters, ByRef strError As String,
                                                    Optional boolShowWord As Boolean = False,
                                                    Optional strSaveAsFullPath As String = "",
                                                    Optional boolParmsFormatedWithBraces As Boolean = False,
                                                    Optional boolUpdateStyles As Boolean = True,
                                                    Optional boolReplaceTagsWithDocVariables As Boolean = False,
                                                    Optional boolCloseDocWhenFinished As Boolean = False) As SwMessageCollection
        Dim msgCollection As New SwMessageCollection
        ' With no package loaded the method jumps straight to the closing steps, adding an error
        ' only if strError already held a message.
        If Document Is Nothing Then GoTo Done

        Try
            msgCollection.AddMessage("Assigning Variables", 0, 0)
            Me.SetDocumentVariableValues(fxwParams)

            'Replacing the document variables with actual values
            If boolReplaceTagsWithDocVariables = True Then
                FindAndReplaceAllInstancesOfParametersInDocument(fxwParams, boolParmsFormatedWithBraces, True)
                If strError <> String.Empty Then Exit Try
            Else
                msgCollection.AddMessage("Replacing Tags with Values", 0, 0)
                FindAndReplaceAllInstancesOfParametersInDocument(fxwParams, boolParmsFormatedWithBraces)
                If strError <> String.Empty Then Exit Try
            End If

            msgCollection.AddMessage("Saving Changes", 0, 0)

            ' An explicit path goes through SaveAs, which reloads the saved copy; otherwise Save
            ' needs a stored path and a writable package and sets strError if either is missing.
            If strSaveAsFullPath <> String.Empty Then
                Me.SaveAs(strSaveAsFullPath, strError)
                If strError <> String.Empty Then Exit Try
            Else
                Me.Save(strError)
                If strError <> String.Empty Then Exit Try
            End If

            If strError <> String.Empty Then Exit Try

            ' With boolShowWord set, the package stays open whatever boolCloseDocWhenFinished
            ' says; the document is only closed when boolShowWord is False and the close flag is
            ' True.
            If boolShowWord Then
            Else
                If boolCloseDocWhenFinished = True Then
                    Me.CloseDocument(strError)
                    If strError <> String.Empty Then Exit Try
                End If
            End If

        Catch ex As Exception
            ' An exception replaces any existing message, and the message is then prefixed once
            ' more when it is added as an error entry below.
            strError = "An error has occurred while replacing the document variables: " & ex.Message
        End Try

Done:
        If strError <> String.Empty Then
            msgCollection.AddError("Unable to Generate Document: " & strError, 0, 0)
        End If

        ' Debug.Write is compiled only into debug builds, so release builds return the collection
        ' without writing the log.
        Debug.Write(msgCollection.GetMessageLog(True, vbCrLf, 0, False))
        Return msgCollection
    End Function

    ''' <summary>
    ''' Walks all paragraphs, headers and footers included, letting each wrapper replace its own
    ''' parameters and then run ClearOutEmptyObjects. Paragraphs is read once at the start of the
    ''' loop, so paragraphs created by the replacements are not visited in this pass.
    ''' </summary>
    Public Sub FindAndReplaceAllInstancesOfParametersInDocument(fxwParams As SwFlexWordParameters, Optional boolParamsFormatedWithBraces As Boolean = False, Optional boolReplaceWithFieldCode As Boolean = False)
        If Document Is Nothing Then Exit Sub
        For Each flexParagraph In Paragraphs()
            flexParagraph.ReplaceParametersInParagraph(fxwParams, Me, boolParamsFormatedWithBraces, boolReplaceWithFieldCode)
            flexParagraph.ClearOutEmptyObjects()
        Next

    End Sub

    ''' <summary>
    ''' Unpacks a variable element into the name/value overload; one with a missing name or value is
    ''' skipped rather than added with blanks.
    ''' </summary>
    Public Sub AddDocumentVariable(docVar As DocumentVariable, Optional boolOverwriteIfVariableExists As Boolean = False)
        If Document Is Nothing OrElse docVar Is Nothing OrElse docVar.Name Is Nothing OrElse docVar.Val Is Nothing Then Exit Sub
        AddDocumentVariable(docVar.Name.Value, docVar.Val.Value, boolOverwriteIfVariableExists)
    End Sub
    ''' <summary>
    ''' Same find-or-create behaviour as GetDocVariableListLocation; AddDocumentVariable uses this
    ''' one to get the container new variables are appended to. A package without a settings part
    ''' makes this throw.
    ''' </summary>
    Public Function GetDocVariablesSection() As DocumentVariables
        If Document Is Nothing Then Return Nothing

        Dim settingsPart As Wordprocessing.Settings = Document.MainDocumentPart.DocumentSettingsPart.Settings
        Dim docVars As DocumentVariables = settingsPart.Descendants(Of DocumentVariables)().FirstOrDefault()
        If docVars Is Nothing Then
            docVars = New DocumentVariables
            settingsPart.Append(docVars)
        End If

        Return docVars
    End Function
    ''' <summary>
    ''' Returns Nothing, not an empty list, both with no package loaded and on any error, so callers
    ''' must check before looping. It searches all containers, whereas GetDocVariablesSection
    ''' returns only the first.
    ''' </summary>
    Public Function GetAllDocVariables() As List(Of DocumentVariable)
        If Document Is Nothing Then Return Nothing

        Try
            Dim settingsPart As Wordprocessing.Settings = Document.MainDocumentPart.DocumentSettingsPart.Settings
            Return settingsPart.Descendants(Of DocumentVariable).ToList
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Adds a variable to the first container, or updates an existing one of the same name when
    ''' overwriting is allowed; otherwise a name already present leaves everything as it was. A
    ''' Nothing value throws at Trim, and a Nothing result from GetAllDocVariables makes the loop
    ''' throw.
    ''' </summary>
    Public Sub AddDocumentVariable(strDocvarName As String, strDocvarValue As String,
                                   Optional boolOverwriteIfVariableExists As Boolean = False)
        If Document Is Nothing Then Exit Sub

        ' The container is fetched, and created if needed, before listing variables, so a new
        ' variable always has a container to be appended to.
        Dim docVarList As DocumentVariables = Me.GetDocVariablesSection()
        Dim listOfDocVars As List(Of DocumentVariable) = Me.GetAllDocVariables()

        Dim boolDupeFound As Boolean = False
        For Each dv In listOfDocVars
            If dv.Name.Value = strDocvarName Then
                If boolOverwriteIfVariableExists Then
                    ' An overwrite stores the value as given, without the blank-to-space
                    ' substitution applied to new variables below.
                    dv.Val = New StringValue(strDocvarValue)
                    Exit Sub
                End If
                boolDupeFound = True
                Exit For
            End If
        Next

        If boolDupeFound = False Then
            Dim nNewDocVar = New DocumentVariable
            nNewDocVar.Name = New StringValue(strDocvarName)
            ' A blank value such as "" or "   " is stored as a single space; any other value is
            ' stored exactly as given, surrounding spaces included.
            If strDocvarValue.Trim = String.Empty Then
                nNewDocVar.Val = New StringValue(" ")
            Else
                nNewDocVar.Val = New StringValue()
                nNewDocVar.Val.Value = strDocvarValue
            End If
            docVarList.Append(nNewDocVar)
        End If

    End Sub

    ''' <summary>
    ''' The image part and the picture go into this wrapper's Document, while documentObject only
    ''' supplies the picture ids and the page width used for sizing. The paragraph is appended even
    ''' when loading the image failed, leaving an empty paragraph at the end.
    ''' </summary>
    Public Sub AddImageToEnd(documentObject As WordprocessingDocument, strImagePath As String, ByRef strError As String)
        Dim p As New Wordprocessing.Paragraph
        AddImageToParagraph(documentObject, strImagePath, p, strError)
        InsertParagraphAtEnd(p)
    End Sub
    ''' <summary>
    ''' Adds the file as an image part, reads its pixel size and resolution, builds an inline
    ''' drawing sized to fit the page and appends it to p in a new run. Any exception is reported
    ''' through strError.
    ''' </summary>
    Public Sub AddImageToParagraph(documentObject As WordprocessingDocument, strImagePath As String, p As Wordprocessing.Paragraph, ByRef strError As String)
        ' Jpeg is the default, so any extension not listed below, for example jpg or tif, keeps
        ' it.
        Dim imageBPI As ImagePartType = ImagePartType.Jpeg

        Try
            Select Case SwFile.FileSpecFileExt(strImagePath).ToLower
                Case "bmp" : imageBPI = ImagePartType.Bmp
                Case "emf" : imageBPI = ImagePartType.Emf
                Case "gif" : imageBPI = ImagePartType.Gif
                Case "ico" : imageBPI = ImagePartType.Icon
                Case "pcx" : imageBPI = ImagePartType.Pcx
                Case "png" : imageBPI = ImagePartType.Png
                Case "tiff" : imageBPI = ImagePartType.Tiff
                Case "wmf" : imageBPI = ImagePartType.Wmf
            End Select

            Dim imagePart As ImagePart = Document.MainDocumentPart.AddImagePart(imageBPI)

            Dim imgObject As System.Drawing.Image = Nothing
            ' The same stream feeds the part and is then rewound to position 0 so System.Drawing
            ' can read it again for dimensions and resolution; without the rewind the second read
            ' would start at the end.
            Using imageStream As New FileStream(strImagePath, FileMode.Open, FileAccess.Read)
                imagePart.FeedData(imageStream)
                imageStream.Position = 0
                imgObject = System.Drawing.Image.FromStream(imageStream)
            End Using

            ' GetIdOfPart gives the relationship id that the drawing's blip embeds, which links
            ' the picture to the part just added.
            Dim el As Wordprocessing.Drawing = GetImageElement(documentObject, Document.MainDocumentPart.GetIdOfPart(imagePart),
                                                               SwFile.FileSpecFileName(strImagePath), IO.Path.GetFileNameWithoutExtension(strImagePath), imgObject)
            ' The image object is only needed for sizing, so it is released once the drawing
            ' element is built.
            If imgObject IsNot Nothing Then imgObject.Dispose()
            p.Append(New Run(el))

        Catch ex As Exception
            strError = ex.Message
        End Try

    End Sub
    ''' <summary>
    ''' Returns the picture size in EMUs, capped to the usable width of the first SectionProperties
    ''' that is a direct child of the body: page width minus left and right margins, e.g. 12240 -
    ''' (1440 + 1440) = 9360. A body without that SectionProperties, PageMargin or PageSize makes
    ''' this throw.
    ''' </summary>
    Private Function GetImageScaledSize(imgObject As System.Drawing.Image, documentObject As WordprocessingDocument) As System.Drawing.Size

        Dim mainSection As DocumentFormat.OpenXml.Wordprocessing.SectionProperties = documentObject.MainDocumentPart.Document.Body.GetFirstChild(Of DocumentFormat.OpenXml.Wordprocessing.SectionProperties)()
        Dim pageMargin As DocumentFormat.OpenXml.Wordprocessing.PageMargin = mainSection.GetFirstChild(Of DocumentFormat.OpenXml.Wordprocessing.PageMargin)()
        Dim pageWidth As UInt32Value = (mainSection.GetFirstChild(Of DocumentFormat.OpenXml.Wordprocessing.PageSize)().Width.Value - (pageMargin.Right.Value + pageMargin.Left.Value))

        ' Pixel count over dots per inch gives inches, e.g. 1800 px at 150 dpi is 12 inches; CInt
        ' rounds the resolution to a whole number first.
        Dim resMultipleX As Double = CDbl(imgObject.Width) / CInt(imgObject.HorizontalResolution)
        Dim resMultipleY As Double = CDbl(imgObject.Height) / CInt(imgObject.VerticalResolution)

        Dim newSize As New System.Drawing.Size()

        newSize.Width = SwFlexWord.ConvertInchesToDXA(resMultipleX)
        newSize.Height = SwFlexWord.ConvertInchesToDXA(resMultipleY)

        ' When the width exceeds the usable width, both sides are scaled by the same factor,
        ' keeping the aspect ratio. For a width of 18720 against 9360, s is 0.5 and both sides are
        ' multiplied by 0.495. Rounding to three places adds at most 0.0005, so subtracting 0.005
        ' keeps the scaled width below the limit. Height is not capped on its own.
        If newSize.Width > pageWidth.Value Then
            Dim s As Double = Global.System.Math.Round((pageWidth.Value / newSize.Width), 3)
            newSize.Width = newSize.Width * (s - 0.005)
            newSize.Height = newSize.Height * (s - 0.005)
        End If

        ' Converts back to inches, multiplies by 96 for pixels at 96 dpi, then passes the result
        ' through ConvertPixelToEmu for the extents.
        newSize.Width = ConvertPixelToEmu(SwFlexWord.ConvertDXAToInches(newSize.Width) * 96)
        newSize.Height = ConvertPixelToEmu(SwFlexWord.ConvertDXAToInches(newSize.Height) * 96)

        Return newSize
    End Function

    ''' <summary>
    ''' Divides by 14, e.g. 1400 twips gives 100.
    ''' </summary>
    Private Function ConvertTwipsToPixels(intTwips As Integer) As Int64
        Return SwLong.SafeCast(intTwips / 14, 0)
    End Function
    ''' <summary>
    ''' Multiplies by 14, e.g. 100 pixels gives 1400 twips.
    ''' </summary>
    Private Function ConvertPixelsToTwips(intPixels As Integer) As Int64
        Return SwLong.SafeCast(intPixels * 14, 0)
    End Function
    ''' <summary>
    ''' Uses 9525 EMUs per pixel, so 96 pixels gives 914400, one inch. Callers pass Doubles, which
    ''' are rounded to Integer on the way in, and the Integer product overflows past 225,457 pixels.
    ''' </summary>
    Private Function ConvertPixelToEmu(intPixels As Integer) As Integer
        Return intPixels * 9525
    End Function
    ''' <summary>
    ''' Builds a complete inline picture element. DocProperties and the picture's non-visual
    ''' properties each get an id one higher than the largest of their kind already found, Extent
    ''' and Extents both get the scaled size, and the blip embeds relationshipId.
    ''' </summary>
    Private Function GetImageElement(documentObject As WordprocessingDocument, relationshipId As String, strFileName As String, strName As String, imgObject As System.Drawing.Image) As Wordprocessing.Drawing

        Dim imageNumber As UInt32Value = 0UI
        Dim pictureNumber As UInt32Value = 0UI

        ' Only runs directly inside body paragraphs, tables included, are scanned, and the highest
        ' inline picture id found sets the base. Pictures in headers or anchored drawings do not
        ' count.
        For Each p As Wordprocessing.Paragraph In documentObject.MainDocumentPart.Document.Body.Descendants(Of Wordprocessing.Paragraph)()
            For Each r As Wordprocessing.Run In p.ChildElements.OfType(Of Wordprocessing.Run)().Where(Function(o) o.ChildElements.OfType(Of Wordprocessing.Drawing)().Count > 0)
                Dim inline As DocumentFormat.OpenXml.Drawing.Wordprocessing.Inline = r.GetFirstChild(Of Wordprocessing.Drawing)()?.GetFirstChild(Of DocumentFormat.OpenXml.Drawing.Wordprocessing.Inline)()

                If inline Is Nothing Then
                    Continue For
                End If

                ' A docPr without an Id attribute throws on Id.Value; each Try lets such a picture
                ' be skipped for that counter alone.
                Try
                    Dim docProperty As DocumentFormat.OpenXml.Drawing.Wordprocessing.DocProperties = inline.GetFirstChild(Of DocumentFormat.OpenXml.Drawing.Wordprocessing.DocProperties)()
                    If docProperty IsNot Nothing AndAlso docProperty.Id.Value > imageNumber.Value Then
                        imageNumber = docProperty.Id.Value
                    End If
                Catch ex As Exception
                End Try

                Try
                    Dim pic As DocumentFormat.OpenXml.Drawing.Pictures.NonVisualDrawingProperties = inline.Graphic?.GraphicData?.GetFirstChild(Of DocumentFormat.OpenXml.Drawing.Pictures.Picture)()?.GetFirstChild(Of DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureProperties)()?.NonVisualDrawingProperties
                    If pic IsNot Nothing AndAlso pic.Id.Value > pictureNumber.Value Then
                        pictureNumber = pic.Id.Value
                    End If

                Catch ex As Exception
                End Try

            Next

        Next

        ' With existing ids 1, 2 and 5 the new id is 6; with no pictures found both counters
        ' become 1.
        imageNumber = imageNumber.Value + 1UI
        pictureNumber = pictureNumber.Value + 1UI

        ' Sizing uses documentObject's section, the same package the ids came from.
        Dim newSize As System.Drawing.Size = GetImageScaledSize(imgObject, documentObject)

        Return New DocumentFormat.OpenXml.Wordprocessing.Drawing(
            New DocumentFormat.OpenXml.Drawing.Wordprocessing.Inline(
                New DocumentFormat.OpenXml.Drawing.Wordprocessing.Extent() With {.Cx = CType(newSize.Width, Long), .Cy = CType(newSize.Height, Long)},
                New DocumentFormat.OpenXml.Drawing.Wordprocessing.EffectExtent() With {.LeftEdge = 0L, .TopEdge = 0L, .RightEdge = 0L, .BottomEdge = 0L},
                New DocumentFormat.OpenXml.Drawing.Wordprocessing.DocProperties() With {.Id = imageNumber, .Name = strName},
                New DocumentFormat.OpenXml.Drawing.Wordprocessing.NonVisualGraphicFrameDrawingProperties(New DocumentFormat.OpenXml.Drawing.GraphicFrameLocks() With {.NoChangeAspect = True}),
                New DocumentFormat.OpenXml.Drawing.Graphic(
                    New DocumentFormat.OpenXml.Drawing.GraphicData(
                        New DocumentFormat.OpenXml.Drawing.Pictures.Picture(
                            New DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureProperties(
                                New DocumentFormat.OpenXml.Drawing.Pictures.NonVisualDrawingProperties() With {.Id = pictureNumber, .Name = strFileName}, New DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureDrawingProperties()),
                            New DocumentFormat.OpenXml.Drawing.Pictures.BlipFill(
                                New DocumentFormat.OpenXml.Drawing.Blip() With {.Embed = relationshipId, .CompressionState = DocumentFormat.OpenXml.Drawing.BlipCompressionValues.Print},
                                New DocumentFormat.OpenXml.Drawing.Stretch(New DocumentFormat.OpenXml.Drawing.FillRectangle())),
                            New DocumentFormat.OpenXml.Drawing.Pictures.ShapeProperties(
                                New DocumentFormat.OpenXml.Drawing.Transform2D(
                                    New DocumentFormat.OpenXml.Drawing.Offset() With {.X = 0L, .Y = 0L},
                                    New DocumentFormat.OpenXml.Drawing.Extents() With {.Cx = CType(newSize.Width, Long), .Cy = CType(newSize.Height, Long)}),
                                New DocumentFormat.OpenXml.Drawing.PresetGeometry(New DocumentFormat.OpenXml.Drawing.AdjustValueList()) With {.Preset = DocumentFormat.OpenXml.Drawing.ShapeTypeValues.Rectangle}))) With {.Uri = "http://schemas.openxmlformats.org/drawingml/2006/picture"})) With {.DistanceFromTop = CType(0, UInt32), .DistanceFromBottom = CType(0, UInt32), .DistanceFromLeft = CType(0, UInt32), .DistanceFromRight = CType(0, UInt32)})
    End Function

    ''' <summary>
    ''' Ensures a fixed set of styles in the style part. NoSpacing and NoSpacingChar are created
    ''' only when absent and left alone if present, while PI1 to PI5 and PI1Char to PI4Char are
    ''' found or created and then have their properties overwritten on every call. Font sizes are in
    ''' half-points and spacing in twentieths of a point, so "28" is 14 pt and After "220" is 11 pt.
    ''' </summary>
    Public Sub AddListStyles(intNumberingID As Integer)
        If Document Is Nothing Then Exit Sub

        Dim stylePart As StyleDefinitionsPart = Document.MainDocumentPart.StyleDefinitionsPart
        If stylePart Is Nothing Then stylePart = Document.MainDocumentPart.AddNewPart(Of StyleDefinitionsPart)()
        If stylePart.Styles Is Nothing Then stylePart.Styles = New Styles()

        ' The first call only looks the style up; the second, with lookup-only off, creates a bare
        ' style that is then filled in, so an existing NoSpacing keeps whatever settings the file
        ' gave it.
        Dim styleNoSpaces As Style = Me.GetOrAddStyleWithName("NoSpacing", True)
        If styleNoSpaces Is Nothing Then
            styleNoSpaces = Me.GetOrAddStyleWithName("NoSpacing", False)
            styleNoSpaces.Type = StyleValues.Paragraph
            styleNoSpaces.StyleId = New StringValue("NoSpacing")
            styleNoSpaces.StyleName = New StyleName()
            styleNoSpaces.StyleName.Val = "No Spacing"
            styleNoSpaces.UIPriority = New UIPriority()
            styleNoSpaces.UIPriority.Val = New Int32Value(1)
            styleNoSpaces.LinkedStyle = New LinkedStyle()
            styleNoSpaces.LinkedStyle.Val = New StringValue("NoSpacingChar")
            styleNoSpaces.StyleParagraphProperties = New StyleParagraphProperties
            styleNoSpaces.StyleParagraphProperties.SpacingBetweenLines = New SpacingBetweenLines()
            styleNoSpaces.StyleParagraphProperties.SpacingBetweenLines.After = "0"
            ' A Line value of 240 with the Auto rule means single spacing, measured in 240ths of a
            ' line.
            styleNoSpaces.StyleParagraphProperties.SpacingBetweenLines.LineRule = LineSpacingRuleValues.Auto
            styleNoSpaces.StyleParagraphProperties.SpacingBetweenLines.Line = "240"
        End If

        Dim styleNoSpacesChar As Style = Me.GetOrAddStyleWithName("NoSpacingChar", True)
        If styleNoSpacesChar Is Nothing Then
            styleNoSpacesChar = Me.GetOrAddStyleWithName("NoSpacingChar", False)
            styleNoSpacesChar.Type = StyleValues.Character
            styleNoSpacesChar.StyleId = New StringValue("NoSpacingChar")
            styleNoSpacesChar.StyleName = New StyleName()
            styleNoSpacesChar.StyleName.Val = "No Spacing Char"
            styleNoSpacesChar.LinkedStyle = New LinkedStyle()
            styleNoSpacesChar.LinkedStyle.Val = New StringValue("NoSpacing")
            styleNoSpacesChar.BasedOn = New BasedOn()
            styleNoSpacesChar.BasedOn.Val = New StringValue("DefaultParagraphFont")
            styleNoSpacesChar.UIPriority = New UIPriority()
            styleNoSpacesChar.UIPriority.Val = New Int32Value(1)
        End If

        ' From here on each style is rewritten on every call. Where a properties element is
        ' replaced with a new one, as StyleRunProperties is here, any other settings it held are
        ' lost, while reused elements such as StyleParagraphProperties keep theirs.
        Dim stylePI1 As Style = Me.GetOrAddStyleWithName("PI1")
        stylePI1.Type = StyleValues.Paragraph
        stylePI1.StyleName = New StyleName()
        stylePI1.StyleName.Val = "PI 1"
        stylePI1.BasedOn = New BasedOn()
        stylePI1.CustomStyle = New DocumentFormat.OpenXml.OnOffValue(True)
        stylePI1.BasedOn.Val = New StringValue("NoSpacing")
        stylePI1.LinkedStyle = New LinkedStyle()
        stylePI1.LinkedStyle.Val = New StringValue("PI1Char")
        stylePI1.PrimaryStyle = New PrimaryStyle()
        stylePI1.PrimaryStyle.Val = OnOffOnlyValues.On
        stylePI1.StyleRunProperties = New StyleRunProperties()
        stylePI1.StyleRunProperties.FontSize = New FontSize()
        stylePI1.StyleRunProperties.FontSize.Val = New StringValue("28")
        If stylePI1.StyleParagraphProperties Is Nothing Then stylePI1.StyleParagraphProperties = New StyleParagraphProperties()
        stylePI1.StyleParagraphProperties.SpacingBetweenLines = New SpacingBetweenLines
        stylePI1.StyleParagraphProperties.SpacingBetweenLines.After = New StringValue("220")
        stylePI1.StyleParagraphProperties.ParagraphBorders = New ParagraphBorders()
        stylePI1.StyleParagraphProperties.ParagraphBorders.BottomBorder = New BottomBorder()
        stylePI1.StyleParagraphProperties.ParagraphBorders.BottomBorder.Val = BorderValues.Single
        ' Border Size is in eighths of a point and Space in points, so this is a half-point bottom
        ' rule 1 pt below the text.
        stylePI1.StyleParagraphProperties.ParagraphBorders.BottomBorder.Size = 4
        stylePI1.StyleParagraphProperties.ParagraphBorders.BottomBorder.Space = 1
        stylePI1.StyleParagraphProperties.ParagraphBorders.BottomBorder.Color = New StringValue("auto")

        Dim stylePI2 As Style = Me.GetOrAddStyleWithName("PI2")
        stylePI2.Type = StyleValues.Paragraph
        stylePI2.StyleName = New StyleName()
        stylePI2.CustomStyle = New DocumentFormat.OpenXml.OnOffValue(True)
        stylePI2.StyleName.Val = "PI 2"
        If stylePI2.StyleParagraphProperties Is Nothing Then stylePI2.StyleParagraphProperties = New StyleParagraphProperties
        stylePI2.StyleParagraphProperties.SpacingBetweenLines = New SpacingBetweenLines()
        stylePI2.StyleParagraphProperties.SpacingBetweenLines.Before = "200"
        If stylePI2.StyleRunProperties Is Nothing Then stylePI2.StyleRunProperties = New StyleRunProperties()
        stylePI2.StyleRunProperties.Bold = New DocumentFormat.OpenXml.Wordprocessing.Bold()
        stylePI2.StyleRunProperties.Bold.Val = DocumentFormat.OpenXml.OnOffValue.FromBoolean(True)
        stylePI2.BasedOn = New BasedOn()
        ' CEL1 and ACS-2, used as bases here and below, and their Char partners are only
        ' referenced; this method does not create them.
        stylePI2.BasedOn.Val = New StringValue("CEL1")
        stylePI2.LinkedStyle = New LinkedStyle()
        stylePI2.LinkedStyle.Val = New StringValue("PI2Char")
        stylePI2.PrimaryStyle = New PrimaryStyle()
        stylePI2.PrimaryStyle.Val = OnOffOnlyValues.On

        Dim stylePI3 As Style = Me.GetOrAddStyleWithName("PI3")
        stylePI3.Type = StyleValues.Paragraph
        stylePI3.StyleName = New StyleName()
        stylePI3.StyleName.Val = "PI 3"
        stylePI3.CustomStyle = New DocumentFormat.OpenXml.OnOffValue(True)

        If stylePI3.StyleParagraphProperties Is Nothing Then stylePI3.StyleParagraphProperties = New StyleParagraphProperties
        stylePI3.StyleParagraphProperties.SpacingBetweenLines = New SpacingBetweenLines()
        stylePI3.StyleParagraphProperties.SpacingBetweenLines.Before = "100"
        stylePI3.BasedOn = New BasedOn()
        stylePI3.BasedOn.Val = New StringValue("ACS-2")
        stylePI3.LinkedStyle = New LinkedStyle()
        stylePI3.LinkedStyle.Val = New StringValue("PI3Char")

        stylePI3.PrimaryStyle = New PrimaryStyle()
        stylePI3.PrimaryStyle.Val = OnOffOnlyValues.On

        Dim stylePI4 As Style = Me.GetOrAddStyleWithName("PI4")
        stylePI4.Type = StyleValues.Paragraph
        stylePI4.StyleName = New StyleName()
        stylePI4.CustomStyle = New DocumentFormat.OpenXml.OnOffValue(True)
        stylePI4.StyleName.Val = "PI 4"
        stylePI4.BasedOn = New BasedOn()
        stylePI4.BasedOn.Val = New StringValue("PI3")
        stylePI4.LinkedStyle = New LinkedStyle()
        stylePI4.LinkedStyle.Val = New StringValue("PI4Char")
        If stylePI4.StyleRunProperties Is Nothing Then stylePI4.StyleRunProperties = New StyleRunProperties()
        stylePI4.StyleRunProperties.Bold = New DocumentFormat.OpenXml.Wordprocessing.Bold()
        stylePI4.StyleRunProperties.Bold.Val = DocumentFormat.OpenXml.OnOffValue.FromBoolean(True)

        Dim stylePI5 As Style = Me.GetOrAddStyleWithName("PI5")
        stylePI5.Type = StyleValues.Paragraph
        stylePI5.StyleName = New StyleName()
        stylePI5.CustomStyle = New DocumentFormat.OpenXml.OnOffValue(True)
        stylePI5.StyleName.Val = "PI 5"
        stylePI5.BasedOn = New BasedOn()
        stylePI5.BasedOn.Val = New StringValue("PI3")
        stylePI5.LinkedStyle = New LinkedStyle()
        stylePI5.LinkedStyle.Val = New StringValue("PI5Char")
        If stylePI5.StyleRunProperties Is Nothing Then stylePI5.StyleRunProperties = New StyleRunProperties()
        stylePI5.StyleRunProperties.Bold = New Bold()
        ' Bold is set explicitly to False, so PI5 is not bold even though PI4, also based on PI3,
        ' is.
        stylePI5.StyleRunProperties.Bold.Val = False

        ' Character styles link back to the paragraph styles above through LinkedStyle, pairing
        ' PI1 with PI1Char and so on. PI5 names PI5Char, which is not created here.
        Dim stylePI1Char As Style = Me.GetOrAddStyleWithName("PI1Char")
        stylePI1Char.Type = StyleValues.Character
        stylePI1Char.StyleId = New StringValue("PI1Char")
        stylePI1Char.StyleName = New StyleName()
        stylePI1Char.StyleName.Val = "PI Char 1"
        stylePI1Char.CustomStyle = New DocumentFormat.OpenXml.OnOffValue(True)
        stylePI1Char.BasedOn = New BasedOn()
        stylePI1Char.BasedOn.Val = New StringValue("NoSpacingChar")
        stylePI1Char.LinkedStyle = New LinkedStyle()
        stylePI1Char.LinkedStyle.Val = New StringValue("PI1")
        stylePI1Char.PrimaryStyle = New PrimaryStyle()
        stylePI1Char.PrimaryStyle.Val = OnOffOnlyValues.On

        Dim stylePI2Char As Style = Me.GetOrAddStyleWithName("PI2Char")
        stylePI2Char.Type = StyleValues.Character
        stylePI2Char.StyleId = New StringValue("PI2Char")
        stylePI2Char.StyleName = New StyleName()
        stylePI2Char.StyleName.Val = "PI Char 2"
        stylePI2Char.CustomStyle = New DocumentFormat.OpenXml.OnOffValue(True)
        stylePI2Char.BasedOn = New BasedOn()
        stylePI2Char.BasedOn.Val = New StringValue("CEL1Char")
        stylePI2Char.LinkedStyle = New LinkedStyle()
        stylePI2Char.LinkedStyle.Val = New StringValue("PI2")
        stylePI2Char.PrimaryStyle = New PrimaryStyle()
        stylePI2Char.PrimaryStyle.Val = OnOffOnlyValues.On

        Dim stylePI3Char As Style = Me.GetOrAddStyleWithName("PI3Char")
        stylePI3Char.Type = StyleValues.Character
        stylePI3Char.StyleId = New StringValue("PI3Char")
        stylePI3Char.StyleName = New StyleName()
        stylePI3Char.StyleName.Val = "PI Char 3"
        stylePI3Char.CustomStyle = New DocumentFormat.OpenXml.OnOffValue(True)
        stylePI3Char.BasedOn = New BasedOn()
        stylePI3Char.BasedOn.Val = New StringValue("ACS-2Char")
        stylePI3Char.LinkedStyle = New LinkedStyle()
        stylePI3Char.LinkedStyle.Val = New StringValue("PI3")
        stylePI3Char.PrimaryStyle = New PrimaryStyle()
        stylePI3Char.PrimaryStyle.Val = OnOffOnlyValues.On

        Dim stylePI4Char As Style = Me.GetOrAddStyleWithName("PI4Char")
        stylePI4Char.Type = StyleValues.Character
        stylePI4Char.StyleId = New StringValue("PI4Char")
        stylePI4Char.StyleName = New StyleName()
        stylePI4Char.StyleName.Val = "PI Char 4"
        stylePI4Char.CustomStyle = New DocumentFormat.OpenXml.OnOffValue(True)
        stylePI4Char.BasedOn = New BasedOn()
        stylePI4Char.BasedOn.Val = New StringValue("PI3Char")
        stylePI4Char.LinkedStyle = New LinkedStyle()
        stylePI4Char.LinkedStyle.Val = New StringValue("PI4")
        stylePI4Char.PrimaryStyle = New PrimaryStyle()
        stylePI4Char.PrimaryStyle.Val = OnOffOnlyValues.On
        ' Run properties are replaced whole: a theme Accent1 color with a fixed hex fallback, 12
        ' pt text (24 half-points), Calibri for Latin text and Times New Roman for East Asian and
        ' complex scripts, and bold.
        stylePI4Char.StyleRunProperties = New StyleRunProperties()
        stylePI4Char.StyleRunProperties.Color = New Color
        stylePI4Char.StyleRunProperties.Color.Val = New StringValue("1F3763")
        stylePI4Char.StyleRunProperties.Color.ThemeColor = ThemeColorValues.Accent1
        stylePI4Char.StyleRunProperties.Color.ThemeShade = New StringValue("7F")
        stylePI4Char.StyleRunProperties.FontSize = New FontSize()
        stylePI4Char.StyleRunProperties.FontSize.Val = New StringValue("24")
        stylePI4Char.StyleRunProperties.FontSizeComplexScript = New FontSizeComplexScript()
        stylePI4Char.StyleRunProperties.FontSizeComplexScript.Val = New StringValue("24")
        stylePI4Char.StyleRunProperties.RunFonts = New RunFonts()
        stylePI4Char.StyleRunProperties.RunFonts.Ascii = New StringValue("Calibri")
        stylePI4Char.StyleRunProperties.RunFonts.EastAsia = New StringValue("Times New Roman")
        stylePI4Char.StyleRunProperties.RunFonts.HighAnsi = New StringValue("Calibri")
        stylePI4Char.StyleRunProperties.RunFonts.ComplexScript = New StringValue("Times New Roman")
        stylePI4Char.StyleRunProperties.Bold = New DocumentFormat.OpenXml.Wordprocessing.Bold()
        stylePI4Char.StyleRunProperties.Bold.Val = DocumentFormat.OpenXml.OnOffValue.FromBoolean(True)

    End Sub

    ''' <summary>
    ''' Builds one numbering level for the 0-based intIndex. Bullet levels indent 720 twips per
    ''' level, so index 0 gets 720 and index 2 gets 2160. Numbered levels put indexes 0 and 1 at 0
    ''' and indent from index 2 on, so index 3 gets 720. Each level hangs 360.
    ''' </summary>
    Private Function GetLevel(intIndex As Integer, intListType As SwFlexWord.ListGenerationType) As Wordprocessing.Level

        Dim retLevel As New Wordprocessing.Level
        retLevel.LevelIndex = intIndex
        retLevel.StartNumberingValue = New StartNumberingValue
        retLevel.StartNumberingValue.Val = 1
        retLevel.LevelJustification = New LevelJustification()
        retLevel.LevelJustification.Val = LevelJustificationValues.Left
        retLevel.NumberingFormat = New NumberingFormat
        retLevel.NumberingSymbolRunProperties = New NumberingSymbolRunProperties
        retLevel.NumberingSymbolRunProperties.RunFonts = New DocumentFormat.OpenXml.Wordprocessing.RunFonts
        retLevel.NumberingSymbolRunProperties.RunFonts.Hint = FontTypeHintValues.Default

        retLevel.PreviousParagraphProperties = New PreviousParagraphProperties

        Dim listLevelIndentation As Indentation = New Indentation()

        If intListType = SwFlexWord.ListGenerationType.BulletList Then
            listLevelIndentation.Left = (720 * (intIndex + 1)).ToString
        ElseIf intListType = SwFlexWord.ListGenerationType.NumberedList Then
            If intIndex <= 1 Then
                listLevelIndentation.Left = "0"
            Else
                listLevelIndentation.Left = (720 * (intIndex - 2)).ToString
            End If

        End If

        listLevelIndentation.Hanging = "360"

        retLevel.PreviousParagraphProperties.Append(listLevelIndentation)

        retLevel.LevelText = New LevelText()

        If intListType = SwFlexWord.ListGenerationType.BulletList Then
            retLevel.NumberingFormat.Val = NumberFormatValues.Bullet
            ' Bullet glyph and font cycle every three levels, so index 3 looks like index 0 and
            ' index 4 like index 1.
            Select Case intIndex Mod 3
                Case 0
                    retLevel.NumberingSymbolRunProperties.RunFonts.Ascii = "Symbol"
                    retLevel.NumberingSymbolRunProperties.RunFonts.HighAnsi = "Symbol"
                    retLevel.LevelText.Val = ChrW(61623).ToString()
                Case 1
                    retLevel.NumberingSymbolRunProperties.RunFonts.Ascii = "Courier New"
                    retLevel.NumberingSymbolRunProperties.RunFonts.HighAnsi = "Courier New"
                    retLevel.NumberingSymbolRunProperties.RunFonts.ComplexScript = "Courier New"
                    retLevel.LevelText.Val = "o"
                Case 2
                    retLevel.NumberingSymbolRunProperties.RunFonts.Ascii = "Wingdings"
                    retLevel.NumberingSymbolRunProperties.RunFonts.HighAnsi = "Wingdings"
                    retLevel.LevelText.Val = ChrW(61607).ToString()
            End Select
        ElseIf intListType = SwFlexWord.ListGenerationType.NumberedList Then
            ' The level text refers to this level's own counter, so index 0 shows "%1." and index
            ' 2 shows "%3.", displaying only that level's number.
            retLevel.LevelText.Val = $"%{intIndex + 1}."
            If intIndex = 0 Then
                retLevel.NumberingFormat.Val = NumberFormatValues.Decimal
            Else
                retLevel.NumberingFormat.Val = NumberFormatValues.Decimal
                ' Every level after the first gets a restart value of its index, the one-based
                ' number of the level above it, so level 2 gets 2.
                retLevel.LevelRestart = New LevelRestart()
                retLevel.LevelRestart.Val = intIndex
            End If
        End If

        Return retLevel
    End Function

    ''' <summary>
    ''' Looks a style up by StyleId and, unless boolDontAddIfNotInFile is True, appends a new style
    ''' carrying only that id when none matches, leaving type, name and properties to the caller.
    ''' The style part and its Styles root are created first when missing, even for a lookup that
    ''' then returns Nothing.
    ''' </summary>
    Public Function GetOrAddStyleWithName(strStyleName As String, Optional boolDontAddIfNotInFile As Boolean = False) As Wordprocessing.Style
        If Document Is Nothing Then Return Nothing

        Dim stylePart As StyleDefinitionsPart = Document.MainDocumentPart.StyleDefinitionsPart
        If stylePart Is Nothing Then stylePart = Document.MainDocumentPart.AddNewPart(Of StyleDefinitionsPart)()
        If stylePart.Styles Is Nothing Then stylePart.Styles = New Styles()

        Dim myStyle As Wordprocessing.Style = (From listStyle In stylePart.Styles.Descendants(Of Wordprocessing.Style)() Where listStyle.StyleId = strStyleName).FirstOrDefault
        If myStyle Is Nothing Then
            If boolDontAddIfNotInFile = True Then Return Nothing

            myStyle = New Wordprocessing.Style()
            myStyle.StyleId = New StringValue(strStyleName)

            stylePart.Styles.Append(myStyle)
        End If

        Return myStyle
    End Function

End Class
