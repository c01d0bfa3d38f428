' Turns a Word template into a tree of nodes and renders that tree as HTML or into another Word
' document. In the template, paragraphs wrapped in <% %> act as tags for comments, conditional
' blocks, block ends or expressions, and every other paragraph becomes a text node that keeps its
' bullet and basic font formatting. While loading, a current-node pointer moves into each if block
' and back to its parent on end, so the tree's nesting follows the tag nesting. The tree can also
' be saved to and rebuilt from XML. Failures come back through a ByRef error string that callers
' test against String.Empty.
Imports System.Xml
Imports System.Text
Imports mshtml
Imports Aldenor.Xml
Imports Aldenor.Types.SwString

Imports Aldenor.Data.Expressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Namespace Prometheus

    Public Class VeltaLiaPrometheusDocumentTree

        ''' <summary>
        ''' Starts as an empty Root-type node; FromXml replaces it with the node rebuilt from XML,
        ''' and every other method walks it from here.
        ''' </summary>
        Public Root As New VeltaLiaPrometheusDocumentTreeNode(VeltaLiaPrometheusDocumentTreeNodeType.Root)

        ''' <summary>
        ''' Only set by the Document-based LoadFromWordDocument, so a tree rebuilt from XML has no
        ''' Word document attached.
        ''' </summary>
        Public WordDocument As Document

        ''' <summary>
        ''' Wraps the serialized root node in a PrometheusDocument element; strError is touched only
        ''' when a save is attempted, so a caller passing an empty path gets the XmlDocument back
        ''' with strError unchanged.
        ''' </summary>
        Public Function ToXml(ByVal strSaveFileAs As String, ByRef strError As String) As XmlDocument
            Dim xmlDoc As New XmlDocument
            ' create xml node for this document
            Dim xmlDocNode As XmlElement = xmlDoc.CreateElement("PrometheusDocument")
            xmlDoc.AppendChild(xmlDocNode)

            ' add children
            xmlDocNode.AppendChild(Root.ToXml(xmlDoc))

            ' save
            If strSaveFileAs <> String.Empty Then
                ' The XmlDocument is returned even when saving fails, so callers must check
                ' strError to learn whether the file was written.
                strError = SwXml.Save(xmlDoc, strSaveFileAs)
            End If

            Return xmlDoc
        End Function

        Public Shared Function FromXml(ByVal strFileName As String, ByRef strError As String) As VeltaLiaPrometheusDocumentTree
            Dim xmlDoc As XmlDocument = SwXml.Load(strFileName, strError)
            ' A Nothing document or any reported load error makes this overload return Nothing
            ' rather than a partial tree.
            If (Not xmlDoc Is Nothing) AndAlso strError = String.Empty Then
                Return FromXml(xmlDoc)
            End If
            Return Nothing
        End Function

        Public Shared Function FromXml(ByVal xmlDoc As XmlDocument) As VeltaLiaPrometheusDocumentTree
            Dim ret As New VeltaLiaPrometheusDocumentTree
            ' The document element itself, not one of its children, is handed to the node parser.
            ret.Root = VeltaLiaPrometheusDocumentTreeNode.FromXml(xmlDoc.DocumentElement)
            Return ret
        End Function

        ''' <summary>
        ''' wordApp is ByRef so that a Word instance created here is handed back to the caller, who
        ''' can reuse it for later loads.
        ''' </summary>
        Public Shared Function LoadFromWordDocument(ByVal strWordDocumentFileName As String, ByRef wordApp As Word.Application, ByRef strError As String) As VeltaLiaPrometheusDocumentTree
            Dim ret As New VeltaLiaPrometheusDocumentTree

            If wordApp Is Nothing Then
                wordApp = New Word.Application
            End If

            Dim doc As Document
            Try
                ' The third argument of Documents.Open is ReadOnly, so the template is opened
                ' without being locked for editing.
                doc = wordApp.Documents.Open(strWordDocumentFileName, , True)
            Catch ex As Exception
                strError = "Unable to open '" & strWordDocumentFileName & "': " & ex.Message
                ' On an open failure the result is an empty tree rather than Nothing, so callers
                ' must rely on strError to detect the failure.
                Return ret
            End Try

            ret = LoadFromWordDocument(doc, strError)

            Return ret
        End Function

        Public Shared Function LoadFromWordDocument(ByVal doc As Document, ByRef strError As String) As VeltaLiaPrometheusDocumentTree
            Dim ret As New VeltaLiaPrometheusDocumentTree

            ' node is the current parent; new nodes are added under it, an if tag moves it down
            ' and an end tag moves it back up.
            Dim node As VeltaLiaPrometheusDocumentTreeNode = ret.Root
            ret.WordDocument = doc

            ' One-based paragraph counter that is stored on each node and quoted in error
            ' messages.
            Dim iparagraph As Integer = 0

            Dim boolInList As Boolean = False
            Dim boolCheck(100) As Boolean

            ' The paragraphs are first copied into a Collection, so the parsing loop below walks a
            ' list taken before any node is built.
            Dim collParagraphs As New Collection
            For Each p As Paragraph In doc.Paragraphs
                collParagraphs.Add(p)
            Next

            For Each p As Paragraph In collParagraphs
                iparagraph += 1
                Dim wordRange As Word.Range = p.Range
                ' The trimmed text is used only to recognise tags; the nodes below store the
                ' untrimmed range text.
                Dim strText As String = wordRange.Text.Trim

                ' Both delimiters may overlap, so a paragraph of just <%> passes this test but has
                ' no closing %> after the first two characters and takes the error branch below.
                If strText.StartsWith("<%") AndAlso strText.EndsWith("%>") Then
                    Dim strTag As String = Mid(strText, 3)
                    Dim ipos As Integer = InStr(strTag, "%>")
                    If ipos > 0 Then
                        ' Keeps the text before the first %>. For example, <% if x > 1 %> becomes
                        ' " if x > 1 %>" after Mid, %> is found at position 11, and the trimmed
                        ' tag is "if x > 1".
                        strTag = StrLeft(strTag, ipos - 1).Trim
                    Else
                        strError = "Incorrect tag format at Paragraph #" & iparagraph.ToString & ": " & strText
                        ' Parsing stops at the first bad tag, and the tree built up to that point
                        ' is still returned together with strError.
                        Exit For
                    End If
                    ' Comment tags produce no node at all.
                    If strTag.StartsWith("'") Then
                        ' do nothing - this is a comment
                    ElseIf strTag.ToLower = "end" Then
                        ' An end tag with no open block would move node above the root, so it is
                        ' reported as an error instead.
                        If node.NodeType = VeltaLiaPrometheusDocumentTreeNodeType.Root Then
                            strError = "Unexpected <%end%> tag  at Paragraph #" & iparagraph.ToString
                            Exit For
                        Else
                            node = node.Parent
                        End If
                    ElseIf strTag.ToLower.StartsWith("if ") Then
                        ' Drops the first two characters, so "if x > 1" is stored as " x > 1" with
                        ' its leading space kept.
                        strTag = Mid(strTag, 3)
                        Dim ifnode As New VeltaLiaPrometheusDocumentTreeNode(VeltaLiaPrometheusDocumentTreeNodeType.Condition)
                        ifnode.ConditionExpression = strTag
                        ifnode.ParagraphNumber = iparagraph
                        node.AddNode(ifnode)
                        ' Later paragraphs become children of this condition node until the
                        ' matching end tag moves node back to its parent.
                        node = ifnode
                    Else
                        Dim exprNode As New VeltaLiaPrometheusDocumentTreeNode(VeltaLiaPrometheusDocumentTreeNodeType.Expression)
                        exprNode.WordParagraph = p
                        ' Both fields hold the full paragraph text, including the delimiters and
                        ' the paragraph mark, for the form to evaluate later.
                        exprNode.ConditionExpression = p.Range.Text
                        exprNode.Text = p.Range.Text
                        exprNode.ParagraphNumber = iparagraph
                        ' Only bulleted lists are marked; numbered and other list types stay with
                        ' the default item type.
                        If exprNode.WordParagraph.Range.ListFormat.ListType = WdListType.wdListBullet Then
                            exprNode.ListItemType = VeltaLiaPrometheusDocumentTreeListItemType.Bullet
                        End If
                        node.AddNode(exprNode)
                    End If
                Else
                    Dim n As New VeltaLiaPrometheusDocumentTreeNode(VeltaLiaPrometheusDocumentTreeNodeType.Paragraph)
                    n.WordParagraph = p
                    n.Text = p.Range.Text
                    n.ParagraphNumber = iparagraph
                    If n.WordParagraph.Range.ListFormat.ListType = WdListType.wdListBullet Then
                        n.ListItemType = VeltaLiaPrometheusDocumentTreeListItemType.Bullet
                    End If

                    Dim rng As Word.Range = n.WordParagraph.Range
                    ' Word reports mixed formatting in a range as wdUndefined rather than 0, so a
                    ' partly bold paragraph counts as bold; the same holds for italic and
                    ' underline.
                    n.FontBold = rng.Bold <> 0
                    n.FontItalic = rng.Italic <> 0
                    n.FontUnderline = rng.Underline <> WdUnderline.wdUnderlineNone
                    ' For a paragraph with mixed sizes Word returns wdUndefined here rather than a
                    ' real point size.
                    n.FontSize = rng.Font.Size

                    node.AddNode(n)
                End If
            Next

            Return ret
        End Function

        Public Function EvaluateAsHtml(ByVal frm As VeltaLiaFormPrometheus, ByVal evalParams As SwExpressionEvaluateParameters, ByRef strError As String) As String
            Dim strHtml As New StringBuilder

            ' boolInList is shared by reference across every recursive call, so consecutive bullet
            ' items, even inside condition blocks, share one ul element, which is closed at the
            ' end if it is still open.
            Dim boolInList As Boolean
            For Each node As VeltaLiaPrometheusDocumentTreeNode In Root.Nodes
                strHtml.Append(EvaluateNodeAsHtml(node, frm, evalParams, boolInList, strError))
                If strError <> String.Empty Then
                    Exit For
                End If
            Next
            If boolInList Then
                strHtml.Append("</ul>" & vbCrLf)
            End If

            Return "<html><body>" & vbCrLf & strHtml.ToString & "</body></html>" & vbCrLf
        End Function

        ''' <summary>
        ''' Returns the HTML for one node and its descendants, updating the shared list state as it
        ''' goes; after an error the caller stops appending further nodes.
        ''' </summary>
        Private Function EvaluateNodeAsHtml(ByVal node As VeltaLiaPrometheusDocumentTreeNode, ByVal frm As VeltaLiaFormPrometheus, _
            ByVal evalParams As SwExpressionEvaluateParameters, ByRef boolInList As Boolean, ByRef strError As String) As String

            Select Case node.NodeType
                Case VeltaLiaPrometheusDocumentTreeNodeType.Paragraph, VeltaLiaPrometheusDocumentTreeNodeType.Expression
                    Dim html As New StringBuilder
                    ' The form substitutes values into the stored text, and the result is trimmed,
                    ' which also drops the trailing paragraph mark.
                    Dim strText As String = frm.EvaluateAndSubstituteInString(node.Text, evalParams).Trim
                    If node.ListItemType = VeltaLiaPrometheusDocumentTreeListItemType.None Then
                        ' A non-bullet node closes any open list. For example, bullet, bullet,
                        ' paragraph gives ul, two li lines, then </ul> in front of the paragraph's
                        ' font element.
                        If boolInList Then
                            html.Append("</ul>")
                            boolInList = False
                        End If
                        html.Append("<font style=""font-size:" & node.FontSize & "pt"">")
                        ' Tags open in the order b, i, u and close in reverse, so the markup stays
                        ' properly nested.
                        If node.FontBold Then html.Append("<b>")
                        If node.FontItalic Then html.Append("<i>")
                        If node.FontUnderline Then html.Append("<u>")
                        html.Append(StrHtmlEncode(strText, False, False))
                        If node.FontUnderline Then html.Append("</u>")
                        If node.FontItalic Then html.Append("</i>")
                        If node.FontBold Then html.Append("</b>")
                        html.Append("</font>")
                        html.Append("<br/>")
                    Else
                        ' Only the first bullet of a run opens the list; later bullets just add li
                        ' elements to it.
                        If Not boolInList Then
                            html.Append("<ul>")
                            boolInList = True
                        End If
                        html.Append("<li>")
                        html.Append("<font style=""font-size:" & node.FontSize & "pt"">")
                        If node.FontBold Then html.Append("<b>")
                        If node.FontItalic Then html.Append("<i>")
                        If node.FontUnderline Then html.Append("<u>")
                        html.Append(StrHtmlEncode(strText, False, False))
                        If node.FontUnderline Then html.Append("</u>")
                        If node.FontItalic Then html.Append("</i>")
                        If node.FontBold Then html.Append("</b>")
                        html.Append("</font>")
                        html.Append("</li>")
                    End If
                    html.Append(vbCrLf)
                    Return html.ToString
                Case VeltaLiaPrometheusDocumentTreeNodeType.Condition
                    Dim boolCondition As Boolean = frm.EvaluateConditionBoolean(node.ConditionExpression, evalParams, strError)
                    If strError <> String.Empty Then
                        ' The form's message is prefixed with the expression and its paragraph
                        ' number; this branch does not return, so control falls through to the
                        ' final Return.
                        strError = "Error in condition expression '" & node.ConditionExpression & "' at Paragraph #" & node.ParagraphNumber.ToString & ": " & strError
                    ElseIf boolCondition Then
                        Dim html As New StringBuilder
                        For Each n As VeltaLiaPrometheusDocumentTreeNode In node.Nodes
                            html.Append(EvaluateNodeAsHtml(n, frm, evalParams, boolInList, strError))
                            If strError <> String.Empty Then
                                Exit For
                            End If
                        Next
                        Return html.ToString
                    Else
                        ' do nothing
                        Return String.Empty
                    End If
                ' Handles the root and any other container node by concatenating the output of its
                ' children.
                Case Else
                    Dim html As New StringBuilder
                    For Each n As VeltaLiaPrometheusDocumentTreeNode In node.Nodes
                        html.Append(EvaluateNodeAsHtml(n, frm, evalParams, boolInList, strError))
                        If strError <> String.Empty Then
                            Exit For
                        End If
                    Next
                    Return html.ToString
            End Select

            ' Reached only from the condition error branch, so the prefixed error message is
            ' returned as text as well as left in strError.
            Return strError
        End Function

        Public Function GenerateDocument(ByVal frm As VeltaLiaFormPrometheus, ByVal docDestination As Word.Document, _
            ByVal strPlaceHolderTag As String, ByRef strError As String) As Boolean

            Dim evalParams As New SwExpressionEvaluateParameters
            ' The symbol values come from the form once, and the same parameters are used for the
            ' whole generation.
            evalParams.SymbolTableVariantCollection = frm.GetSymbolValues

            Dim app As Word.Application = docDestination.Application

            ' find the paragraph to insert at
            Dim targetParagraphTextPlaceHolder As Word.Paragraph = Nothing
            For Each p As Word.Paragraph In docDestination.Paragraphs
                Dim rng As Word.Range = p.Range
                ' The first paragraph whose text begins with the tag wins; the comparison is
                ' case-sensitive, and the tag can be followed by other text.
                If rng.Text.StartsWith(strPlaceHolderTag) Then
                    targetParagraphTextPlaceHolder = p
                    Exit For
                End If
            Next
            If targetParagraphTextPlaceHolder Is Nothing Then
                strError = "Unable to find placeholder tag '" & strPlaceHolderTag & "' in destination document"
                Return False
            End If

            ' generate document
            strError = Root.GenerateDocumentNode(frm, evalParams, docDestination, targetParagraphTextPlaceHolder)

            ' Returns True exactly when the root node reported no error.
            Return strError = String.Empty
        End Function

    End Class

End Namespace
