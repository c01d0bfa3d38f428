' Builds and edits XML `<node>` elements. Each carries name, class, module and release attributes
' and a `<properties>` child holding position, size, description, formatting, alarm and link
' settings. CreateNode assembles a fresh node in one pass using the Append helpers, which always
' add new children. The Set helpers find or create the child they write, so they can be applied
' repeatedly to an existing node. Names are checked against, or coerced to, letters, digits and
' underscores starting with a letter, and a node's slash-separated path is rebuilt from its
' enclosing `<node>` ancestors.
Imports Aldenor
Imports Aldenor.Xml
Imports Aldenor.Types

Namespace Node.Devices.Niagara
Partial Public Class VeltaLiaNiagaraXmlFile
	Partial Public Class Node
        ''' <summary>
        ''' Validates a name and puts the first failure into strMessage. The character scan runs
        ''' before the first-letter test, so "a-b" reports "Invalid character '-'", while "_ab" and
        ''' "1ab" pass the scan and then fail with the start-with-letter message.
        ''' Char.IsLetterOrDigit accepts any Unicode letter or digit, not only ASCII.
        ''' </summary>
        Public Shared Function IsValidNodeName(ByVal strNodeName As String, ByRef strMessage As String) As Boolean
            ' Empty input is rejected here, before Chars(0) is read further down, where it would
            ' throw.
            If strNodeName.Length = 0 Then
                strMessage = "The name is empty"
                Return False
            End If

            ' Only letters, digits and underscores '_' are allowed
            Dim arrCharacters() As Char = strNodeName.ToCharArray
            Dim intI As Integer
            For intI = 0 To arrCharacters.Length - 1
                Dim chr As Char = arrCharacters(intI)
                If Not Char.IsLetterOrDigit(chr) AndAlso chr <> "_" Then
                    strMessage = "Invalid character '" & chr & "'"
                    Return False
                End If
            Next

            ' The first character must be a letter
            If Not Char.IsLetter(strNodeName.Chars(0)) Then
                strMessage = "The name must start with a letter"
                Return False
            End If

            ' Callers reading strMessage after a True result get an empty string rather than a
            ' leftover message.
            strMessage = String.Empty
            Return True
        End Function

        ''' <summary>
        ''' Turns any string into a name that passes the validation above. Every character that is
        ''' not a letter or digit becomes "_", so existing underscores stay. If the result does not
        ''' start with a letter, the prefix is prepended. Example: "3 Way" becomes "3_Way", whose
        ''' leading digit makes it "X_3_Way" with the default prefix. The output is never shorter
        ''' than the input.
        ''' </summary>
        Public Shared Function CleanNodeName(ByVal strNodeName As String, Optional ByVal strAddPrefixIfNeeded As String = "X_") As String
            ' Returning early keeps the Chars(0) read below from running on an empty result.
            If strNodeName = String.Empty Then Return String.Empty
            Dim strResult As String = String.Empty
            Dim arrCharacters() As Char = strNodeName.ToCharArray
            Dim intI As Integer
            For intI = 0 To arrCharacters.Length - 1
                Dim chr As Char = arrCharacters(intI)
                If Char.IsLetterOrDigit(chr) Then
                    strResult &= chr
                Else
                    strResult &= "_"
                End If
            Next

            ' The first character must be a letter
            Dim chrFirst As Char = strResult.Chars(0)
            ' The prefix is prepended as given, without being cleaned or checked itself.
            If Not Char.IsLetter(chrFirst) Then
                strResult = strAddPrefixIfNeeded & strResult
            End If

            Return strResult
        End Function

        ''' <summary>
        ''' A name counts as valid exactly when cleaning leaves it unchanged. For non-empty input
        ''' this matches the overload above, because the default "X_" prefix always lengthens a name
        ''' that starts with a non-letter. For an empty name both sides are empty, so this overload
        ''' returns True.
        ''' </summary>
        Public Shared Function IsValidNodeName(ByVal strNodeName As String) As Boolean
            Return (strNodeName = CleanNodeName(strNodeName))
        End Function

        ''' <summary>
        ''' Builds a node's path from its own name attribute and those of each enclosing
        ''' `&lt;node&gt;` element, walking upward until the parent is missing or has another
        ''' element name. Example: C inside B inside A, all `&lt;node&gt;` elements under some other
        ''' root, gives "/A/B/C". A node without a name attribute contributes an empty segment, as
        ''' in "/A//C".
        ''' </summary>
        Public Shared Function GetSwid(ByVal xmlNode As System.Xml.XmlElement) As String
            If xmlNode Is Nothing Then Return String.Empty
            Dim strSwid As String = "/" & SwXml.GetAttributeString(xmlNode, "name", "")
            Dim xmlParent As System.Xml.XmlElement = xmlNode.ParentNode
            While Not xmlParent Is Nothing AndAlso xmlParent.Name = "node"
                strSwid = "/" & SwXml.GetAttributeString(xmlParent, "name", "") & strSwid
                ' Advancing both variables together keeps xmlParent one level above the element
                ' whose name was just prefixed.
                xmlNode = xmlParent
                xmlParent = xmlNode.ParentNode
            End While
            Return strSwid
        End Function

        Public Shared Function GetName(ByVal xmlNode As System.Xml.XmlElement) As String
            If xmlNode Is Nothing Then Return String.Empty
            Return SwXml.GetAttributeString(xmlNode, "name", "")
        End Function

        Public Shared Function GetClass(ByVal xmlNode As System.Xml.XmlElement) As String
            If xmlNode Is Nothing Then Return String.Empty
            Return SwXml.GetAttributeString(xmlNode, "class", "")
        End Function

        ''' <summary>
        ''' Case-sensitive prefix test on the class attribute; a missing node or class yields an
        ''' empty string and so False.
        ''' </summary>
        Public Shared Function IsGxObject(ByVal xmlNode As System.Xml.XmlElement) As Boolean
            Return GetClass(xmlNode).StartsWith("tridium.gx.")
        End Function

        ''' <summary>
        ''' Appends a new `&lt;node&gt;` to xmlParent, sets its four attributes, and builds a fresh
        ''' `&lt;properties&gt;` child handed back through xmlProperties for further settings.
        ''' Position is always written. Description is written only when non-empty. Size is written
        ''' only when Width is above zero and, via AppendSizeElement, Height is too. The
        ''' `&lt;properties&gt;` children end up in the order position, description, size. xmlParent
        ''' must belong to a document, since its OwnerDocument creates every element.
        ''' </summary>
        Public Shared Function CreateNode(ByVal xmlParent As System.Xml.XmlElement, ByVal [params] As NodeParams, Optional ByRef xmlProperties As System.Xml.XmlElement = Nothing) As System.Xml.XmlElement
            Dim xmlDoc As System.Xml.XmlDocument = xmlParent.OwnerDocument
            Dim xmlNode As System.Xml.XmlElement = xmlDoc.CreateElement("node")
            xmlParent.AppendChild(xmlNode)

            SwXml.SetAttributeValue(xmlNode, "name", [params].NodeName, True)
            SwXml.SetAttributeValue(xmlNode, "class", [params].Class, True)
            SwXml.SetAttributeValue(xmlNode, "module", [params].Module, True)
            SwXml.SetAttributeValue(xmlNode, "release", [params].Release, True)

            xmlProperties = xmlDoc.CreateElement("properties")
            xmlNode.AppendChild(xmlProperties)

            ' The Append helper is used rather than SetPosition because `<properties>` was just
            ' created empty, so there is no `<position>` to reuse.
            AppendPositionElement(xmlProperties, [params].X, [params].Y)

            If [params].Description <> String.Empty Then
                SwXml.SetChildNodeText(xmlProperties, "description", [params].Description, True)
            End If

            If [params].Width > 0 Then
                AppendSizeElement(xmlProperties, [params].Width, [params].Height)
            End If
            Return xmlNode
        End Function

        ''' <summary>
        ''' Positional overload that packs its arguments into NodeParams and delegates to the
        ''' overload above.
        ''' </summary>
        Public Shared Function CreateNode(ByVal xmlParent As System.Xml.XmlElement, ByVal strNodeName As String, ByVal strClass As String, ByVal strModule As String, ByVal intX As Integer, ByVal intY As Integer, Optional ByVal strRelease As String = "", Optional ByRef xmlProperties As System.Xml.XmlElement = Nothing) As System.Xml.XmlElement
            Dim params As New NodeParams(strNodeName, strClass, intX, intY, strModule, strRelease)
            Return CreateNode(xmlParent, params, xmlProperties)
        End Function

        ''' <summary>
        ''' Returns the node's `&lt;properties&gt;` child, or a newly created empty one when none
        ''' exists.
        ''' </summary>
        Public Shared Function GetProperties(ByVal xmlNode As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim xmlProperties As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlNode, "properties", False)
            If xmlProperties Is Nothing Then
                xmlProperties = SwXml.CreateChildElementNode(xmlNode, "properties")
            End If
            Return xmlProperties
        End Function

        ''' <summary>
        ''' Reads `&lt;position&gt;`/`&lt;x&gt;` and `&lt;y&gt;` into the ByRef arguments. Returns
        ''' an empty string on success, or a message when `&lt;position&gt;` is missing; in that
        ''' case intX and intY keep the values the caller passed in. Each text is handed to
        ''' SwInteger.Parse with 0 as its second argument.
        ''' </summary>
        Public Shared Function GetPosition(ByVal xmlProperties As System.Xml.XmlElement, ByRef intX As Integer, ByRef intY As Integer) As String
            Dim xmlPosition As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlProperties, "position", False)
            If xmlPosition Is Nothing Then
                Return "Unable to find <position> node"
            End If
            intX = SwInteger.Parse(SwXml.GetChildNodeText(xmlPosition, "x", ""), 0, "")
            intY = SwInteger.Parse(SwXml.GetChildNodeText(xmlPosition, "y", ""), 0, "")
            Return String.Empty
        End Function

        ''' <summary>
        ''' Find-or-create counterpart to AppendPositionElement: repeated calls update one
        ''' `&lt;position&gt;` element instead of adding another.
        ''' </summary>
        Public Shared Sub SetPosition(ByVal xmlProperties As System.Xml.XmlElement, ByVal intX As Integer, ByVal intY As Integer)
            Dim xmlPosition As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlProperties, "position", False)
            If xmlPosition Is Nothing Then
                xmlPosition = SwXml.CreateChildElementNode(xmlProperties, "position")
            End If
            SwXml.SetChildNodeText(xmlPosition, "x", intX.ToString, True)
            SwXml.SetChildNodeText(xmlPosition, "y", intY.ToString, True)
        End Sub

        ''' <summary>
        ''' Unlike SetPosition, this takes the `&lt;node&gt;` element itself and locates or creates
        ''' its `&lt;properties&gt;` first, then reuses or creates `&lt;size&gt;`. No range check is
        ''' made here, unlike AppendSizeElement.
        ''' </summary>
        Public Shared Sub SetSize(ByVal xmlNode As System.Xml.XmlElement, ByVal intWidth As Integer, ByVal intHeight As Integer)
            Dim xmlProperties As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlNode, "properties", False)
            If xmlProperties Is Nothing Then
                xmlProperties = SwXml.CreateChildElementNode(xmlNode, "properties")
            End If
            Dim xmlSize As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlProperties, "size", False)
            If xmlSize Is Nothing Then
                xmlSize = SwXml.CreateChildElementNode(xmlProperties, "size")
            End If
            SwXml.SetChildNodeText(xmlSize, "width", intWidth.ToString, True)
            SwXml.SetChildNodeText(xmlSize, "height", intHeight.ToString, True)
        End Sub

        ''' <summary>
        ''' Always creates and appends a new `&lt;position&gt;` with x and y children, without
        ''' looking for an existing one, and returns it. It suits a `&lt;properties&gt;` element
        ''' that has no position yet.
        ''' </summary>
        Public Shared Function AppendPositionElement(ByVal xmlProperties As System.Xml.XmlElement, ByVal intX As Integer, ByVal intY As Integer) As System.Xml.XmlElement
            Dim xmlDoc As System.Xml.XmlDocument = xmlProperties.OwnerDocument
            Dim xmlPosition As System.Xml.XmlElement = xmlDoc.CreateElement("position")
            Dim xmlX As System.Xml.XmlElement = xmlDoc.CreateElement("x")
            xmlX.InnerText = intX.ToString
            xmlPosition.AppendChild(xmlX)
            Dim xmlY As System.Xml.XmlElement = xmlDoc.CreateElement("y")
            xmlY.InnerText = intY.ToString
            xmlPosition.AppendChild(xmlY)
            xmlProperties.AppendChild(xmlPosition)
            Return xmlPosition
        End Function

        Public Shared Function AppendSizeElement(ByVal xmlProperties As System.Xml.XmlElement, ByVal intWidth As Integer, ByVal intHeight As Integer) As System.Xml.XmlElement
            ' If either dimension is zero or negative, nothing is written and Nothing is returned,
            ' so a 100 by 0 request leaves no `<size>` at all.
            If intWidth <= 0 OrElse intHeight <= 0 Then Return Nothing
            Dim xmlDoc As System.Xml.XmlDocument = xmlProperties.OwnerDocument
            Dim xmlSize As System.Xml.XmlElement = xmlDoc.CreateElement("size")
            Dim xmlWidth As System.Xml.XmlElement = xmlDoc.CreateElement("width")
            xmlWidth.InnerText = intWidth.ToString
            xmlSize.AppendChild(xmlWidth)
            Dim xmlHeight As System.Xml.XmlElement = xmlDoc.CreateElement("height")
            xmlHeight.InnerText = intHeight.ToString
            xmlSize.AppendChild(xmlHeight)
            xmlProperties.AppendChild(xmlSize)
            Return xmlSize
        End Function

        ''' <summary>
        ''' Writes `&lt;decimalFormat&gt;`/`&lt;precision&gt;`, reusing an existing
        ''' `&lt;decimalFormat&gt;` element when present.
        ''' </summary>
        Public Shared Sub SetDecimalFormatPrecision(ByVal xmlProperties As System.Xml.XmlElement, ByVal intPrecision As Integer)
            Dim xmlDecimalFormat As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlProperties, "decimalFormat", False)
            If xmlDecimalFormat Is Nothing Then
                xmlDecimalFormat = SwXml.CreateChildElementNode(xmlProperties, "decimalFormat")
            End If
            SwXml.SetChildNodeText(xmlDecimalFormat, "precision", intPrecision.ToString, True)
        End Sub

        Public Shared Sub SetUnits(ByVal xmlProperties As System.Xml.XmlElement, ByVal strNiagaraEngUnitsEnum As String)
            ' An empty units string leaves any existing `<units>` element as it is rather than
            ' blanking it.
            If strNiagaraEngUnitsEnum = String.Empty Then Return
            SwXml.SetChildNodeText(xmlProperties, "units", strNiagaraEngUnitsEnum, True)
        End Sub

        ''' <summary>
        ''' Both labels go under a single `&lt;activeInactiveText&gt;` element, reused if already
        ''' present.
        ''' </summary>
        Public Shared Sub SetActiveInactiveText(ByVal xmlProperties As System.Xml.XmlElement, ByVal strActiveText As String, ByVal strInactiveText As String)
            Dim xmlActiveInactiveText As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlProperties, "activeInactiveText", False)
            If xmlActiveInactiveText Is Nothing Then
                xmlActiveInactiveText = SwXml.CreateChildElementNode(xmlProperties, "activeInactiveText")
            End If
            SwXml.SetChildNodeText(xmlActiveInactiveText, "active", strActiveText, True)
            SwXml.SetChildNodeText(xmlActiveInactiveText, "inactive", strInactiveText, True)
        End Sub

        ''' <summary>
        ''' Flattens the list into two parallel comma-separated strings under `&lt;stateText&gt;`:
        ''' integer values and their display tags, in list order. Commas inside a tag become periods
        ''' so the two lists stay aligned. Example: entries (0,"Off"), (10,"Low, fan"), (30,"High")
        ''' give values "0,10,30" and tags "Off,Low. fan,High". An empty list writes both as empty
        ''' strings.
        ''' </summary>
        Public Shared Sub SetMultistateValues(ByVal xmlProperties As System.Xml.XmlElement, ByVal listValues As SwMultistateValueList)
            Dim xmlStateText As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlProperties, "stateText", False)
            If xmlStateText Is Nothing Then
                xmlStateText = SwXml.CreateChildElementNode(xmlProperties, "stateText")
            End If

            ' values="0,10,30" tags="Off,Low,High" default="-1"/>

            Dim strValues As String = String.Empty
            Dim strTags As String = String.Empty
            Dim strDefault As String = "Error"
            For Each e As Types.VeltaLiaMultistateValueEntry In listValues
                ' The separator is added before every entry except the first, so neither string
                ' gets a leading or trailing comma.
                If strValues <> String.Empty Then strValues &= ","
                ' The integer goes to text and back through SwInteger.Parse, with 0 as its second
                ' argument, before being appended.
                strValues &= SwInteger.Parse(e.IntegerValue.ToString, 0, "").ToString
                If strTags <> String.Empty Then strTags &= ","
                strTags &= e.DisplayValue.Replace(",", ".")
            Next
            SwXml.SetChildNodeText(xmlStateText, "values", strValues, True)
            SwXml.SetChildNodeText(xmlStateText, "tags", strTags, True)
            ' The default is written only when its display text is non-empty, and unlike the tags
            ' it keeps any commas.
            If listValues.DefaultEntry.DisplayValue <> String.Empty Then
                SwXml.SetChildNodeText(xmlStateText, "default", listValues.DefaultEntry.DisplayValue, True)
            End If
        End Sub

        Public Shared Sub SetDefaultInput(ByVal xmlProperties As System.Xml.XmlElement, ByVal strValue As String)
            SwXml.SetChildNodeText(xmlProperties, "defaultInput", strValue, True)
        End Sub

        Public Shared Function AppendColorElement(ByVal xmlProperties As System.Xml.XmlElement, ByVal strElementName As String, ByVal color As System.Drawing.Color) As System.Xml.XmlElement
            ' Color.Empty writes nothing and returns Nothing. Color equality also compares name
            ' and known-color state, so a transparent black from Color.FromArgb does not count as
            ' empty.
            If color = System.Drawing.Color.Empty Then Return Nothing
            Dim xmlColor As System.Xml.XmlElement = SwXml.CreateChildElementNode(xmlProperties, strElementName)
            Dim xmlRgb As System.Xml.XmlElement = SwXml.CreateChildElementNode(xmlColor, "rgb")
            ' The radix attribute of 16 marks the rgb text as hexadecimal.
            SwXml.SetAttributeValue(xmlRgb, "radix", "16", True)
            xmlRgb.InnerText = SwColor.ToRgbHexString(color)
            Return xmlColor
        End Function

        Public Shared Function AppendFontElement(ByVal xmlProperties As System.Xml.XmlElement, ByVal strFontName As String, ByVal dblFontSize As Double, ByVal boolFontBold As Boolean, ByVal boolFontItalic As Boolean) As System.Xml.XmlElement
            Dim xmlFont As System.Xml.XmlElement = SwXml.CreateChildElementNode(xmlProperties, "font")
            SwXml.CreateChildElementNode(xmlFont, "name").InnerText = strFontName
            ' Style is a bit sum: bold adds 1 and italic adds 2, so bold italic is 3 and plain is
            ' 0.
            Dim intStyle As Integer = (SwInteger.IIf(boolFontBold, 1, 0) + SwInteger.IIf(boolFontItalic, 2, 0))
            SwXml.CreateChildElementNode(xmlFont, "style").InnerText = intStyle.ToString
            ' The default Double.ToString is used, so the decimal separator follows the current
            ' culture.
            SwXml.CreateChildElementNode(xmlFont, "size").InnerText = dblFontSize.ToString
            Return xmlFont
        End Function

        ''' <summary>
        ''' The destination's path is prefixed with "/db", so a node at "/A/B" yields the URL
        ''' "/db/A/B".
        ''' </summary>
        Public Shared Sub AppendHyperlinkOnClickElement(ByVal xmlProperties As System.Xml.XmlElement, ByVal xmlUrlDest As System.Xml.XmlElement)
            Dim strUrl As String = "/db" & GetSwid(xmlUrlDest)
            AppendHyperlinkOnClickElement(xmlProperties, strUrl)
        End Sub

        ''' <summary>
        ''' Sets `&lt;hyperlinkOnClick&gt;` to the literal "url", then adds a `&lt;hyperlinkUrl&gt;`
        ''' element whose `&lt;url&gt;` child holds the target.
        ''' </summary>
        Public Shared Sub AppendHyperlinkOnClickElement(ByVal xmlProperties As System.Xml.XmlElement, ByVal strUrl As String)
            SwXml.SetChildNodeText(xmlProperties, "hyperlinkOnClick", "url", True)
            Dim xmlHyperlinkUrl As System.Xml.XmlElement = SwXml.CreateChildElementNode(xmlProperties, "hyperlinkUrl")
            SwXml.SetChildNodeText(xmlHyperlinkUrl, "url", strUrl, True)
        End Sub

        ''' <summary>
        ''' Writes the alarm text, three event flags under `&lt;eventEnable&gt;`, the notification
        ''' class and the alarm-value flag. The defaults enable toOffnormal and toNormal, leave
        ''' toFault off and use class 0.
        ''' </summary>
        Public Shared Sub SetAlarmProperties(ByVal xmlProperties As System.Xml.XmlElement, ByVal strAlarmText As String, Optional ByVal boolEventToOffnormal As Boolean = True, Optional ByVal boolEventToFault As Boolean = False, Optional ByVal boolEventToNormal As Boolean = True, Optional ByVal boolAlarmValueEnabled As Boolean = True, Optional ByVal intNotificationClass As Integer = 0)
            SwXml.SetChildNodeText(xmlProperties, "alarmText", strAlarmText, True)
            Dim xmlEventEnable As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlProperties, "eventEnable", True)
            ' Boolean.ToString yields "True" or "False", so ToLower makes the stored text "true"
            ' or "false".
            SwXml.SetChildNodeText(xmlEventEnable, "toOffnormal", boolEventToOffnormal.ToString.ToLower, True)
            SwXml.SetChildNodeText(xmlEventEnable, "toFault", boolEventToFault.ToString.ToLower, True)
            SwXml.SetChildNodeText(xmlEventEnable, "toNormal", boolEventToNormal.ToString.ToLower, True)
            SwXml.SetChildNodeText(xmlProperties, "notificationClass", intNotificationClass.ToString, True)
            SwXml.SetChildNodeText(xmlProperties, "alarmValueEnabled", boolAlarmValueEnabled.ToString.ToLower, True)
        End Sub

        ''' <summary>
        ''' Maps a class string to a fixed integer by exact, case-sensitive comparison; DAILY and
        ''' DAILY2 share one branch. boolFound is set first and cleared only when no branch matches.
        ''' The fallback is 64, which several listed classes also return, so only boolFound tells a
        ''' known class from an unknown one.
        ''' </summary>
        Public Shared Function NodeHeight(ByVal xmlNode As System.Xml.XmlElement, ByRef boolFound As Boolean) As Integer
            boolFound = True
            Dim strClass As String = Node.GetClass(xmlNode)
            If strClass = "tridium.control.AnalogInputNode" Then
                Return 48
            ElseIf strClass = "tridium.control.BinaryInputNode" Then
                Return 48
            ElseIf strClass = "tridium.control.AnalogOutputNode" Then
                Return 64
            ElseIf strClass = "tridium.control.BinaryOutputNode" Then
                Return 64
            ElseIf strClass = "tridiumx.ibsAsd.groupControl.sgrp2.IbsAsdSGRP2" Then
                Return 64
            ElseIf strClass = "tridiumx.aldenor.gcm.ALARM" Then
                Return 112
            ElseIf strClass = "tridiumx.aldenor.gcm.AO" Then
                Return 160
            ElseIf strClass = "tridiumx.aldenor.gcm.APT" Then
                Return 80
            ElseIf strClass = "tridiumx.aldenor.gcm.BTUH" Then
                Return 96
            ElseIf strClass = "tridiumx.aldenor.gcm.CALEN" Then
                Return 96
            ElseIf strClass = "tridiumx.aldenor.gcm.COS" Then
                Return 112
            ElseIf strClass = "tridiumx.aldenor.gcm.DAILY" OrElse strClass = "tridiumx.aldenor.gcm.DAILY2" Then
                Return 96
            ElseIf strClass = "tridiumx.aldenor.gcm.DCC" Then
                Return 112
            ElseIf strClass = "tridiumx.aldenor.gcm.DEGDA" Then
                Return 176
            ElseIf strClass = "tridiumx.aldenor.gcm.DELAY" Then
                Return 80
            ElseIf strClass = "tridiumx.aldenor.gcm.DO" Then
                Return 192
            ElseIf strClass = "tridiumx.aldenor.gcm.DPT" Then
                Return 80
            ElseIf strClass = "tridiumx.aldenor.gcm.EDL" Then
                Return 352
            ElseIf strClass = "tridiumx.aldenor.gcm.ENTHL" Then
                Return 128
            ElseIf strClass = "tridiumx.aldenor.gcm.FLOW" Then
                Return 112
            ElseIf strClass = "tridiumx.aldenor.gcm.HILO" Then
                Return 160
            ElseIf strClass = "tridiumx.aldenor.gcm.HOLI" Then
                Return 80
            ElseIf strClass = "tridiumx.aldenor.gcm.LIMIT" Then
                Return 80
            ElseIf strClass = "tridiumx.aldenor.gcm.LOGIC" Then
                Return 160
            ElseIf strClass = "tridiumx.aldenor.gcm.LOOP" Then
                Return 224
            ElseIf strClass = "tridiumx.aldenor.gcm.MATH" Then
                Return 64
            ElseIf strClass = "tridiumx.aldenor.gcm.MTR" Then
                Return 160
            ElseIf strClass = "tridiumx.aldenor.gcm.OSSX" Then
                Return 256
            ElseIf strClass = "tridiumx.aldenor.gcm.POLL" Then
                Return 80
            ElseIf strClass = "tridiumx.aldenor.gcm.PWM" Then
                Return 96
            ElseIf strClass = "tridiumx.aldenor.gcm.RAMP" Then
                Return 80
            ElseIf strClass = "tridiumx.aldenor.gcm.RESET" Then
                Return 64
            ElseIf strClass = "tridiumx.aldenor.gcm.RLCM" Then
                Return 96
            ElseIf strClass = "tridiumx.aldenor.gcm.RNET" Then
                Return 96
            ElseIf strClass = "tridiumx.aldenor.gcm.SLECT" Then
                Return 112
            ElseIf strClass = "tridiumx.aldenor.gcm.TOTAL" Then
                Return 176
            ElseIf strClass = "tridiumx.aldenor.gcm.TREND" Then
                Return 224
            ElseIf strClass = "tridiumx.aldenor.gcm.TSTAT" Then
                Return 144
            ElseIf strClass = "tridiumx.aldenor.gcm.SEQ" Then
                Return 272
            ElseIf strClass = "tridiumx.aldenor.gcm.WEEK" Then
                Return 112
            End If
            boolFound = False
            Return 64
        End Function

        ''' <summary>
        ''' For each listed name, finds the child of xmlParent whose name attribute matches and
        ''' shifts its position by the offsets; names without a match are skipped. Example: a child
        ''' at (100, 40) moved by (16, -8) ends at (116, 32). GetProperties and SetPosition create
        ''' `&lt;properties&gt;` and `&lt;position&gt;` on a child that lacks them.
        ''' </summary>
        Public Shared Sub MoveChildNodes(ByVal xmlParent As System.Xml.XmlElement, ByVal strChildNodeNames() As String, ByVal intXOffset As Integer, ByVal intYOffset As Integer)
            For Each strChildNodeName As String In strChildNodeNames
                Dim xmlChildNode As System.Xml.XmlElement = SwXml.FindChildElementByAttributeValue(xmlParent, "name", strChildNodeName)
                If Not xmlChildNode Is Nothing Then
                    Dim xmlProperties As System.Xml.XmlElement = GetProperties(xmlChildNode)
                    Dim intX, intY As Integer
                    GetPosition(xmlProperties, intX, intY)
                    SetPosition(xmlProperties, intX + intXOffset, intY + intYOffset)
                End If
            Next
        End Sub
    End Class
End Class
End Namespace
