' Wraps one Open XML paragraph so its text can be read, cleared or appended, its delimited
' placeholders replaced with evaluated parameter values, sibling paragraphs inserted after it, and
' a paragraph style applied to it. Placeholder replacement runs in two passes: first inside each
' single Text element, then across Text elements split over several runs. In both passes a
' placeholder can be written as plain text or turned into a DOCVARIABLE field backed by a document
' variable. Applying a style creates the styles part, and a custom style, when the document has
' neither. Most members do nothing when Paragraph is Nothing, but placeholder replacement needs it
' set.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing

Imports Aldenor.Types

Public Class SwFlexWordParagraph

    ''' <summary>
    ''' The wrapped element. It stays Nothing if the text constructor failed, and the null-guarded
    ''' members then quietly do nothing.
    ''' </summary>
    Public Paragraph As Paragraph = Nothing
    ''' <summary>
    ''' Set by the first constructor and by InsertParagraphAfterSelf; the text constructor leaves it
    ''' Nothing.
    ''' </summary>
    Public ParentDocument As WordprocessingDocument

    ''' <summary>
    ''' Wraps an existing paragraph in place, so every edit made through this object lands directly
    ''' in that document's tree.
    ''' </summary>
    Public Sub New(ByVal p As Paragraph, ByVal d As WordprocessingDocument)
        MyBase.New()

        Paragraph = p
        ParentDocument = d

    End Sub

    ''' <summary>
    ''' Builds a detached paragraph holding one run with one text. A Nothing properties argument
    ''' leaves the paragraph without properties. Any exception is swallowed, leaving Paragraph
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal strText As String, Optional ByVal pgraphProperties As ParagraphProperties = Nothing)
        MyBase.New()

        Try

            Dim t As Text = New Text(StrText)
            Dim pgraphRun As Run = New Run(t)
            Dim pgraph As Paragraph = New Paragraph(PgraphRun)
            pgraph.ParagraphProperties = pgraphProperties
            Paragraph = pgraph

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' InnerText joins the text of all runs with no separator, so text split over runs comes back
    ''' as one string. Any failure yields an empty string.
    ''' </summary>
    Public Function GetAllText() As String

        Try

            If (Paragraph Is Nothing) Then Return String.Empty

            Return Paragraph.InnerText

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    Public Sub ClearAllText()

        Try

            If (Paragraph Is Nothing) Then Exit Sub

            ' Snapshot taken before removing, because removing nodes while enumerating Descendants
            ' would disturb the enumeration. Runs and their properties stay, so AppendText can
            ' reuse the last run's formatting.
            Dim lstTexts As List(Of Text) = Paragraph.Descendants(Of Text).ToList

            For Each t As Text In lstTexts

                t.Remove()

            Next

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Extends the last Text of the paragraph, so the added text takes that run's formatting. An
    ''' empty argument returns early, so no empty run or text is created. Unlike its neighbours,
    ''' this method does not catch exceptions.
    ''' </summary>
    Public Sub AppendText(ByVal strText As String)

        If (Paragraph Is Nothing OrElse StrText = String.Empty) Then Exit Sub

        Dim lstTexts As List(Of Text) = Paragraph.Descendants(Of Text).ToList
        ' Descendants walks the whole subtree, so the last text may sit inside a nested element
        ' rather than a direct child run.
        Dim t As Text = lstTexts.LastOrDefault

        If (t Is Nothing) Then

            ' After ClearAllText the runs still exist, so this finds the last emptied run and
            ' keeps its formatting.
            Dim r As Run = Paragraph.Descendants(Of Run).ToList.LastOrDefault

            If (r Is Nothing) Then

                r = New Run
                Paragraph.Append(r)

            End If

            t = New Text

            t.Text = String.Empty
            r.Append(t)

        End If

        ' Example: texts "Hello " and "world" with "!" appended give "Hello " and "world!".
        t.Text += strText

    End Sub

    ''' <summary>
    ''' Clearing first removes every Text element, so the new text ends up alone in the last run and
    ''' the other runs are left empty. An empty argument leaves the paragraph with no text at all.
    ''' </summary>
    Public Sub SetParagraphText(ByVal strText As String)

        If (Paragraph Is Nothing) Then Exit Sub

        ClearAllText()
        AppendText(strText)

    End Sub

    ''' <summary>
    ''' Picks the delimiter pair, {name} or &lt;name&gt;, then runs both passes. The single-text
    ''' pass must run first so the split pass only meets placeholders still spread over several Text
    ''' elements. When boolReplaceWithFieldCode is set, each placeholder becomes a DOCVARIABLE field
    ''' instead of literal text.
    ''' </summary>
    Public Sub ReplaceParametersInParagraph(ByVal fxwParams As SwFlexWordParameters, ByVal docParent As SwFlexWordDocument, Optional ByVal boolParamsFormatedWithBraces As Boolean = False, Optional ByVal boolReplaceWithFieldCode As Boolean = False)

        Dim strParamStartTag As String = String.Empty
        Dim strParamEndTag As String = String.Empty

        If (boolParamsFormatedWithBraces) Then

            strParamStartTag = "{"
            strParamEndTag = "}"

        Else

            strParamStartTag = "<"
            strParamEndTag = ">"

        End If

        ReplaceFieldsContainedInSingleTextObject(fxwParams, docParent, strParamStartTag, strParamEndTag, boolReplaceWithFieldCode)
        ReplaceFieldsSplitAcrossTextObjects(fxwParams, docParent, strParamStartTag, strParamEndTag, boolReplaceWithFieldCode)

    End Sub

    ''' <summary>
    ''' Replaces every placeholder found wholly inside one Text. A name starting with "*" is an
    ''' action parameter: the star is dropped and the name trimmed, and an empty result puts the
    ''' placeholder back without its star. Example with &lt;&gt; tags, Name giving "Ann" and Ref
    ''' giving "": "Dear &lt;Name&gt;, ref &lt;*Ref&gt;" becomes "Dear Ann, ref &lt;Ref&gt;".
    ''' </summary>
    Private Sub ReplaceFieldsContainedInSingleTextObject(ByVal fxwParams As SwFlexWordParameters, ByVal docParent As SwFlexWordDocument, ByVal strStartTag As String, ByVal strEndTag As String, ByVal boolReplaceWithFieldCode As Boolean)

        Dim lstRuns = Paragraph.Descendants(Of Run).ToList

        For cntRuns = 0 To lstRuns.Count - 1

            Dim r = lstRuns(cntRuns)

            ' Each run visited here gets properties, which ReplaceParameterWithFieldCode clones.
            ' The split pass relies on this too, because every run in the paragraph passes through
            ' this loop first.
            If r.RunProperties Is Nothing Then r.RunProperties = New RunProperties

            ' Only direct Text children are examined. Both lists are snapshots, so runs inserted
            ' later while building fields are never added to them.
            Dim lstText = r.Elements(Of Text).ToList

            For cntText = 0 To lstText.Count - 1

                Dim t = lstText(cntText)

                ' Preserve keeps leading and trailing spaces that a substituted value or the text
                ' around it may carry.
                t.Space = SpaceProcessingModeValues.Preserve

                Dim strTextValue = t.Text
                Dim strTextDone As String = String.Empty

                Dim strDocVar = StrFindInsideDelimiters(strTextValue, strStartTag, strEndTag)

                Do While strDocVar <> String.Empty

                    Dim strPlaceholder As String = strStartTag & strDocVar & strEndTag

                    ' The test uses the raw name, so the placeholder searched for below still
                    ' contains the star.
                    Dim boolActionParam As Boolean = strDocVar.Length > 0 AndAlso CStr(strDocVar(0)) = "*"
                    If boolActionParam Then strDocVar = SwString.StrRightAfterString(strDocVar, "*", "").Trim

                    Dim strDocVarValue = fxwParams.EvaluateFieldCode(strDocVar, False)

                    If boolActionParam AndAlso strDocVarValue.Trim = String.Empty Then strDocVarValue = strStartTag & strDocVar & strEndTag

                    If boolReplaceWithFieldCode Then

                        ReplaceParameterWithFieldCode(r, t, strDocVar, strDocVarValue, strStartTag, strEndTag, docParent)
                        ' r and t are passed ByRef and now point to the run holding whatever
                        ' followed the placeholder, so the search continues in that remainder.
                        ' With no remainder, t is the original text cut before the tag, and the
                        ' loop ends.
                        strDocVar = StrFindInsideDelimiters(t.Text, strStartTag, strEndTag)

                        Continue Do

                    Else

                        ' The original text is consumed left to right: strTextDone gathers the
                        ' output and strTextValue keeps the unscanned tail, so a value that itself
                        ' contains delimiters is never rescanned.
                        Dim intPos As Integer = strTextValue.IndexOf(strPlaceholder, StringComparison.Ordinal)
                        strTextDone += strTextValue.Substring(0, intPos) & strDocVarValue
                        strTextValue = strTextValue.Substring(intPos + strPlaceholder.Length)
                        strDocVar = StrFindInsideDelimiters(strTextValue, strStartTag, strEndTag)

                    End If

                Loop

                ' In field-code mode the helper has already rewritten the text, so only literal
                ' mode writes the result back.
                If Not boolReplaceWithFieldCode Then t.Text = strTextDone & strTextValue

            Next

        Next

    End Sub

    ''' <summary>
    ''' A small state machine over every Text of every run. boolKeepPreviousText means a placeholder
    ''' is open, and strTextBuffer gathers its name. lstOpenTexts records each Text touched by the
    ''' open placeholder, with its original content, so it can be restored. cntRun and cntText count
    ''' from 1, to spot the paragraph's last text.
    ''' </summary>
    Private Sub ReplaceFieldsSplitAcrossTextObjects(ByVal fxwParams As SwFlexWordParameters, ByVal docParent As SwFlexWordDocument, ByVal strStartTag As String, ByVal strEndTag As String, ByVal boolReplaceWIthFieldCode As Boolean)

        Dim boolKeepPreviousText As Boolean = False
        Dim strTextBuffer As String = String.Empty
        Dim lstOpenTexts As New List(Of KeyValuePair(Of Text, String))
        Dim cntRun As Integer = 1

        Dim lstRuns As List(Of Run) = Paragraph.Descendants(Of Run).ToList

        For Each r In lstRuns

            Dim cntText = 1

            Dim lstTexts As List(Of Text) = r.Elements(Of Text).ToList

            For Each t In lstTexts

                ' The same Text is revisited after a placeholder closes inside it, because its
                ' remaining text may open another one. Paths that open or extend a placeholder
                ' leave with Exit Do.
                Do While boolKeepPreviousText OrElse t.Text.Contains(strStartTag)

                    If t.Text.Contains(strStartTag) Then

                        If boolKeepPreviousText Then

                            If t.Text.Contains(strEndTag) Then

                                ' A start tag while a placeholder is already open: when the end
                                ' tag is also here, the part before it completes the buffered
                                ' name.
                                strTextBuffer += StrLeftBeforeString(t.Text, strEndTag, t.Text)

                                Dim boolActionParam As Boolean = strTextBuffer.Length > 0 AndAlso CStr(strTextBuffer(0)) = "*"
                                If boolActionParam Then strTextBuffer = SwString.StrRightAfterString(strTextBuffer, "*", "").Trim

                                Dim strDocVar As String = fxwParams.EvaluateFieldCode(strTextBuffer, False)

                                If boolActionParam AndAlso strDocVar.Trim = String.Empty Then strDocVar = strStartTag & strTextBuffer & strEndTag

                                If boolReplaceWIthFieldCode Then

                                    ReplaceParameterWithFieldCode(r, t, strTextBuffer, strDocVar, strStartTag, strEndTag, docParent)
                                    boolKeepPreviousText = False
                                    strTextBuffer = String.Empty
                                Else

                                    ' The value goes in as a new Text just before the closing
                                    ' text, inside the same run, so it takes that run's
                                    ' formatting. The closing text keeps only what follows the end
                                    ' tag.
                                    t.InsertBeforeSelf(New Text(strDocVar) With {.Space = SpaceProcessingModeValues.Preserve})
                                    t.Text = StrRightAfterString(t.Text, strEndTag, "")
                                    boolKeepPreviousText = False
                                    strTextBuffer = String.Empty

                                End If

                            Else

                                ' A start tag inside an open placeholder with no end tag in this
                                ' text: the whole text is added to the name and the Text emptied.
                                lstOpenTexts.Add(New KeyValuePair(Of Text, String)(t, t.Text))
                                strTextBuffer += t.Text
                                t.Text = String.Empty

                            End If

                        Else

                            ' Opening a placeholder drops any record left from an earlier one. The
                            ' text keeps what precedes the tag, and the rest starts the buffer.
                            lstOpenTexts.Clear()
                            lstOpenTexts.Add(New KeyValuePair(Of Text, String)(t, t.Text))
                            strTextBuffer = StrRightAfterString(t.Text, strStartTag, "")
                            t.Text = StrLeftBeforeLastString(t.Text, strStartTag, "")
                            boolKeepPreviousText = True
                            Exit Do

                        End If

                    Else

                        If boolKeepPreviousText Then

                            If t.Text.Contains(strEndTag) Then

                                ' Example: texts "Hi <Na" and "me> there", with Name giving "Ann".
                                ' The first leaves "Hi " and buffers "Na". Here the buffer becomes
                                ' "Name", "Ann" is inserted, and the second text becomes " there".
                                strTextBuffer += StrLeftBeforeString(t.Text, strEndTag, "")

                                Dim boolActionParam As Boolean = strTextBuffer.Length > 0 AndAlso CStr(strTextBuffer(0)) = "*"
                                If boolActionParam Then strTextBuffer = SwString.StrRightAfterString(strTextBuffer, "*", "").Trim

                                Dim strDocVarValue = fxwParams.EvaluateFieldCode(strTextBuffer, False)

                                If boolActionParam AndAlso strDocVarValue.Trim = String.Empty Then strDocVarValue = strStartTag & strTextBuffer & strEndTag

                                If boolReplaceWIthFieldCode Then

                                    ReplaceParameterWithFieldCode(r, t, strTextBuffer, strDocVarValue, strStartTag, strEndTag, docParent)
                                    boolKeepPreviousText = False
                                    strTextBuffer = String.Empty
                                Else

                                    t.InsertBeforeSelf(New Text(strDocVarValue) With {.Space = SpaceProcessingModeValues.Preserve})
                                    t.Text = StrRightAfterString(t.Text, strEndTag, "")
                                    boolKeepPreviousText = False
                                    strTextBuffer = String.Empty

                                End If

                            Else

                                lstOpenTexts.Add(New KeyValuePair(Of Text, String)(t, t.Text))
                                strTextBuffer += t.Text

                                ' An unclosed placeholder reaching the last text of the paragraph
                                ' is put back with its start tag; when the paragraph ends still
                                ' open, every text it touched gets its original content back.
                                ' Other texts of an open placeholder are emptied meanwhile.
                                If cntRun = lstRuns.Count AndAlso cntText = lstTexts.Count Then

                                    t.Text = strStartTag & strTextBuffer

                                Else

                                    t.Text = String.Empty

                                End If

                                Exit Do

                            End If

                        End If

                    End If

                Loop

                ' Counters advance only after the Do loop, so the last-text test above compares
                ' positions within the current run and paragraph.
                cntText += 1

            Next

            cntRun += 1

        Next

        ' A placeholder still open at the end was never a real one. Each Text it touched,
        ' including the opening one, gets back its original content, and texts belonging to
        ' earlier, closed placeholders are left as rewritten.
        If boolKeepPreviousText Then

            For cntOpen = lstOpenTexts.Count - 1 To 0 Step -1
                lstOpenTexts(cntOpen).Key.Text = lstOpenTexts(cntOpen).Value
            Next

        End If

    End Sub

    ''' <summary>
    ''' Builds a complex field after runn: a begin run, an instruction run, a separate run, a value
    ''' run and an end run, each cloning runn's formatting, so RunProperties must not be Nothing.
    ''' txt is cut before the placeholder. The text after it moves to a new run, and runn and txt
    ''' are repointed there, so the caller keeps scanning.
    ''' </summary>
    Private Sub ReplaceParameterWithFieldCode(ByRef runn As Run, ByRef txt As Text, ByRef strFieldFound As String, ByVal strFieldValue As String, ByVal strStartTag As String, ByVal strEndTag As String, ByVal docParent As SwFlexWordDocument)

        Dim runnLeft As New Run
        Dim runnAction As New Run
        Dim runnValue As New Run
        Dim runnRight As New Run
        Dim runnFieldEnd As New Run

        runnLeft.RunProperties = runn.RunProperties.Clone
        runnAction.RunProperties = runn.RunProperties.Clone
        runnValue.RunProperties = runn.RunProperties.Clone
        runnRight.RunProperties = runn.RunProperties.Clone
        runnFieldEnd.RunProperties = runn.RunProperties.Clone

        Dim fldEnabler As FieldChar = New FieldChar() With {.FieldCharType = FieldCharValues.Begin}
        runnLeft.Append(fldEnabler)

        Dim fldEnabler2 As FieldChar = New FieldChar() With {.FieldCharType = FieldCharValues.Separate}
        runnRight.Append(fldEnabler2)

        Dim fldEnder As FieldChar = New FieldChar() With {.FieldCharType = FieldCharValues.End}
        runnFieldEnd.RunProperties = runn.RunProperties.Clone
        runnFieldEnd.Append(fldEnder)

        Dim strFieldName = "sw"

        ' Stores the value under the placeholder name so the DOCVARIABLE instruction below can
        ' resolve it when fields update.
        docParent.AddDocumentVariable(strFieldFound, strFieldValue, False)

        Dim strDocumentVariabe As FieldCode = New FieldCode(String.Format("DOCVARIABLE {0}", strFieldFound)) With {.Space = SpaceProcessingModeValues.Preserve}

        runnAction.Append(strDocumentVariabe)

        Dim t As Text = New Text
        ' Cached field result, shown until the field is updated.
        t.Text = strFieldValue

        runnValue.Append(t)

        ' Read before txt is truncated below, so the remainder is taken from the full original
        ' text.
        Dim strTextAfter As String = StrRightAfterString(txt.Text, strEndTag, "")

        ' When an end tag comes before a start tag, as in "me> and <X>" closing a split
        ' placeholder, the text is cut before the end tag. Otherwise, as in "Dear <Name>, hi", it
        ' is cut before the start tag, giving "Dear ".
        If txt.Text.Contains(strStartTag) AndAlso txt.Text.Contains(strEndTag) AndAlso (txt.Text.IndexOf(strEndTag) < txt.Text.IndexOf(strStartTag)) Then

            txt.Text = StrLeftBeforeString(txt.Text, strEndTag, "")

        Else

            txt.Text = StrLeftBeforeString(txt.Text, strStartTag, "")

        End If

        ' Chained inserts keep the order begin, instruction, separate, value, end directly after
        ' runn.
        runn.InsertAfterSelf(runnLeft)
        runnLeft.InsertAfterSelf(runnAction)
        runnAction.InsertAfterSelf(runnRight)
        runnRight.InsertAfterSelf(runnValue)
        runnValue.InsertAfterSelf(runnFieldEnd)

        If strTextAfter <> String.Empty Then

            Dim runnText As New Run()
            runnText.RunProperties = runn.RunProperties.Clone
            Dim txtText As New Text()
            txtText.Space = SpaceProcessingModeValues.Preserve
            txtText.Text = strTextAfter

            runnText.Append(txtText)

            runnFieldEnd.InsertAfterSelf(runnText)

            ' With no remainder, runn and txt stay on the truncated original text, which holds no
            ' placeholder.
            runn = runnText
            txt = txtText
            strFieldFound = String.Empty

        Else

            strFieldFound = String.Empty

        End If

    End Sub

    ''' <summary>
    ''' Builds the new paragraph with the text constructor, so it may hold a Nothing Paragraph, in
    ''' which case nothing is inserted.
    ''' </summary>
    Public Function InsertParagraphAfterSelf(ByVal strText As String, Optional ByVal pgraphProperties As ParagraphProperties = Nothing) As SwFlexWordParagraph

        Dim pgraphNew As New SwFlexWordParagraph(strText, pgraphProperties)
        InsertParagraphAfterSelf(pgraphNew)

        Return pgraphNew

    End Function

    ''' <summary>
    ''' Returns Nothing and leaves the tree unchanged when either wrapper lacks a paragraph.
    ''' Otherwise the new paragraph becomes the next sibling and shares this wrapper's
    ''' ParentDocument.
    ''' </summary>
    Public Function InsertParagraphAfterSelf(ByVal pgraphNew As SwFlexWordParagraph) As SwFlexWordParagraph

        If (Not Paragraph Is Nothing AndAlso Not pgraphNew Is Nothing AndAlso Not pgraphNew.Paragraph Is Nothing) Then

            pgraphNew.ParentDocument = ParentDocument
            Paragraph.InsertAfterSelf(pgraphNew.Paragraph)

            Return pgraphNew

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' AndAlso binds tighter than OrElse, so a run is removed when it has no children, or when its
    ''' only child is its RunProperties. This strips the runs ClearAllText leaves behind. The list
    ''' snapshot allows removal while looping.
    ''' </summary>
    Public Sub ClearOutEmptyObjects()

        If (Paragraph Is Nothing) Then Exit Sub

        For Each r As Run In Paragraph.Descendants(Of Run).ToList

            If r.ChildElements.Count = 0 OrElse r.ChildElements.Count = 1 AndAlso Not r.RunProperties Is Nothing Then

                r.Remove()

            End If

        Next

    End Sub

    Public Sub ApplyNamedStyleToParagraph(ByVal doc As WordprocessingDocument, ByVal strStyleName As String)

        If (Paragraph Is Nothing) Then Exit Sub

        ' An empty id makes ApplyStyleToParagraph resolve the style from its name.
        ApplyStyleToParagraph(doc, String.Empty, strStyleName, Paragraph)

    End Sub

    ''' <summary>
    ''' Ensures paragraph properties exist, prepended because they must come first in the paragraph.
    ''' An id not found among paragraph styles is looked up by name, and a new style is created only
    ''' when neither matches. Example: an empty id and name "Quote" whose style id is "Quote1"
    ''' yields pStyle "Quote1". With no such name, a style with id "Quote" is added.
    ''' </summary>
    Private Sub ApplyStyleToParagraph(ByVal doc As WordprocessingDocument, _
                                        ByVal styleid As String, _
                                        ByVal stylename As String, _
                                        ByVal p As Paragraph)

        If p.Elements(Of ParagraphProperties).Count = 0 Then p.PrependChild(Of ParagraphProperties)(New ParagraphProperties)

        Dim pPr As ParagraphProperties = p.Elements(Of ParagraphProperties).First

        Dim part As StyleDefinitionsPart = doc.MainDocumentPart.StyleDefinitionsPart

        If part Is Nothing Then

            part = AddStylesPartToPackage(doc)
            If styleid = String.Empty Then styleid = stylename
            AddNewStyle(part, styleid, stylename)

        Else

            ' With an empty id this check fails, unless some paragraph style has an empty id, so
            ' the lookup always goes by name.
            If Not IsStyleIdInDocument(doc, styleid) Then
                Dim styleidFromName As String = GetStyleIdFromStyleName(doc, stylename)
                If styleidFromName Is Nothing AndAlso styleid = String.Empty Then styleid = stylename
                If styleidFromName Is Nothing Then AddNewStyle(part, styleid, stylename) Else styleid = styleidFromName
            End If
        End If

        pPr.ParagraphStyleId = New ParagraphStyleId() With {.Val = styleid}

    End Sub

    ''' <summary>
    ''' Only styles of paragraph type count, so a character style with the same id is not a match.
    ''' The styles part and its Styles root must exist.
    ''' </summary>
    Private Function IsStyleIdInDocument(ByVal doc As WordprocessingDocument, _
                                         ByVal styleid As String) As Boolean
        ' Get access to the Styles element for this document.
        Dim s As Styles = doc.MainDocumentPart.StyleDefinitionsPart.Styles

        ' Check that there are styles and how many.
        Dim n As Integer = s.Elements(Of Style).Count

        If n = 0 Then Return False

        ' Look for a match on styleid.
        Dim style As Style = s.Elements(Of Style)().Where(Function(st) (st.StyleId = styleid) AndAlso (st.Type.Value = StyleValues.Paragraph)).FirstOrDefault

        If style Is Nothing Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Matches names exactly and case-sensitively, and only on paragraph styles. The first match in
    ''' document order wins, and Nothing is returned when none match.
    ''' </summary>
    Private Function GetStyleIdFromStyleName(ByVal doc As WordprocessingDocument, ByVal styleName As String) As String

        Dim styleId As String =
        doc.MainDocumentPart.StyleDefinitionsPart.Styles.Descendants(Of StyleName)().Where(Function(s) s.Val.Value.Equals(styleName) AndAlso
        (CType(s.Parent, Style)).Type.Value = StyleValues.Paragraph).Select(Of String)(Function(n) CType(n.Parent, Style).StyleId).FirstOrDefault()

        Return styleId

    End Function

    ''' <summary>
    ''' Creates a custom paragraph style based on "Normal", which also follows it as the next
    ''' paragraph style. Its run formatting is bold, italic, in a theme text colour and a fixed
    ''' ASCII font.
    ''' </summary>
    Private Sub AddNewStyle(ByVal styleDefinitionsPart As StyleDefinitionsPart, _
                            ByVal styleid As String, _
                            ByVal stylename As String)

        Dim styles As Styles = styleDefinitionsPart.Styles

        ' Create a new paragraph style and specify some of the properties.
        Dim style As New Style With {.Type = StyleValues.Paragraph, .StyleId = styleid, .CustomStyle = True}

        ' Create and add the child elements (properties of the style).
        Dim styleName1 As New StyleName With {.Val = stylename}
        Dim basedOn1 As New BasedOn() With {.Val = "Normal"}
        Dim nextParagraphStyle1 As New NextParagraphStyle() With {.Val = "Normal"}

        style.Append(styleName1)
        style.Append(basedOn1)
        style.Append(nextParagraphStyle1)

        Dim StyleRunProperties1 As New StyleRunProperties()
        Dim bold1 As New Bold()
        Dim color1 As New Color() With {.ThemeColor = ThemeColorValues.Text2}
        Dim rFont1 As New RunFonts() With {.Ascii = "Lucida Console"}
        Dim italic1 As New Italic()
        ' Font sizes are in half-points, so 24 means 12 points.
        Dim sz1 = New FontSize With {.Val = "24"}
        StyleRunProperties1.Append(bold1)
        StyleRunProperties1.Append(color1)
        StyleRunProperties1.Append(rFont1)
        StyleRunProperties1.Append(sz1)
        StyleRunProperties1.Append(italic1)

        style.Append(StyleRunProperties1)

        ' Add the new style to the styles part.
        styles.Append(style)
    End Sub

    ''' <summary>
    ''' Saving an empty Styles root gives the new part a root element, so later lookups find a
    ''' Styles element with no styles in it.
    ''' </summary>
    Private Function AddStylesPartToPackage(ByVal doc As WordprocessingDocument) As StyleDefinitionsPart

        Dim part As StyleDefinitionsPart = doc.MainDocumentPart.AddNewPart(Of StyleDefinitionsPart)()
        Dim root As New Styles()
        root.Save(part)

        Return part

    End Function

End Class
