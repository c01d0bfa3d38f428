Imports System.Xml
Imports Aldenor.Xml

''' <summary>
''' One name/value pair, written as name=value text or as an element with name and value attributes.
''' </summary>
Public Class SwParameter

#Region " ctors "
    Public Sub New()

    End Sub

    Public Sub New(
        ByVal strParameterName As String,
        ByVal strParameterValue As String)

        ParameterName = strParameterName
        ParameterValue = strParameterValue

    End Sub

#End Region

#Region " Properties "

    Private mstrParameterName As String
    Public Property ParameterName() As String
        Get
            Return mstrParameterName
        End Get
        Set(ByVal Value As String)
            mstrParameterName = Value
        End Set
    End Property

    Private mstrParameterValue As String
    Public Property ParameterValue() As String
        Get
            Return mstrParameterValue
        End Get
        Set(ByVal Value As String)
            mstrParameterValue = Value
        End Set
    End Property

#End Region

#Region " public Methods "

    Public Overrides Function ToString() As String

        ' Nothing is escaped. Use ToStringEncoded when the value may contain "=" or ";".
        Return ParameterName & "=" & ParameterValue

    End Function

    Public Function ToStringEncoded() As String

        ' Only the value is encoded, and FromString with boolDecodeValue reverses it. "a=b;c"
        ' becomes "a{eq}b{sc}c". A value already holding "{eq}" decodes to "=".
        Return ParameterName & "=" & _
               If(ParameterValue, "").Replace("=", "{eq}"). _
                                Replace(";", "{sc}")

    End Function

    Public Shared Function ParseXml(ByVal xmlParent As XmlElement,
                                    ByRef strError As String) As SwParameter

        Dim swParm As SwParameter

        swParm = New SwParameter

        swParm.ParameterName = SwXml.GetAttributeValue(xmlParent, "name", "")
        swParm.ParameterValue = SwXml.GetAttributeValue(xmlParent, "value", "")

        Return swParm

    End Function

    Public Function ToXml(ByVal xmlDoc As XmlDocument,
                        ByVal strParameterNodeName As String) As XmlElement

        Dim node As XmlElement
        ' The element is created in xmlDoc but not appended. The caller inserts it.
        node = xmlDoc.CreateElement(strParameterNodeName)

        SwXml.SetAttributeValue(node, "name", mstrParameterName, True)
        SwXml.SetAttributeValue(node, "value", mstrParameterValue, True)

        Return node

    End Function

    Public Shared Function FromString(ByVal strParameterPair As String,
                                        Optional ByVal strSubSeparator As String = "=",
                                        Optional ByVal boolDecodeValue As Boolean = False) As SwParameter

        Dim strValue As String
        Dim intSubSep As Integer
        Dim strReplacementChar As String
        Dim swParm As SwParameter

        swParm = New SwParameter
        ' Setting the replacement character to an empty string indicates it
        ' does not exist, and therefore no "==" pair
        ' should be converted to a single sub separator character.
        strReplacementChar = String.Empty
        ' The escape is always the two characters "==", whatever strSubSeparator is, and each one
        ' is restored as strSubSeparator.
        If strParameterPair.Contains("==") = True Then
            ' A "==" pair should be replaced by a single sub separator char.
            ' Therefore, parse that value first as a parameter,
            ' so they do not confuse the processing of sub separators,
            ' and are automatically unescaped from the pair to a
            ' single occurrence of the sub separator character within the value.

            ' find an unused character to use for 'saving' '=' chars
            strReplacementChar = Chr(169)  ' an odd character to use as the replacement char for now.
            strParameterPair = strParameterPair.Replace("==", strReplacementChar)
        End If

        ' InStr is 1-based and returns 0 when not found. "k = x==y" gives name "k" and value
        ' "x=y".
        intSubSep = InStr(strParameterPair, strSubSeparator)

        If (intSubSep = 0) Then
            ' With no separator, the whole text is the name, untrimmed, and the value is empty.
            swParm.ParameterName = strParameterPair
            swParm.ParameterValue = ""

        Else
            swParm.ParameterName = Trim(Left(strParameterPair, intSubSep - 1))
            swParm.ParameterValue = Trim(Mid(strParameterPair, intSubSep + 1))

        End If

        If Not strReplacementChar = String.Empty Then
            'replace the replacement char with the sub separator char
            swParm.ParameterName = swParm.ParameterName.Replace(strReplacementChar, strSubSeparator)
            swParm.ParameterValue = swParm.ParameterValue.Replace(strReplacementChar, strSubSeparator)
        End If


        ' Runs after the "==" restore, so an escaped "{eq}" in the text is still decoded.
        If boolDecodeValue Then
            ' Decode {eq} back to "=" and {sc} back to ";".
            swParm.ParameterValue = swParm.ParameterValue.Replace("{eq}", "=").Replace("{sc}", ";")
        End If

        Return swParm

    End Function

#End Region

#Region " private and Protected Methods "

#End Region

End Class
