' Represents a Word document as a tree of nodes, each recording its source paragraph, paragraph
' number, list type, font settings and, for condition nodes, an expression. ToXml and FromXml
' write and rebuild the tree as nested DocumentNode elements. GenerateDocumentNode walks the tree
' depth first: condition nodes decide through the form's evaluator whether their children run.
' Paragraph and table nodes substitute expressions into their text and paste the source range into
' the destination document. The destination paragraph is passed by reference and advanced after
' each paste, and the first non-empty error string stops the walk.
Option Explicit On
Option Strict On

Imports Aldenor.Data
Imports Aldenor.Data.Expressions
Imports Aldenor.Types
Imports Aldenor.Xml
Imports System.Collections.Generic
Imports System.Xml
Imports Microsoft.Office.Interop.Word
Imports System

Namespace Prometheus

    Public Class VeltaLiaPrometheusDocumentTreeNode

        Public NodeType As VeltaLiaPrometheusDocumentTreeNodeType
        Public Parent As VeltaLiaPrometheusDocumentTreeNode
        Public Nodes As New List(Of VeltaLiaPrometheusDocumentTreeNode)
        Public Text As String
        ''' <summary>
        ''' WordParagraph is not written by ToXml, so a tree rebuilt by FromXml has no paragraph
        ''' attached to any node.
        ''' </summary>
        Public WordParagraph As Paragraph
        Public ParagraphNumber As Integer
        Public ConditionExpression As String
        Public ListItemType As VeltaLiaPrometheusDocumentTreeListItemType
        Public FontBold As Boolean
        Public FontUnderline As Boolean
        Public FontItalic As Boolean
        Public FontSize As Double

        Public Sub New()
        End Sub

        Public Sub New( _
                ByVal intNodeType As VeltaLiaPrometheusDocumentTreeNodeType _
            )
            MyBase.New()
            NodeType = intNodeType
        End Sub

        Public Sub AddNode( _
                ByVal node As VeltaLiaPrometheusDocumentTreeNode _
            )
            node.Parent = Me
            Nodes.Add(node)
        End Sub

        Public Function ToXml( _
                ByVal xmlDoc As XmlDocument _
            ) As XmlElement

            Dim e As XmlElement = xmlDoc.CreateElement("DocumentNode")

            ' Enum fields are written by member name, and numbers and booleans through ToString,
            ' so FromXml reads back these same forms.
            SwXml.SetAttributeValue(e, "NodeType", NodeType.ToString(), True)
            SwXml.SetAttributeValue(e, "Text", Text, True)
            SwXml.SetAttributeValue(e, "ParagraphNumber", ParagraphNumber.ToString(), True)
            SwXml.SetAttributeValue(e, "ListItemType", ListItemType.ToString(), True)
            SwXml.SetAttributeValue(e, "ConditionExpression", ConditionExpression, True)
            SwXml.SetAttributeValue(e, "FontBold", FontBold.ToString(), True)
            SwXml.SetAttributeValue(e, "FontUnderline", FontUnderline.ToString(), True)
            SwXml.SetAttributeValue(e, "FontItalic", FontItalic.ToString(), True)
            SwXml.SetAttributeValue(e, "FontSize", FontSize.ToString(), True)

            For Each child As VeltaLiaPrometheusDocumentTreeNode In Nodes
                e.AppendChild(child.ToXml(xmlDoc))
            Next

            Return e
        End Function

        Public Shared Function FromXml( _
                ByVal xmlNode As XmlElement _
            ) As VeltaLiaPrometheusDocumentTreeNode

            Dim node As New VeltaLiaPrometheusDocumentTreeNode()

            ' Each attribute falls back to a default when absent: 0 for the enums, paragraph
            ' number and font size, an empty string for text and False for the font flags.
            node.NodeType = _
                CType(SwXml.GetAttributeIntegerFromEnum( _
                    xmlNode, "NodeType", _
                    GetType(VeltaLiaPrometheusDocumentTreeNodeType), 0), VeltaLiaPrometheusDocumentTreeNodeType)
            node.Text = SwXml.GetAttributeString(xmlNode, "Text", "")
            node.ParagraphNumber = SwXml.GetAttributeInteger(xmlNode, "ParagraphNumber", 0)
            node.ListItemType = _
                CType(SwXml.GetAttributeIntegerFromEnum( _
                    xmlNode, "ListItemType", _
                    GetType(VeltaLiaPrometheusDocumentTreeListItemType), 0), VeltaLiaPrometheusDocumentTreeListItemType)
            node.ConditionExpression = SwXml.GetAttributeString(xmlNode, "ConditionExpression", "")
            node.FontBold = SwXml.GetAttributeBoolean(xmlNode, "FontBold", False)
            node.FontItalic = SwXml.GetAttributeBoolean(xmlNode, "FontItalic", False)
            node.FontUnderline = SwXml.GetAttributeBoolean(xmlNode, "FontUnderline", False)
            node.FontSize = SwXml.GetAttributeDouble(xmlNode, "FontSize", 0)

            ' Children are rebuilt recursively in document order and attached through AddNode,
            ' which restores each child's Parent link.
            For Each child As XmlElement In xmlNode.ChildNodes()
                node.AddNode(FromXml(child))
            Next

            Return node
        End Function

        Public Function GenerateDocumentNode( _
                ByVal frm As VeltaLiaFormPrometheus, _
                ByVal evalParams As SwExpressionEvaluateParameters, _
                ByVal docDestination As Document, _
                ByRef paraDestination As Paragraph _
            ) As String
            Dim strResult As String = String.Empty
            Dim blnConditionPassed As Boolean

            Select Case NodeType
                Case VeltaLiaPrometheusDocumentTreeNodeType.Root
                    ' Children run in order, and the first one to return an error stops the rest;
                    ' output already pasted for earlier children stays in the destination.
                    For Each child As VeltaLiaPrometheusDocumentTreeNode In Nodes
                        strResult = child.GenerateDocumentNode( _
                            frm, evalParams, _
                            docDestination, paraDestination _
                        )
                        If strResult <> String.Empty Then Exit For
                    Next

                Case VeltaLiaPrometheusDocumentTreeNodeType.Paragraph, _
                        VeltaLiaPrometheusDocumentTreeNodeType.Table
                    Dim appDest As Application = Me.WordParagraph.Application()
                    Dim strText As String = frm.EvaluateAndSubstituteInString(Text, evalParams)
                    Dim rng As Range = WordParagraph.Range

                    ' Text is rewritten only when substitution changed it; otherwise the source
                    ' paragraph is copied as it is, keeping its formatting.
                    If strText <> Text Then
                        ' The selection below keeps the paragraph mark, so a trailing carriage
                        ' return in the substituted text is dropped to avoid a second break:
                        ' 'Total 5' plus vbCr becomes 'Total 5'.
                        Dim boolTrailingCR As Boolean = strText.EndsWith(vbCr)

                        If boolTrailingCR Then
                            strText = SwString.StrLeft(strText, strText.Length - 1)
                        End If

                        WordParagraph.Range.Select()
                        ' The selection is extended to the end of the line, then pulled back one
                        ' character so that the final character stays out of the text TypeText
                        ' replaces. This edit changes the source document itself.
                        appDest.Selection.EndKey(WdUnits.wdLine, WdMovementType.wdExtend)
                        appDest.Selection.MoveLeft( _
                            WdUnits.wdCharacter, 1, WdMovementType.wdExtend _
                        )
                        appDest.Selection.TypeText(strText)

                        ' The range is read again because typing replaced the paragraph's content.
                        rng = WordParagraph.Range
                    End If

                    ' The copy goes through the clipboard. A new paragraph is then added at the
                    ' destination range for the next node to paste into, and because
                    ' paraDestination is ByRef the caller sees that new position.
                    rng.Copy()
                    paraDestination.Range.Select()
                    appDest.Selection.PasteAndFormat(WdRecoveryType.wdPasteDefault)
                    paraDestination = docDestination.Paragraphs.Add(paraDestination.Range)

                Case VeltaLiaPrometheusDocumentTreeNodeType.Condition
                    blnConditionPassed = _
                        frm.EvaluateConditionBoolean( _
                            ConditionExpression, evalParams, strResult _
                        )
                    ' An evaluation error is prefixed with the expression and paragraph number; a
                    ' False result skips all children and returns an empty string.
                    If strResult <> String.Empty Then
                        strResult = "Error in condition expression '" + ConditionExpression + _
                            "' at Paragraph #" + ParagraphNumber.ToString() + _
                            ": " + strResult
                    ElseIf blnConditionPassed Then
                        For Each child As VeltaLiaPrometheusDocumentTreeNode In Nodes
                            strResult = child.GenerateDocumentNode( _
                                frm, evalParams, _
                                docDestination, paraDestination _
                            )
                            If strResult <> String.Empty Then Exit For
                        Next
                    End If

                Case Else
                    ' Other node types produce no output and an empty result, pausing only when a
                    ' debugger is attached.
                    If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            End Select

            Return strResult
        End Function
    End Class

End Namespace
