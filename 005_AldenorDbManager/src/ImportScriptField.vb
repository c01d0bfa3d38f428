' Describes one destination field of an import script: the field name, the raw source value text,
' and the expression parsed from that text. ParseXml builds an instance from an XML element's
' name, value and autocalcvalue attributes, then parses the value text into an SwExpressionNode.
' When the parsed value is a constant, the constant is kept as well. DestinationValue, IsKeyField
' and QLibProperty are not set by ParseXml. Errors are reported through the ByRef strError string,
' not by exceptions.
Option Explicit On

Imports Aldenor.Xml
Imports Aldenor.Data.Expressions
Imports Aldenor.Types

Public Class ImportScriptField

    Private mstrDestinationFieldName As String
    Private mstrSourceValueString As String
    Private mboolAutoCalcValue As Boolean
    Private mexprSourceValueExpression As SwExpressionNode
    Private mswvSourceValueConstant As SwVariant
    Private mswvDestinationValue As SwVariant
    Private mboolIsKeyField As Boolean
    Private mqlProperty As QLibProperty

    Public Property DestinationFieldName() As String
        Get
            Return mstrDestinationFieldName
        End Get
        Set(ByVal value As String)
            mstrDestinationFieldName = value
        End Set
    End Property

    Public Property SourceValueString() As String
        Get
            Return mstrSourceValueString
        End Get
        Set(ByVal value As String)
            mstrSourceValueString = value
        End Set
    End Property

    Public Property SourceValueExpression() As SwExpressionNode
        Get
            Return mexprSourceValueExpression
        End Get
        Set(ByVal value As SwExpressionNode)
            mexprSourceValueExpression = value
        End Set
    End Property

    Public Property SourceValueConstant() As SwVariant
        Get
            Return mswvSourceValueConstant
        End Get
        Set(ByVal value As SwVariant)
            mswvSourceValueConstant = value
        End Set
    End Property

    Public Property DestinationValue() As SwVariant
        Get
            Return mswvDestinationValue
        End Get
        Set(ByVal value As SwVariant)
            mswvDestinationValue = value
        End Set
    End Property

    Public Property AutoCalcValue() As Boolean
        Get
            Return mboolAutoCalcValue
        End Get
        Set(ByVal value As Boolean)
            mboolAutoCalcValue = value
        End Set
    End Property

    Public Property IsKeyField() As Boolean
        Get
            Return mboolIsKeyField
        End Get
        Set(ByVal value As Boolean)
            mboolIsKeyField = value
        End Set
    End Property

    Public Property QLibProperty() As QLibProperty
        Get
            Return mqlProperty
        End Get
        Set(ByVal value As QLibProperty)
            mqlProperty = value
        End Set
    End Property

    ''' <summary>
    ''' A new object is returned even when parsing fails, so callers must test strError. It is
    ''' non-empty only when the value failed to parse, and ImportScriptFieldCollection.ParseXml
    ''' checks it before adding the field.
    ''' </summary>
    Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As ImportScriptField

        Dim objReturn As New ImportScriptField
        Dim exprOutput As SwExpressionNode

        objReturn.DestinationFieldName = SwXml.GetAttributeValue(xmlParent, "name", "")
        objReturn.SourceValueString = SwXml.GetAttributeValue(xmlParent, "value", "")
        objReturn.AutoCalcValue = SwXml.GetAttributeBoolean(xmlParent, "autocalcvalue", False)

        ' Parse may write into strError, but both branches below overwrite it, so the caller only
        ' ever sees this method's own message or an empty string.
        exprOutput = SwExpression.Parse(objReturn.SourceValueString, strError)

        ' An error node carries its message in NodeValue.ValString. The expression is dropped
        ' here, so SourceValueExpression stays Nothing for a field whose value failed to parse.
        If exprOutput.NodeType = SwExpressionNodeType.ErrorNode Then
            strError = "Unable to parse expression '" & objReturn.SourceValueString & "' for field '" & objReturn.DestinationFieldName & "': " & exprOutput.NodeValue.ValString
            exprOutput = Nothing
        Else
            ' An empty node is treated as no expression, which also leaves SourceValueExpression
            ' as Nothing.
            If exprOutput.NodeType = SwExpressionNodeType.EmptyNode Then
                exprOutput = Nothing
            End If

            If Not (exprOutput Is Nothing) Then
                objReturn.SourceValueExpression = exprOutput
                ' For a constant, both SourceValueExpression and SourceValueConstant are set, and
                ' they hold the same node's value.
                If exprOutput.NodeType = SwExpressionNodeType.ConstantNode Then
                    objReturn.SourceValueConstant = exprOutput.NodeValue
                End If
            End If

            ' Clears any message Parse left behind, so a successful parse reports success.
            strError = ""
        End If

        Return objReturn

    End Function

End Class
