' Wraps the System.Xml DOM with shared helpers that load and save documents, read and write
' attributes and child-element text with fallbacks to defaults, search direct children or whole
' subtrees by name and attribute, and write attribute text to writers or strings. Most readers
' accept a Nothing element and return the caller's default, while the writers expect a real
' element. The typed getters and setters share FindChildElementByName, which matches either the
' local or the qualified name, so reading and writing a child tag resolve the same element.
' Reflection routines copy public properties and fields, or DataRow columns, to and from child
' elements and convert text back through ConvertStringToType. The nested XmlProperties class
' resolves dotted paths into elements and builds colours and fonts from them.
Imports Aldenor.Types

Namespace Aldenor.Xml
''' <summary>
''' All members are Shared and the class declares no fields, so calls share no state and no instance
''' is ever needed.
''' </summary>
Public Class SwXml

    ''' <summary>
    ''' This is a wrapper function that adds error handling to the standard .Load() method
    ''' of the XmlDocument object.  While the .Load() method does return false if it cannot
    ''' load the file, it does not state WHY it could not load it, which is important when load
    ''' failures occur because the XML is not properly formed.  This function makes sure the
    ''' file exists prior to talking Microsoft's method to load it, then traps any errors that
    ''' occur and returns the error message.
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="strError"></param>
    ''' <returns></returns>
    Public Shared Function Load(strFileName As String, ByRef strError As String) As System.Xml.XmlDocument
        ' Testing for the file first reports a missing file separately from a malformed one.
        ' strError is set only on failure; on success the caller's previous value is left as it
        ' was, so test the returned document for Nothing rather than testing strError.
        If Not IO.SwFile.FileExists(strFileName) Then
            strError = "File '" & strFileName & "' could not be found"
            Return Nothing
        End If
        Dim xmlDoc As New System.Xml.XmlDocument
        Try
            xmlDoc.Load(strFileName)
        Catch ex As Exception
            ' Any exception from the parser, including an XmlException for malformed markup,
            ' becomes a message that names the file. The partly filled document is discarded by
            ' returning Nothing.
            strError = String.Format("Unable to load file '{0}': {1}", strFileName, ex.Message)
            Return Nothing
        End Try
        Return xmlDoc
    End Function

    ''' <summary>
    ''' Reads from the stream as positioned by the caller and skips the existence check. The error
    ''' text is the bare exception message with no name, because a stream has none. As with the file
    ''' overload, strError is left alone when loading succeeds.
    ''' </summary>
    Public Shared Function Load(stream As System.IO.Stream, ByRef strError As String) As System.Xml.XmlDocument
        Dim xmlDoc As New System.Xml.XmlDocument
        Try
            xmlDoc.Load(stream)
        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        End Try
        Return xmlDoc
    End Function

    ''' <summary>
    ''' strXml must hold the markup itself, not a path, because LoadXml parses it directly. An empty
    ''' string has no root element, so it raises an XmlException; that is reported through strError
    ''' and Nothing is returned.
    ''' </summary>
    Public Shared Function LoadFromString(strXml As String, ByRef strError As String) As System.Xml.XmlDocument
        Dim xmlDoc As New System.Xml.XmlDocument
        Try
            xmlDoc.LoadXml(strXml)
        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        End Try
        Return xmlDoc
    End Function

    ''' <summary>
    ''' Failure is reported as text instead of an exception. An empty return means the document was
    ''' written; anything else is the exception message. An existing file at strFileName is
    ''' overwritten.
    ''' </summary>
    Public Shared Function Save(xmlDoc As System.Xml.XmlDocument, strFileName As String) As String
        Try
            xmlDoc.Save(strFileName)
        Catch ex As Exception
            Return ex.Message
        End Try
        Return String.Empty
    End Function


    ''' <summary>
    ''' HasAttribute is tested first because GetAttribute alone returns "" both for an absent
    ''' attribute and for one set to "". Example: with strDefault "x", &lt;a b=""/&gt; gives "" but
    ''' &lt;a/&gt; gives "x".
    ''' </summary>
    Public Shared Function GetAttributeString(xmlNode As System.Xml.XmlElement, strAttrName As String, Optional strDefault As String = "") As String
        ' 05-18-06 - Added code to check xmlNode to make sure it is not null, as this can
        '            happen quite easily when accessing .ParentNode from a document element
        '            that has no parent
        If xmlNode Is Nothing Then Return strDefault
        If xmlNode.HasAttribute(strAttrName) Then
            Return xmlNode.GetAttribute(strAttrName)
        Else
            Return strDefault
        End If
    End Function

    ''' <summary>
    ''' An alias for GetAttributeString()
    ''' </summary>
    ''' <param name="xmlNode"></param>
    ''' <param name="strAttrName"></param>
    ''' <param name="strDefault"></param>
    ''' <returns></returns>
    Public Shared Function GetAttributeValue(xmlNode As System.Xml.XmlElement, strAttrName As String, Optional strDefault As String = "") As String
        ' Returns exactly what GetAttributeString returns for every input; the Nothing test here
        ' just returns before the delegated call would do the same.
        If xmlNode Is Nothing Then Return strDefault
        Return GetAttributeString(xmlNode, strAttrName, strDefault)
    End Function

    ''' <summary>
    ''' Only the lowercase forms "no", "false", "" and "0" read as False, and every other present
    ''' value reads as True. So "No" gives False after ToLower, but "off", "n" or "2" give True. An
    ''' absent attribute returns boolDefault, while a present empty one returns False.
    ''' </summary>
    Public Shared Function GetAttributeBoolean(xmlNode As System.Xml.XmlElement, strAttrName As String, Optional boolDefault As Boolean = False) As Boolean
        If xmlNode Is Nothing Then Return boolDefault
        If Not xmlNode.HasAttribute(strAttrName) Then Return boolDefault
        Dim strValue As String = xmlNode.GetAttribute(strAttrName).ToLower
        Select Case strValue
            Case "no", "false", "", "0"
                Return False
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' No HasAttribute test is needed here: GetAttribute returns "" for a missing attribute,
    ''' IsNumeric("") is False, and the default comes back. Example: "12" gives 12, "abc" gives
    ''' intDefault, and "99999999999" passes IsNumeric but overflows CInt, so the Catch returns
    ''' intDefault.
    ''' </summary>
    Public Shared Function GetAttributeInteger(xmlNode As System.Xml.XmlElement, strAttrName As String, Optional intDefault As Integer = 0, Optional ByVal boolParseUsingEnUs As Boolean = False) As Integer
        If xmlNode Is Nothing Then Return intDefault
        Dim strValue As String = xmlNode.GetAttribute(strAttrName).ToLower

        ' With boolParseUsingEnUs set, the text and default go to SwInteger.ParseEnUs and the
        ' current-culture steps below are skipped entirely.
        If boolParseUsingEnUs Then
            Return SwInteger.ParseEnUs(strValue, intDefault, "")
        End If

        ' IsNumeric and CInt follow the current culture, and CInt rounds a fraction to the nearest
        ' even integer. Under a culture with "." as the decimal separator, "12.5" gives 12, "13.5"
        ' gives 14 and "1e3" gives 1000.
        If IsNumeric(strValue) Then
            Try
                Return CInt(strValue)
            Catch
                Return intDefault
            End Try
        Else
            Return intDefault
        End If
    End Function

    ''' <summary>
    ''' Uses the same steps as GetAttributeInteger but converts with CLng, so a value such as
    ''' "5000000000" is returned instead of falling back. The default parameter is declared Integer
    ''' and is widened to Long on return.
    ''' </summary>
    Public Shared Function GetAttributeLong(xmlNode As System.Xml.XmlElement, strAttrName As String, Optional lngDefault As Integer = 0, Optional ByVal boolParseUsingEnUs As Boolean = False) As Long
        If xmlNode Is Nothing Then Return lngDefault
        Dim strValue As String = xmlNode.GetAttribute(strAttrName).ToLower

        ' The en-US path hands the raw text and default to SwLong.ParseEnUs and returns its result
        ' unchanged.
        If boolParseUsingEnUs Then
            Return SwLong.ParseEnUs(strValue, lngDefault, "")
        End If

        If IsNumeric(strValue) Then
            Try
                Return CLng(strValue)
            Catch
                Return lngDefault
            End Try
        Else
            Return lngDefault
        End If
    End Function

    ''' <summary>
    ''' Unlike the numeric readers, the text is not lowercased here. A missing attribute yields "",
    ''' which SwEnum.Parse receives together with intDefault and False.
    ''' </summary>
    Public Shared Function GetAttributeEnum(Of T As {Structure, IConvertible})(xmlNode As System.Xml.XmlElement, strAttrName As String, intDefault As T) As T
        If xmlNode Is Nothing Then Return intDefault
        Dim strValue As String = xmlNode.GetAttribute(strAttrName)
        Return SwEnum.Parse(Of T)(strValue, intDefault, False)
    End Function

    ''' <summary>
    ''' typeEnum must be an Enum type, because [Enum].Parse is called with it. Names match
    ''' case-sensitively, since no ignoreCase flag is passed. Numeric text is also accepted: "2"
    ''' gives 2 whether or not the enum defines that value. An empty attribute returns intDefault
    ''' before Parse is tried.
    ''' </summary>
    Public Shared Function GetAttributeIntegerFromEnum(xmlNode As System.Xml.XmlElement, strAttrName As String, typeEnum As Type, Optional intDefault As Integer = 0) As Integer
        If xmlNode Is Nothing Then Return intDefault
        Dim strValue As String = xmlNode.GetAttribute(strAttrName)
        If strValue = String.Empty Then Return intDefault
        Try
            Return CInt([Enum].Parse(typeEnum, strValue))
        Catch
            ' Reached when Parse throws, for example on an unknown name. The text is then retried
            ' as a plain number: "3.7" passes IsNumeric and CInt rounds it to 4, while "Purple"
            ' falls back to intDefault.
            Dim intValue As Integer
            If IsNumeric(strValue) Then
                Try
                    intValue = CInt(strValue)
                Catch
                    intValue = intDefault
                End Try
            Else
                intValue = intDefault
            End If
            Return intValue
        End Try
    End Function

    Public Shared Function GetAttributeDouble(xmlNode As System.Xml.XmlElement, strAttrName As String, Optional dblDefault As Double = 0, Optional ByVal boolParseUsingEnUs As Boolean = False) As Double
        If xmlNode Is Nothing Then Return dblDefault
        Dim strValue As String = xmlNode.GetAttribute(strAttrName).ToLower

        ' The en-US path calls SwDouble.Parse with True as its third argument. ConvertStringToType
        ' and the XPath readers call the same routine with False.
        If boolParseUsingEnUs Then
            Return SwDouble.Parse(strValue, dblDefault, True)
        End If

        ' A missing attribute gives "", which fails IsNumeric and returns dblDefault. Any
        ' exception from CDbl is caught and also returns dblDefault.
        If IsNumeric(strValue) Then
            Try
                Return CDbl(strValue)
            Catch
                Return dblDefault
            End Try
        Else
            Return dblDefault
        End If
    End Function

    ''' <summary>
    ''' The date text is lowercased and handed to SwDate.Parse with False. A result equal to
    ''' SwDate.EmptyDate() is treated as having no usable date, so dtDefault replaces it. A missing
    ''' attribute passes "" to the parser.
    ''' </summary>
    Public Shared Function GetAttributeDate(xmlNode As System.Xml.XmlElement, strAttrName As String, dtDefault As Date) As Date
        If xmlNode Is Nothing Then Return dtDefault

        Dim strValue As String = xmlNode.GetAttribute(strAttrName).ToLower
        Dim dt As Date = SwDate.Parse(strValue, False)
        If dt = SwDate.EmptyDate() Then dt = dtDefault

        Return dt
    End Function

    ''' <summary>
    ''' xmlNode must not be Nothing, because there is no guard like the one in the getters. Without
    ''' boolCreate an absent attribute is not added and False is returned, so by default the call
    ''' only updates attributes that already exist. True means the value was written.
    ''' </summary>
    Public Shared Function SetAttributeValue(xmlNode As System.Xml.XmlElement, strAttrName As String, strNewValue As String, Optional boolCreate As Boolean = False) As Boolean
        If xmlNode.HasAttribute(strAttrName) Then
            xmlNode.SetAttribute(strAttrName, strNewValue)
            Return True
        Else
            If boolCreate = True Then
                xmlNode.SetAttribute(strAttrName, strNewValue)
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Formats the number and then delegates to the string overload, so the creation rule and
    ''' return value are the same. With boolSaveUsingEnUs the digits are formatted with
    ''' SwGlobalization.USCulture instead of the current culture; this pairs with the
    ''' boolParseUsingEnUs option on the readers.
    ''' </summary>
    Public Shared Function SetAttributeValue(xmlNode As System.Xml.XmlElement, strAttrName As String, intNewValue As Integer, Optional boolCreate As Boolean = False, _
           Optional boolSaveUsingEnUs As Boolean = False) As Boolean
        Dim strNewValue As String = String.Empty

        If boolSaveUsingEnUs Then
            strNewValue = intNewValue.ToString(Global.Aldenor.Types.SwGlobalization.USCulture)
        Else
            strNewValue = intNewValue.ToString
        End If

        Return SetAttributeValue(xmlNode, strAttrName, strNewValue, boolCreate)
    End Function

    ''' <summary>
    ''' Follows the same flow as the Integer overload. Visual Basic picks this overload for Long
    ''' arguments, so a value such as 5000000000 is written in full.
    ''' </summary>
    Public Shared Function SetAttributeValue(xmlNode As System.Xml.XmlElement, strAttrName As String, lngNewValue As Long, Optional boolCreate As Boolean = False, _
           Optional boolSaveUsingEnUs As Boolean = False) As Boolean
        Dim strNewValue As String = String.Empty

        If boolSaveUsingEnUs Then
            strNewValue = lngNewValue.ToString(Global.Aldenor.Types.SwGlobalization.USCulture)
        Else
            strNewValue = lngNewValue.ToString
        End If

        Return SetAttributeValue(xmlNode, strAttrName, strNewValue, boolCreate)
    End Function


    ''' <summary>
    ''' Culture matters most for Double. Without boolSaveUsingEnUs the decimal separator follows the
    ''' current culture, so 1.5 is written as "1,5" under a comma culture. Read such values back
    ''' with GetAttributeDouble using the same flag.
    ''' </summary>
    Public Shared Function SetAttributeValue(xmlNode As System.Xml.XmlElement, strAttrName As String, dblNewValue As Double, Optional boolCreate As Boolean = False, _
           Optional boolSaveUsingEnUs As Boolean = False) As Boolean
        Dim strNewValue As String = String.Empty
        If boolSaveUsingEnUs Then
            strNewValue = dblNewValue.ToString(Global.Aldenor.Types.SwGlobalization.USCulture)
        Else
            strNewValue = dblNewValue.ToString
        End If

        Return SetAttributeValue(xmlNode, strAttrName, strNewValue, boolCreate)
    End Function

    ''' <summary>
    ''' Only direct children are searched, and the first match in document order wins. A child
    ''' matches when its LocalName or its qualified Name equals strTag exactly and case-sensitively.
    ''' So "item" finds both &lt;item&gt; and &lt;ns:item&gt;, while "ns:item" finds only the
    ''' latter. Text, comment and other non-element nodes are skipped.
    ''' </summary>
    Public Shared Function FindChildElementByName(xmlParent As System.Xml.XmlElement, strTag As String, Optional boolCreateIfNotFound As Boolean = False) As System.Xml.XmlElement
        If xmlParent Is Nothing Then Return Nothing

        ' 2006-02-27 - ALWAYS bust our balls trying to find the dog-gone "xmlns" attribute.
        '              Fine.  Now we'll look for the LocalName, too.
        For Each objNode As System.Xml.XmlNode In xmlParent
            If objNode.NodeType = System.Xml.XmlNodeType.Element Then
                If objNode.LocalName = strTag Or objNode.Name = strTag Then
                    Return objNode
                End If
            End If
        Next

        ' When nothing matches and boolCreateIfNotFound is set, a new child in no namespace is
        ' appended last and returned. That makes the result non-Nothing for any non-Nothing
        ' parent.
        If boolCreateIfNotFound Then
            Return CreateChildElementNode(xmlParent, strTag)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Results are in pre-order: a matching child is added before the matches found beneath it, and
    ''' its later siblings come after. Example: if P has children A and B named "x", and A holds A1
    ''' also named "x", the result is [A, A1, B]. Recursion descends into every element child,
    ''' whether it matched or not. A Nothing parent returns an empty list rather than Nothing.
    ''' </summary>
    Public Shared Function FindChildElementsByName(xmlParent As System.Xml.XmlElement, strTag As String, Optional boolRecurse As Boolean = False) As List(Of System.Xml.XmlElement)
        Dim alElements As New List(Of System.Xml.XmlElement)
        If xmlParent Is Nothing Then Return alElements

        For Each objNode As System.Xml.XmlNode In xmlParent
            If Not objNode.NodeType = System.Xml.XmlNodeType.Element Then
                Continue For
            End If
            If objNode.LocalName = strTag Or objNode.Name = strTag Then
                alElements.Add(objNode)
            End If
            If boolRecurse Then
                alElements.AddRange(FindChildElementsByName(objNode, strTag, boolRecurse))
            End If
        Next

        Return alElements
    End Function

    ''' <summary>
    ''' Both sides are lowercased, so values match case-insensitively, while the attribute name is
    ''' looked up exactly. Because a missing attribute reads as "", searching for the value ""
    ''' returns the first child that lacks the attribute or has it empty. strAttributeValue must not
    ''' be Nothing, since ToLower is called on it.
    ''' </summary>
    Public Shared Function FindChildElementByAttributeValue(xmlParent As System.Xml.XmlElement, strAttributeName As String, strAttributeValue As String) As System.Xml.XmlElement
        If xmlParent Is Nothing Then Return Nothing
        For Each objNode As System.Xml.XmlNode In xmlParent
            If objNode.NodeType = System.Xml.XmlNodeType.Element Then
                If GetAttributeValue(objNode, strAttributeName).ToLower = strAttributeValue.ToLower Then
                    Return objNode
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same test as FindChildElementByAttributeValue but collects every match. With
    ''' boolRecurse the list is built in pre-order, and each child is descended into whether or not
    ''' it matched.
    ''' </summary>
    Public Shared Function FindChildElementsByAttributeValue(xmlParent As System.Xml.XmlElement, strAttributeName As String, strAttributeValue As String, Optional boolRecurse As Boolean = False) As List(Of System.Xml.XmlElement)
        Dim alElements As New List(Of System.Xml.XmlElement)
        If xmlParent Is Nothing Then Return alElements
        For Each objNode As System.Xml.XmlNode In xmlParent
            If Not objNode.NodeType = System.Xml.XmlNodeType.Element Then Continue For
            If GetAttributeValue(objNode, strAttributeName).ToLower = strAttributeValue.ToLower Then
                alElements.Add(objNode)
            End If
            If boolRecurse Then
                alElements.AddRange(FindChildElementsByAttributeValue(objNode, strAttributeName, strAttributeValue, boolRecurse))
            End If
        Next
        Return alElements
    End Function

    ''' <summary>
    ''' An element matches when its attribute value equals any entry of listAttributeValues,
    ''' ignoring case. An empty list matches nothing, but with boolRecurse the subtree is still
    ''' walked.
    ''' </summary>
    Public Shared Function FindChildElementsByAttributeValues(xmlParent As System.Xml.XmlElement, strAttributeName As String, listAttributeValues As List(Of String), Optional boolRecurse As Boolean = False) As List(Of System.Xml.XmlElement)
        Dim alElements As New List(Of System.Xml.XmlElement)
        If xmlParent Is Nothing Then Return alElements
        For Each objNode As System.Xml.XmlNode In xmlParent
            If Not objNode.NodeType = System.Xml.XmlNodeType.Element Then Continue For
            For Each strAttributeValue As String In listAttributeValues
                If GetAttributeValue(objNode, strAttributeName).ToLower = strAttributeValue.ToLower Then
                    alElements.Add(objNode)
                    ' Leaving the inner loop at the first equal entry adds an element only once,
                    ' even if the list repeats a value as "a" and "A". The recursion below still
                    ' runs for that element.
                    Exit For
                End If
            Next
            If boolRecurse Then
                alElements.AddRange(FindChildElementsByAttributeValues(objNode, strAttributeName, listAttributeValues, boolRecurse))
            End If
        Next
        Return alElements
    End Function

    ''' <summary>
    ''' Both tests must pass: the tag compares exactly against LocalName or Name, and the attribute
    ''' value compares ignoring case. OrElse skips the Name test once LocalName already matches.
    ''' </summary>
    Public Shared Function FindChildElementByNameAndAttributeValue(xmlParent As System.Xml.XmlElement, strTag As String, strAttributeName As String, strAttributeValue As String) As System.Xml.XmlElement
        If xmlParent Is Nothing Then Return Nothing
        For Each objNode As System.Xml.XmlNode In xmlParent
            If objNode.NodeType = System.Xml.XmlNodeType.Element Then
                If objNode.LocalName = strTag OrElse objNode.Name = strTag Then
                    If GetAttributeValue(objNode, strAttributeName).ToLower = strAttributeValue.ToLower Then
                        Return objNode
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' An element that fails the test is still recursed into, so matches nested under non-matching
    ''' elements are found. Results come back in pre-order.
    ''' </summary>
    Public Shared Function FindChildElementsByNameAndAttributeValue(xmlParent As System.Xml.XmlElement, strTag As String, strAttributeName As String, strAttributeValue As String, Optional boolRecurse As Boolean = False) As List(Of System.Xml.XmlElement)
        Dim alElements As New List(Of System.Xml.XmlElement)
        If xmlParent Is Nothing Then Return alElements
        For Each objNode As System.Xml.XmlNode In xmlParent
            If Not objNode.NodeType = System.Xml.XmlNodeType.Element Then Continue For
            If (objNode.LocalName = strTag OrElse objNode.Name = strTag) AndAlso _
             GetAttributeValue(objNode, strAttributeName).ToLower = strAttributeValue.ToLower Then
                alElements.Add(objNode)
            End If
            If boolRecurse Then
                alElements.AddRange(FindChildElementsByNameAndAttributeValue(objNode, strTag, strAttributeName, strAttributeValue, boolRecurse))
            End If
        Next
        Return alElements
    End Function

    ''' <summary>
    ''' Unlike the finders above, this method does not check xmlParent for Nothing. The first
    ''' element child is returned, so leading whitespace text or comments are skipped; an element
    ''' that holds only text returns Nothing.
    ''' </summary>
    Public Shared Function GetFirstChildElement(xmlParent As System.Xml.XmlElement) As System.Xml.XmlElement
        For Each objNode As System.Xml.XmlNode In xmlParent.ChildNodes
            If objNode.NodeType = System.Xml.XmlNodeType.Element Then
                Return objNode
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' OfType filters the children down to elements in document order. ToList builds a new list, so
    ''' adding or removing children afterwards does not change it.
    ''' </summary>
    Public Shared Function GetChildElements(xmlParent As System.Xml.XmlElement) As List(Of System.Xml.XmlElement)
        Return xmlParent.ChildNodes.OfType(Of System.Xml.XmlElement)().ToList()
    End Function

    ''' <summary>
    ''' Matching differs from FindChildElementByName. Here only the qualified Name is compared,
    ''' ignoring case, so "Item" matches &lt;item&gt; but not &lt;ns:item&gt;.
    ''' </summary>
    Public Shared Function GetChildElements(xmlParent As System.Xml.XmlElement, strOnlyWithTag As String) As List(Of System.Xml.XmlElement)
        Dim listElements As New List(Of System.Xml.XmlElement)
        For Each objElement As System.Xml.XmlElement In xmlParent.ChildNodes.OfType(Of System.Xml.XmlElement)()
            If objElement.Name.ToLower <> strOnlyWithTag.ToLower Then
                Continue For
            End If
            listElements.Add(objElement)
        Next
        Return listElements
    End Function

    ''' <summary>
    ''' listElements is the accumulator shared by the recursive calls. Callers normally omit it; a
    ''' supplied list is appended to and returned as the same instance. The tag is compared against
    ''' the qualified Name, ignoring case.
    ''' </summary>
    Public Shared Function GetChildElementList(xmlParent As System.Xml.XmlElement, ByVal strOnlyWithTag As String, ByVal boolRecurse As Boolean, _
            Optional ByVal listElements As List(Of System.Xml.XmlElement) = Nothing) As List(Of System.Xml.XmlElement)

        If listElements Is Nothing Then listElements = New List(Of System.Xml.XmlElement)
        If xmlParent Is Nothing OrElse xmlParent.ChildNodes Is Nothing Then Return listElements

        ' First, loop thru collecting all child nodes that fit the condition
        For Each objNode As System.Xml.XmlNode In xmlParent.ChildNodes
            If objNode.NodeType <> System.Xml.XmlNodeType.Element Then Continue For
            If objNode.Name.ToLower = strOnlyWithTag.ToLower Then
                listElements.Add(CType(objNode, System.Xml.XmlElement))
            End If
        Next

        ' Second, if we are recursing, call this function for each child node,
        ' including all descendants
        If boolRecurse Then
            ' Collecting every match at one level before descending gives a different order from
            ' FindChildElementsByName. If P has children A and B that both match, and A1 under A
            ' also matches, the list is [A, B, A1] rather than [A, A1, B].
            For Each objNode As System.Xml.XmlNode In xmlParent.ChildNodes
                If objNode.NodeType <> System.Xml.XmlNodeType.Element Then Continue For
                GetChildElementList(objNode, strOnlyWithTag, boolRecurse, listElements)
            Next
        End If

        Return listElements
    End Function

    ''' <summary>
    ''' Uses the same accumulator pattern as GetChildElementList: the list passed in, or a new one,
    ''' receives each match and is returned as that same instance. A matching child is added when it
    ''' is visited, before the loop moves on to its next sibling.
    ''' </summary>
    Public Shared Function GetOrderedRecursiveChildElementList_DO_NOT_USE(xmlParent As System.Xml.XmlElement, ByVal strOnlyWithTag As String, ByVal boolRecurse As Boolean, _
            Optional ByVal listElements As List(Of System.Xml.XmlElement) = Nothing) As List(Of System.Xml.XmlElement)

        If listElements Is Nothing Then listElements = New List(Of System.Xml.XmlElement)
        If xmlParent Is Nothing OrElse xmlParent.ChildNodes Is Nothing Then Return listElements

        ' First, loop thru collecting all child nodes that fit the condition
        For Each objNode As System.Xml.XmlNode In xmlParent.ChildNodes
            If objNode.NodeType <> System.Xml.XmlNodeType.Element Then Continue For

            If objNode.Name.ToLower = strOnlyWithTag.ToLower Then
                listElements.Add(CType(objNode, System.Xml.XmlElement))
            End If
            ' Second, if we are recursing, check our descendants for this same tag name
            If boolRecurse Then
                For Each objChild As System.Xml.XmlNode In objNode.ChildNodes
                    If objChild.NodeType <> System.Xml.XmlNodeType.Element Then Continue For
                    GetOrderedRecursiveChildElementList_DO_NOT_USE(objChild, strOnlyWithTag, boolRecurse, listElements)
                Next
            End If

        Next

        Return listElements
    End Function


    ''' <summary>
    ''' Only the first child found by FindChildElementByName is removed, so call it repeatedly to
    ''' remove all of them. A Nothing parent gives False, because the lookup returns Nothing first.
    ''' </summary>
    Public Shared Function RemoveChildElementByName(xmlParent As System.Xml.XmlElement, strTag As String) As Boolean
        Dim xmlNode As System.Xml.XmlElement = FindChildElementByName(xmlParent, strTag, False)
        If xmlNode IsNot Nothing Then
            xmlParent.RemoveChild(xmlNode)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The element is created in the document but not attached anywhere, so the caller must append
    ''' it. The empty namespace URI puts it in no namespace. Under an element that declares a
    ''' default namespace, it is therefore written out with xmlns="".
    ''' </summary>
    Public Shared Function CreateElementNode(doc As System.Xml.XmlDocument, strNodeName As String) As System.Xml.XmlElement
        Return doc.CreateNode(System.Xml.XmlNodeType.Element, strNodeName, String.Empty)
    End Function

    ''' <summary>
    ''' The element is created through the parent's OwnerDocument because a node made by one
    ''' document cannot be appended into another. It is added as the last child.
    ''' </summary>
    Public Shared Function CreateChildElementNode(xmlParent As System.Xml.XmlElement, strNodeName As String) As System.Xml.XmlElement
        Dim newNode As System.Xml.XmlNode = xmlParent.OwnerDocument.CreateNode(System.Xml.XmlNodeType.Element, strNodeName, String.Empty)
        xmlParent.AppendChild(newNode)
        Return newNode
    End Function

    ''' <summary>
    ''' Appends directly to the document, so it suits creating the root element. XmlDocument allows
    ''' only one document element, so calling this on a document that already has a root throws.
    ''' </summary>
    Public Shared Function CreateChildElementNode(xmlDoc As System.Xml.XmlDocument, strNodeName As String) As System.Xml.XmlElement
        Dim newNode As System.Xml.XmlNode = xmlDoc.CreateNode(System.Xml.XmlNodeType.Element, strNodeName, String.Empty)
        xmlDoc.AppendChild(newNode)
        Return newNode
    End Function

    ''' <summary>
    ''' Returns Nothing for a detached element, whose ParentNode is Nothing. It also returns Nothing
    ''' for the root element, whose ParentNode is the XmlDocument itself, so TryCast to XmlElement
    ''' fails.
    ''' </summary>
    Public Shared Function ParentElement(xmlElement As System.Xml.XmlElement) As System.Xml.XmlElement
        If xmlElement Is Nothing Then Return Nothing
        If xmlElement.ParentNode Is Nothing Then Return Nothing
        Return TryCast(xmlElement.ParentNode, System.Xml.XmlElement)
    End Function

    ''' <summary>
    ''' Uses a string path to navigate from the specified parent node down to the last node and returns the XmlElement object
    ''' for that node, or Nothing if the path cannot be followed for any reason.
    ''' </summary>
    ''' <param name="xmlParent"></param>
    ''' <param name="strPath"></param>
    ''' <returns>XmlElement object</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 07-13-06 - Added
    ''' </history>
    Public Shared Function FindChildElementByPath(xmlParent As System.Xml.XmlElement, strPath As String, _
           Optional strSeparator As Char = "/"c) As System.Xml.XmlElement

        ' RemoveEmptyEntries drops empty segments, so "/a//b/" walks a and then b, and an empty
        ' path returns xmlParent itself. Each step is a direct-child lookup, so at each level the
        ' first child with that name is taken.
        Dim xmlNode As System.Xml.XmlElement = xmlParent
        Dim arrParts() As String = strPath.Split(New Char() {strSeparator}, StringSplitOptions.RemoveEmptyEntries)
        For ctr As Integer = 0 To arrParts.Length - 1
            xmlNode = FindChildElementByName(xmlNode, arrParts(ctr), False)
            If xmlNode Is Nothing Then Return Nothing
        Next
        Return xmlNode

    End Function


    ''' <summary>
    ''' Always appends a new child, even if one with the same name exists; SetChildNodeText is the
    ''' variant that overwrites the first existing child. CreateElement with a plain name puts the
    ''' element in no namespace. The text is stored as given and escaped by the DOM on output.
    ''' </summary>
    Public Shared Function AppendNamedNode(xmlParent As System.Xml.XmlElement, strNodeName As String, strInnerText As String) As System.Xml.XmlElement
        Dim doc As System.Xml.XmlDocument = xmlParent.OwnerDocument
        Dim xmlChild As System.Xml.XmlElement = doc.CreateElement(strNodeName)
        xmlChild.InnerText = strInnerText
        xmlParent.AppendChild(xmlChild)
        Return xmlChild
    End Function

    ''' <summary>
    ''' Boolean.ToString gives "True" or "False" with capitals, while SetChildNodeTextAsBoolean
    ''' writes lowercase. GetChildNodeTextAsBoolean lowercases before comparing, so it reads either
    ''' form.
    ''' </summary>
    Public Shared Function AppendNamedNode(xmlParent As System.Xml.XmlElement, strNodeName As String, boolValue As Boolean) As System.Xml.XmlElement
        Dim doc As System.Xml.XmlDocument = xmlParent.OwnerDocument
        Dim xmlChild As System.Xml.XmlElement = doc.CreateElement(strNodeName)
        xmlChild.InnerText = boolValue.ToString
        xmlParent.AppendChild(xmlChild)
        Return xmlChild
    End Function

    ''' <summary>
    ''' boolSaveUsingEnUs works here, and in the Long and Double overloads, as it does on
    ''' SetAttributeValue. Read the value back with the same choice on the getters.
    ''' </summary>
    Public Shared Function AppendNamedNode(xmlParent As System.Xml.XmlElement, strNodeName As String, intValue As Integer, _
            Optional boolSaveUsingEnUs As Boolean = False) As System.Xml.XmlElement
        Dim doc As System.Xml.XmlDocument = xmlParent.OwnerDocument
        Dim xmlChild As System.Xml.XmlElement = doc.CreateElement(strNodeName)

        If boolSaveUsingEnUs Then
            xmlChild.InnerText = intValue.ToString(SwGlobalization.USCulture)
        Else
            xmlChild.InnerText = intValue.ToString()
        End If

        xmlParent.AppendChild(xmlChild)
        Return xmlChild
    End Function

    Public Shared Function AppendNamedNode(xmlParent As System.Xml.XmlElement, strNodeName As String, lngValue As Long, Optional boolSaveUsingEnUs As Boolean = False) As System.Xml.XmlElement
        Dim doc As System.Xml.XmlDocument = xmlParent.OwnerDocument
        Dim xmlChild As System.Xml.XmlElement = doc.CreateElement(strNodeName)

        If boolSaveUsingEnUs Then
            xmlChild.InnerText = lngValue.ToString(SwGlobalization.USCulture)
        Else
            xmlChild.InnerText = lngValue.ToString()
        End If

        xmlParent.AppendChild(xmlChild)
        Return xmlChild
    End Function

    ''' <summary>
    ''' With boolSaveUsingEnUs off, the current culture sets the decimal separator, so 1.5 may be
    ''' written as "1,5".
    ''' </summary>
    Public Shared Function AppendNamedNode(xmlParent As System.Xml.XmlElement, strNodeName As String, dblValue As Double, Optional boolSaveUsingEnUs As Boolean = False) As System.Xml.XmlElement
        Dim doc As System.Xml.XmlDocument = xmlParent.OwnerDocument
        Dim xmlChild As System.Xml.XmlElement = doc.CreateElement(strNodeName)

        If boolSaveUsingEnUs Then
            xmlChild.InnerText = dblValue.ToString(SwGlobalization.USCulture)
        Else
            xmlChild.InnerText = dblValue.ToString
        End If

        xmlParent.AppendChild(xmlChild)
        Return xmlChild
    End Function

    ''' <summary>
    ''' Sets the inner text of a specified child node under a given parent node.  Normally this will replace the
    ''' value of the existing child node with the specified string, but with the boolCreateIfNotExist
    ''' parameter set to True, this function will create the child node and set its inner text automatically.
    ''' Returns True if successful; False if the node already exists and parameter boolCreateIfNotExists is 
    ''' omitted or False.
    ''' </summary>
    ''' <param name="xml"></param>
    ''' <param name="strTag"></param>
    ''' <param name="strReplaceText"></param>
    ''' <param name="boolCreateIfNotExist"></param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 04-13-06 - Added check of xmlChildNode before/after attempting to create the child,
    '''            just to verify that something actually gets back from the xml.SelectSingleNode 
    '''            method
    ''' 05-18-06 - Fixed bug where boolCreateIfNotExist was not being respected
    ''' </history>
    Public Shared Function SetChildNodeText(xml As System.Xml.XmlElement, strTag As String, strReplaceText As String, Optional boolCreateIfNotExist As Boolean = False) As Boolean
        ' Only the first child with that name is updated, found by the same LocalName-or-Name
        ' match the readers use. False is returned only when no child exists and creation is off,
        ' and in that case nothing changes.
        Dim xmlChildNode As System.Xml.XmlElement = FindChildElementByName(xml, strTag, False)
        If xmlChildNode IsNot Nothing Then
            xmlChildNode.InnerText = strReplaceText
            Return True
        End If

        If Not boolCreateIfNotExist Then Return False

        ' If BoolCreateIfNotExists is True, create the child node if it does not exist
        xmlChildNode = CreateChildElementNode(xml, strTag)
        ' The lookup above failed, so the child appended here is the only one with that name, and
        ' a later GetChildNodeText finds it.
        xmlChildNode.InnerText = strReplaceText
        Return True
    End Function

    ''' <summary>
    ''' The value is written as lowercase "true" or "false", unlike the Boolean overload of
    ''' AppendNamedNode.
    ''' </summary>
    Public Shared Function SetChildNodeTextAsBoolean(xml As System.Xml.XmlElement, strTag As String, boolValue As Boolean, Optional boolCreateIfNotExist As Boolean = False) As Boolean
        Dim xmlChildNode As System.Xml.XmlElement = FindChildElementByName(xml, strTag, False)
        If xmlChildNode IsNot Nothing Then
            xmlChildNode.InnerText = boolValue.ToString.ToLower
            Return True
        End If

        If Not boolCreateIfNotExist Then Return False

        ' If BoolCreateIfNotExists is True, create the child node if it does not exist
        xmlChildNode = CreateChildElementNode(xml, strTag)
        xmlChildNode.InnerText = boolValue.ToString.ToLower
        Return True
    End Function

    ''' <summary>
    ''' Both creation branches build the child the same way and differ only in formatting. The Long
    ''' and Double versions below follow the same pattern.
    ''' </summary>
    Public Shared Function SetChildNodeTextAsInteger(xml As System.Xml.XmlElement, strTag As String, intValue As Integer, Optional boolCreateIfNotExist As Boolean = False, _
            Optional boolSaveUsingEnUs As Boolean = False) As Boolean

        Dim xmlChildNode As System.Xml.XmlElement = FindChildElementByName(xml, strTag, False)
        If xmlChildNode IsNot Nothing Then
            If boolSaveUsingEnUs Then
                xmlChildNode.InnerText = intValue.ToString(SwGlobalization.USCulture)
            Else
                xmlChildNode.InnerText = intValue.ToString()
            End If

            Return True
        End If

        If Not boolCreateIfNotExist Then Return False

        ' If BoolCreateIfNotExists is True, create the child node if it does not exist
        If boolSaveUsingEnUs Then
            xmlChildNode = CreateChildElementNode(xml, strTag)
            xmlChildNode.InnerText = intValue.ToString(SwGlobalization.USCulture)
        Else
            xmlChildNode = CreateChildElementNode(xml, strTag)
            xmlChildNode.InnerText = intValue.ToString()
        End If
        Return True
    End Function

    Public Shared Function SetChildNodeTextAsLong(xml As System.Xml.XmlElement, strTag As String, lngValue As Long, Optional boolCreateIfNotExist As Boolean = False, _
            Optional boolSaveUsingEnUs As Boolean = False) As Boolean

        Dim xmlChildNode As System.Xml.XmlElement = FindChildElementByName(xml, strTag, False)
        If xmlChildNode IsNot Nothing Then
            If boolSaveUsingEnUs Then
                xmlChildNode.InnerText = lngValue.ToString(SwGlobalization.USCulture)
            Else
                xmlChildNode.InnerText = lngValue.ToString()
            End If

            Return True
        End If

        If Not boolCreateIfNotExist Then Return False

        ' If BoolCreateIfNotExists is True, create the child node if it does not exist
        If boolSaveUsingEnUs Then
            xmlChildNode = CreateChildElementNode(xml, strTag)
            xmlChildNode.InnerText = lngValue.ToString(SwGlobalization.USCulture)
        Else
            xmlChildNode = CreateChildElementNode(xml, strTag)
            xmlChildNode.InnerText = lngValue.ToString()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Read the value back with GetChildNodeTextAsDouble using the same boolParseUsingEnUs choice,
    ''' because the separator written depends on it.
    ''' </summary>
    Public Shared Function SetChildNodeTextAsDouble(xml As System.Xml.XmlElement, strTag As String, dblValue As Double, Optional boolCreateIfNotExist As Boolean = False, _
            Optional boolSaveUsingEnUs As Boolean = False) As Boolean

        Dim xmlChildNode As System.Xml.XmlElement = FindChildElementByName(xml, strTag, False)
        If xmlChildNode IsNot Nothing Then
            If boolSaveUsingEnUs Then
                xmlChildNode.InnerText = dblValue.ToString(SwGlobalization.USCulture)
            Else
                xmlChildNode.InnerText = dblValue.ToString()
            End If

            Return True
        End If

        If Not boolCreateIfNotExist Then Return False

        ' If BoolCreateIfNotExists is True, create the child node if it does not exist
        If boolSaveUsingEnUs Then
            xmlChildNode = CreateChildElementNode(xml, strTag)
            xmlChildNode.InnerText = dblValue.ToString(SwGlobalization.USCulture)
        Else
            xmlChildNode = CreateChildElementNode(xml, strTag)
            xmlChildNode.InnerText = dblValue.ToString()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the InnerText of the first matching direct child, which joins all descendant text,
    ''' so &lt;a&gt;1&lt;b&gt;2&lt;/b&gt;&lt;/a&gt; gives "12". strDefault is returned only when
    ''' there is no such child; an existing empty child gives "".
    ''' </summary>
    Public Shared Function GetChildNodeText(xml As System.Xml.XmlElement, strTag As String, Optional strDefault As String = "") As String
        Dim xmlChildNode As System.Xml.XmlElement = FindChildElementByName(xml, strTag, False)
        If xmlChildNode IsNot Nothing Then
            Return xmlChildNode.InnerText
        End If

        Return strDefault
    End Function

    Public Shared Function GetChildNodeTextAsString(xml As System.Xml.XmlElement, strTag As String, Optional strDefault As String = "") As String
        Return GetChildNodeText(xml, strTag, strDefault)
    End Function

    ''' <summary>
    ''' The child text, or "" when the child is missing, goes to SwInteger.Parse or ParseEnUs
    ''' together with intDefault. The default therefore reaches the caller through the parser, not
    ''' through GetChildNodeText.
    ''' </summary>
    Public Shared Function GetChildNodeTextAsInteger(xml As System.Xml.XmlElement, strTag As String, Optional intDefault As Integer = 0, Optional ByVal boolParseUsingEnUs As Boolean = False) As Integer
        If boolParseUsingEnUs Then Return SwInteger.ParseEnUs(GetChildNodeText(xml, strTag, ""), intDefault, "")
        Return SwInteger.Parse(GetChildNodeText(xml, strTag, ""), intDefault, "")
    End Function

    ''' <summary>
    ''' The value is parsed as Long but the declared return type is Double. boolParseUsingEnUs is
    ''' passed to SwLong.Parse as its fourth argument instead of choosing between two parse
    ''' routines.
    ''' </summary>
    Public Shared Function GetChildNodeTextAsLong(xml As System.Xml.XmlElement, strTag As String, Optional lngDefault As Long = 0, Optional ByVal boolParseUsingEnUs As Boolean = False) As Double
        Return SwLong.Parse(GetChildNodeText(xml, strTag, ""), lngDefault, "", boolParseUsingEnUs)
    End Function

    Public Shared Function GetChildNodeTextAsDouble(xml As System.Xml.XmlElement, strTag As String, Optional dblDefault As Double = 0, Optional ByVal boolParseUsingEnUs As Boolean = False) As Double
        Return SwDouble.Parse(GetChildNodeText(xml, strTag, ""), dblDefault, boolParseUsingEnUs)
    End Function

    ''' <summary>
    ''' There is no default parameter, so a missing child passes "" to SwDate.Parse, and the caller
    ''' gets whatever that parser returns for empty text.
    ''' </summary>
    Public Shared Function GetChildNodeTextAsDate(xml As System.Xml.XmlElement, strTag As String) As Date
        Return SwDate.Parse(GetChildNodeText(xml, strTag, ""), False)
    End Function

    ''' <summary>
    ''' A missing child yields the text of boolDefault, "True" or "False", which after ToLower lands
    ''' on the matching case, so the default is kept. A child that exists but is empty yields "" and
    ''' reads as False even when boolDefault is True.
    ''' </summary>
    Public Shared Function GetChildNodeTextAsBoolean(xml As System.Xml.XmlElement, strTag As String, Optional boolDefault As Boolean = False) As Boolean
        Dim strValue As String = GetChildNodeText(xml, strTag, boolDefault.ToString).ToLower
        Select Case strValue
            Case "no", "false", "", "0"
                Return False
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' An empty or missing child returns intDefault without calling the parser; otherwise the text
    ''' and default go to SwEnum(Of T).Parse. This uses the generic-class form, while the attribute
    ''' and XPath enum readers call SwEnum.Parse(Of T) with an extra False.
    ''' </summary>
    Public Shared Function GetChildNodeTextAsEnum(Of T As {Structure, IConvertible})(xml As System.Xml.XmlElement, strTag As String, intDefault As T) As T
        Dim strValue As String = GetChildNodeText(xml, strTag, "")
        If strValue = String.Empty Then Return intDefault
        Return SwEnum(Of T).Parse(strValue, intDefault)
    End Function

    ''' <summary>
    ''' Writes one attribute as name="value" with a leading space, so consecutive calls can follow
    ''' an element name directly. strValue is written verbatim, so any quotes, ampersands or angle
    ''' brackets in it must already be escaped. With boolOmitIfBlank set, only an empty value is
    ''' skipped.
    ''' </summary>
    Public Shared Sub EmitAttribute(tw As System.IO.TextWriter, strAttributeName As String, strValue As String, Optional boolOmitIfBlank As Boolean = False)
        If boolOmitIfBlank AndAlso strValue = "" Then Exit Sub
        tw.Write(" " & strAttributeName & "=""" & strValue & """")
    End Sub

    ''' <summary>
    ''' CStr on a Boolean gives "True" or "False", which is lowered here to "true" or "false".
    ''' </summary>
    Public Shared Sub EmitAttributeBoolean(tw As System.IO.TextWriter, strAttributeName As String, boolValue As Boolean)
        EmitAttribute(tw, strAttributeName, CStr(boolValue).ToLower, False)
    End Sub

    Public Shared Sub EmitAttributeInteger(tw As System.IO.TextWriter, strAttributeName As String, intValue As Integer)
        EmitAttribute(tw, strAttributeName, CStr(intValue), False)
    End Sub

    ''' <summary>
    ''' CStr uses the current culture, so a Double such as 1.5 can be written as "1,5".
    ''' </summary>
    Public Shared Sub EmitAttributeDouble(tw As System.IO.TextWriter, strAttributeName As String, dblValue As Double)
        EmitAttribute(tw, strAttributeName, CStr(dblValue), False)
    End Sub

    ''' <summary>
    ''' The flag has the opposite sense to the TextWriter form, but both defaults keep blanks: a
    ''' blank value is still returned as name="" unless the caller passes False. When the value is
    ''' omitted, String.Empty is returned, so results can be concatenated directly.
    ''' </summary>
    Public Shared Function EmitAttribute(strAttributeName As String, strValue As String, Optional boolEmitIfBlank As Boolean = True) As String
        If strValue <> "" OrElse boolEmitIfBlank Then
            Return " " & strAttributeName & "=""" & strValue & """"
        End If
        Return String.Empty
    End Function

    Public Shared Function EmitAttributeBoolean(strAttributeName As String, boolValue As Boolean) As String
        Return EmitAttribute(strAttributeName, CStr(boolValue).ToLower, True)
    End Function

    Public Shared Function EmitAttributeInteger(strAttributeName As String, intValue As Integer) As String
        Return EmitAttribute(strAttributeName, CStr(intValue), True)
    End Function

    Public Shared Function EmitAttributeDouble(strAttributeName As String, dblValue As Double) As String
        Return EmitAttribute(strAttributeName, CStr(dblValue), True)
    End Function

    ''' <summary>
    ''' Writes each public property as a child of xmlRoot. Plain values become
    ''' &lt;Name&gt;ToString()&lt;/Name&gt;; collections become a child named after the property,
    ''' holding one child per item. checkPropertyDelegate filters only this top level, because items
    ''' are recursed into with Nothing. Saving again into the same xmlRoot appends a second set of
    ''' property elements, while the fields at the end overwrite theirs.
    ''' </summary>
    Public Shared Sub SaveObjectToXml(xmlRoot As System.Xml.XmlElement, obj As Object, checkPropertyDelegate As CheckProperty)

        ' Get an instance of the object's Type so that the properties can be
        ' enumerated and exported
        Dim objType As Type = obj.GetType

        ' Enumerate the various properties from the object and create the XML data
        ' for it in the specified document and parent node
        For Each objProperty As System.Reflection.PropertyInfo In objType.GetProperties

            ' Let the client program determine if this property should be exposed
            ' in the outputs or not
            Dim boolIncludeProperty As Boolean = True
            ' boolIncludeProperty starts True and is passed ByRef. The delegate sets it to False
            ' to drop a property; leaving it unchanged keeps the property.
            If checkPropertyDelegate IsNot Nothing Then
                checkPropertyDelegate.Invoke(objProperty, boolIncludeProperty)
            End If

            ' If our check event conditionally decides NOT to expose the property
            ' in this instance, don't
            If Not boolIncludeProperty Then Continue For

            ' Grab the property's value from the object.  If property is collection,
            ' we'll enumerate the collection itself
            Dim obj_value As Object
            Try
                ' An indexed property such as a list's Item cannot be read without arguments and
                ' throws TargetParameterCountException, so obj itself is used instead. When obj is
                ' a List(Of T), its Item property therefore writes the list's items under an
                ' <Item> element. Any other exception from a getter reaches the caller.
                obj_value = objProperty.GetValue(obj, Nothing)
            Catch ex As System.Reflection.TargetParameterCountException
                obj_value = obj
            End Try

            ' Skip this property if it's value has never been assigned
            If obj_value Is Nothing Then Continue For

            ' The property may contain an ArrayList or other collection object,
            ' in which case we need to enumerate the items and create a child
            ' XML node for each one.  Check to see if GetType returns a Namespace
            ' Name of System.Collections.Generic, which is true for an ArrayList
            If obj_value.GetType.Namespace = "System.Collections.Generic" _
            Or obj_value.GetType.BaseType.Namespace = "System.Collections.Generic" Then
                ' A value counts as a collection when its type, or its direct base type, is in
                ' System.Collections.Generic. Count and the indexer are bound late. Example: a
                ' list of 3 gives "3", so indices 0 to 2 are written. An empty collection writes
                ' no element at all.
                ' A collection without an indexer, such as a dictionary, is copied to a list first.
                If Not TypeOf obj_value Is IList Then obj_value = DirectCast(obj_value, IEnumerable).Cast(Of Object)().ToList()
                Dim strCount As String = obj_value.count

                If CDbl(strCount) > 0 Then
                    Dim xml_child_parent As System.Xml.XmlElement = CreateChildElementNode(xmlRoot, objProperty.Name)

                    For ctr As Integer = 0 To CDbl(strCount) - 1
                        ' If the collection items are numbers or strings, create new child
                        ' nodes named after the objects and store their values in the
                        ' inner text of the node; Otherwise, create child notes named after
                        ' the objects themselves, then recurse into the objects to store
                        ' them to the XML
                        If obj_value(ctr).GetType.Namespace = "System" Then
                            ' Items whose type is in the System namespace are written with the
                            ' type name as the tag. A List(Of String) property Tags holding "a"
                            ' and "b" gives <Tags><String>a</String><String>b</String></Tags>.
                            AppendNamedNode(xml_child_parent, obj_value(ctr).GetType.Name, obj_value(ctr).ToString)
                        Else
                            ' A generic item type is named without its arity: a dictionary's
                            ' KeyValuePair`2 items are written as <KeyValuePair> with Key and Value.
                            Dim xml_child_node As System.Xml.XmlElement = CreateChildElementNode(xml_child_parent, obj_value(ctr).GetType.Name.Split("`"c)(0))
                            ' Nested items are saved recursively with no filter, so every public
                            ' property of each item is written, including collections inside them.
                            SaveObjectToXml(xml_child_node, obj_value(ctr), Nothing)
                        End If
                    Next
                End If
            Else
                ' A non-collection value is written with ToString. A nested object whose type does
                ' not override ToString is stored as its type name rather than expanded, because
                ' only collection items are recursed into.
                AppendNamedNode(xmlRoot, objProperty.Name, obj_value.ToString)
            End If

        Next

        ' GetFields also returns Shared fields, which this test skips, so only per-instance values
        ' are saved. Values go through SetChildNodeText with creation on, which replaces the text
        ' of an existing child with the same name instead of adding another.
        For Each objField As System.Reflection.FieldInfo In objType.GetFields
            If Not objField.IsPublic OrElse objField.IsStatic Then
                Continue For
            End If

            Dim obj_value As Object = objField.GetValue(obj)
            If obj_value Is Nothing Then
                Continue For
            End If

            SetChildNodeText(xmlRoot, objField.Name, obj_value.ToString, True)
        Next

    End Sub

    ''' <summary>
    ''' Reads back what SaveObjectToXml wrote. A missing or empty element leaves the member's
    ''' current value, because ConvertStringToType returns Nothing for "" and the member is skipped.
    ''' Conversion errors, such as an unknown enum name, are not caught here. The delegate is
    ''' consulted after the CanWrite test, so it is only asked about writable properties.
    ''' </summary>
    Public Shared Sub LoadObjectFromXml(xmlRoot As System.Xml.XmlElement, obj As Object, checkPropertyDelegate As CheckProperty)

        ' Get an instance of the object's Type so that the properties can be
        ' enumerated and exported
        Dim objType As Type = obj.GetType

        ' Enumerate the various properties from the object and create the XML data
        ' for it in the specified document and parent node
        For Each objProperty As System.Reflection.PropertyInfo In objType.GetProperties
            ' Only attempt to load the xml value into those properties that can
            ' be written to; otherwise skip right past them
            If Not objProperty.CanWrite Then Continue For

            ' Let the client program determine if this property should be exposed
            ' in the outputs or not
            Dim boolIncludeProperty As Boolean = True
            If checkPropertyDelegate IsNot Nothing Then
                checkPropertyDelegate.Invoke(objProperty, boolIncludeProperty)
            End If

            ' If our check event conditionally decides NOT to expose the property
            ' in this instance, don't
            If Not boolIncludeProperty Then Continue For

            ' The property may contain an ArrayList or other collection object,
            ' in which case we need to enumerate the items and create a child
            ' XML node for each one.  Check to see if GetType returns a Namespace
            ' Name of System.Collections.Generic, which is true for an ArrayList
            If objProperty.PropertyType.FullName.StartsWith("System.Collections.Generic") Then
                ' Collections are detected by the declared property type, whereas saving tests the
                ' runtime value. The property must already hold a list instance. Items are added
                ' to it, not replaced, so loading twice into the same object doubles them. Only
                ' item types whose FullName starts with "System" are restored; other items are
                ' skipped.
                Dim objList As IList = DirectCast(objProperty.GetValue(obj, Nothing), IList)

                ' Grab the first argument, if provided, of the expected collection's
                ' class definition so we know what object types to instatiate; if
                ' none are given, just default to object
                Dim argList() As Type = objList.GetType.GetGenericArguments
                ' The element type comes from the runtime list's generic arguments. For List(Of
                ' Integer) it is Int32, so each item's InnerText is converted to Integer.
                Dim argType As Type = GetType(Object)
                If argList.Length > 0 Then argType = argList(0)
                Dim boolSystem As Boolean = argType.FullName.StartsWith("System")

                Dim xmlChildRoot As System.Xml.XmlElement = FindChildElementByName(xmlRoot, objProperty.Name)
                If xmlChildRoot Is Nothing Then
                    Continue For
                End If
                ' Each child's text is converted. An empty child gives Nothing and is skipped
                ' rather than added.
                For Each xmlChildNode As System.Xml.XmlElement In xmlChildRoot.ChildNodes
                    If boolSystem Then
                        Dim convertedObject As Object = ConvertStringToType(xmlChildNode.InnerText, argType)
                        If convertedObject Is Nothing Then
                            Continue For
                        End If
                        objList.Add(convertedObject)
                    End If
                Next
            Else
                ' A plain property reads the child named after it. A missing or empty child
                ' converts to Nothing, so the property keeps its value.
                Dim convertedObject As Object = ConvertStringToType(GetChildNodeText(xmlRoot, objProperty.Name, ""), objProperty.PropertyType)
                If convertedObject Is Nothing Then
                    Continue For
                End If
                objProperty.SetValue(obj, convertedObject, Nothing)
            End If
        Next

        ' Fields follow the same skip rules as properties but have no delegate and no collection
        ' handling, mirroring the save side.
        For Each objField As System.Reflection.FieldInfo In objType.GetFields
            If Not objField.IsPublic OrElse objField.IsStatic Then
                Continue For
            End If

            Dim convertedObject As Object = ConvertStringToType(GetChildNodeText(xmlRoot, objField.Name, ""), objField.FieldType)
            If convertedObject Is Nothing Then
                Continue For
            End If
            objField.SetValue(obj, convertedObject)
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing for "", so callers can tell no value from a converted one. The branches are
    ''' tried in order. Enum names parse case-sensitively, and numeric text is taken as the
    ''' underlying value. Convert.ChangeType uses the current culture. A malformed Guid, an unknown
    ''' enum name, or text that ChangeType cannot convert throws to the caller.
    ''' </summary>
    Public Shared Function ConvertStringToType(strValue As String, convertToType As Type) As Object
        If strValue = String.Empty Then Return Nothing

        ' First check to see if convertToType inherits from Type Enum
        If convertToType.IsSubclassOf(GetType([Enum])) Then
            Return [Enum].Parse(convertToType, strValue)

        ElseIf convertToType.Equals(GetType(Guid)) Then
            Return New Guid(strValue)

        ElseIf convertToType.Equals(GetType(Double)) Then
            ' Double values go through SwDouble.Parse with default 0 and False instead of
            ' Convert.ChangeType.
            Return SwDouble.Parse(strValue, 0, False)

        Else
            ' Now attempt to convert the string value into a simple type
            Return Convert.ChangeType(strValue, convertToType)
        End If


    End Function

    ''' <summary>
    ''' The SelectSingleNode result is converted to XmlElement, so the XPath must select an element
    ''' or nothing. A match on an attribute or text node raises InvalidCastException, while no match
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function SelectSingleElement(xmlDoc As System.Xml.XmlDocument, xpath As String) As System.Xml.XmlElement
        Return xmlDoc.SelectSingleNode(xpath)
    End Function

    Public Shared Function SelectSingleElement(xmlParent As System.Xml.XmlElement, xpath As String) As System.Xml.XmlElement
        Return xmlParent.SelectSingleNode(xpath)
    End Function

    ''' <summary>
    ''' This overload accepts a document or any other node as the context; the XPath is evaluated
    ''' relative to it.
    ''' </summary>
    Public Shared Function SelectSingleElement(xmlParent As System.Xml.XmlNode, xpath As String) As System.Xml.XmlElement
        Return xmlParent.SelectSingleNode(xpath)
    End Function

    ''' <summary>
    ''' Starts from DocumentElement, so a relative path is evaluated from the root element, not the
    ''' document node. For &lt;root&gt;&lt;a/&gt;&lt;/root&gt;, "a" finds the child while "root/a"
    ''' finds nothing.
    ''' </summary>
    Public Shared Function SelectSingleNodeInnerText(xmlDoc As System.Xml.XmlDocument, strXpath As String, strDefault As String) As String
        Return SelectSingleNodeInnerText(xmlDoc.DocumentElement, strXpath, strDefault)
    End Function

    ''' <summary>
    ''' strDefault is returned only when no node matches; a matched empty node yields "".
    ''' </summary>
    Public Shared Function SelectSingleNodeInnerText(xmlParent As System.Xml.XmlNode, strXpath As String, strDefault As String) As String
        Dim xmlNode As System.Xml.XmlNode = xmlParent.SelectSingleNode(strXpath)
        If xmlNode Is Nothing Then Return strDefault
        Return xmlNode.InnerText
    End Function

    Public Shared Function SelectSingleNodeInnerTextAsInteger(xmlParent As System.Xml.XmlNode, strXpath As String, Optional intDefault As Integer = 0) As Integer
        ' The default is turned into text and sent through the same parser as a found value. A
        ' missing node therefore comes back as SwInteger.Parse of the text of intDefault.
        Dim strValue As String = SelectSingleNodeInnerText(xmlParent, strXpath, intDefault.ToString)
        Return SwInteger.Parse(strValue, intDefault, "")
    End Function

    ''' <summary>
    ''' dblDefault.ToString uses the current culture and is then parsed by SwDouble.Parse with
    ''' False. A missing node follows that round trip rather than returning dblDefault directly.
    ''' </summary>
    Public Shared Function SelectSingleNodeInnerTextAsDouble(xmlParent As System.Xml.XmlNode, strXpath As String, Optional dblDefault As Double = 0) As Double
        Dim strValue As String = SelectSingleNodeInnerText(xmlParent, strXpath, dblDefault.ToString)
        Return SwDouble.Parse(strValue, dblDefault, False)
    End Function

    Public Shared Function SelectSingleNodeInnerTextAsBoolean(xmlParent As System.Xml.XmlNode, strXpath As String, Optional boolDefault As Boolean = False) As Boolean
        Dim strValue As String = SelectSingleNodeInnerText(xmlParent, strXpath, boolDefault.ToString)
        ' SwBoolean.Parse gets no default; for a missing node, the text of boolDefault stands in
        ' for the node's text.
        Return SwBoolean.Parse(strValue)
    End Function

    ''' <summary>
    ''' A missing node is checked here directly, so intDefault is returned without parsing. A
    ''' matched node's text, even when empty, goes to SwEnum.Parse(Of T).
    ''' </summary>
    Public Shared Function SelectSingleNodeInnerTextAsEnum(Of T As {Structure, IConvertible})(xmlParent As System.Xml.XmlNode, strXpath As String, intDefault As T) As T
        Dim xmlNode As System.Xml.XmlNode = xmlParent.SelectSingleNode(strXpath)
        If xmlNode Is Nothing Then Return intDefault
        Dim strValue As String = xmlNode.InnerText
        Return SwEnum.Parse(Of T)(strValue, intDefault, False)
    End Function

    ''' <summary>
    ''' Each non-null column becomes a child named after the column, replacing the first existing
    ''' child with that name. A column name that is not a valid XML name makes element creation
    ''' throw. Values are written with ToString, so numbers and dates follow the current culture.
    ''' </summary>
    Public Shared Sub SaveDataRowToXml(xmlParent As System.Xml.XmlElement, dr As DataRow)
        ' Loop thru the datarow, examining
        For Each dc As DataColumn In dr.Table.Columns
            ' Get the object handle for the current column name
            Dim obj_value As Object = dr(dc.ColumnName)
            ' Skip out if the value is null
            If IsDBNull(obj_value) Then Continue For
            ' Grab the string representation of the object value
            Dim str_value As String = obj_value.ToString
            ' Skip blank values or system objects
            If str_value = String.Empty OrElse str_value.StartsWith("System.") Then
                ' Object.ToString returns the type name for types that do not override it, so a
                ' byte array column gives "System.Byte[]" and is skipped here. Empty strings are
                ' skipped too, which leaves any earlier element unchanged.
                Continue For
            End If

            ' If we've gotten this far, add/set the element in the XML file
            SetChildNodeText(xmlParent, dc.ColumnName, str_value, True)
        Next
    End Sub

    ''' <summary>
    ''' For each column, a missing or empty child leaves the current value, because
    ''' ConvertStringToType gives Nothing; columns are never set to DBNull here. Conversion errors
    ''' reach the caller, and so does any exception the DataRow raises on assignment.
    ''' </summary>
    Public Shared Sub LoadDataRowFromXml(xmlParent As System.Xml.XmlElement, dr As DataRow)
        ' Loop thru the datarow, examining
        For Each dc As DataColumn In dr.Table.Columns
            ' Grab the inner text value for the current datatable column
            Dim obj_value As Object = ConvertStringToType(GetChildNodeText(xmlParent, dc.ColumnName, ""), dc.DataType)
            ' Skip out if the value is null
            If obj_value Is Nothing Then Continue For
            dr(dc.ColumnName) = obj_value
        Next
    End Sub


    ''' <summary>
    ''' Resolves dotted property paths such as "font.name" into descendant elements and reads typed
    ''' values from them. Each segment is a direct-child lookup through FindChildElementByName.
    ''' </summary>
    Public Class XmlProperties
        ''' <summary>
        ''' Unlike FindChildElementByPath, empty segments are kept. "a..b" looks for a child named
        ''' "", which no element has, so Nothing is returned. An empty path likewise returns Nothing
        ''' rather than xmlProperties.
        ''' </summary>
        Public Shared Function GetPropertyElement(xmlProperties As System.Xml.XmlElement, _
                ByVal strPropertyPath As String) As System.Xml.XmlElement

            Dim xmlFinal As System.Xml.XmlElement = xmlProperties
            If xmlFinal Is Nothing Then Return Nothing

            Dim arrNames() As String = strPropertyPath.Split(CChar("."))
            For Each child_name As String In arrNames
                xmlFinal = FindChildElementByName(xmlFinal, child_name, False)
                If xmlFinal Is Nothing Then Return Nothing
            Next
            Return xmlFinal
        End Function

        ''' <summary>
        ''' All segments except the last are walked as in the first overload. The last one names the
        ''' candidate children, and the first whose attribute equals strAttributeValue exactly,
        ''' case-sensitively, is returned. A missing attribute reads as "", so an empty
        ''' strAttributeValue matches a child that lacks it. When nothing matches, the walked parent
        ''' is returned instead of Nothing, so compare the result's name with the last segment to
        ''' tell the two apart.
        ''' </summary>
        Public Shared Function GetPropertyElement(xmlProperties As System.Xml.XmlElement, _
                ByVal strPropertyPath As String, ByVal strAttributeName As String, ByVal strAttributeValue As String) As System.Xml.XmlElement

            Dim xmlFinal As System.Xml.XmlElement = xmlProperties
            If xmlFinal Is Nothing Then Return Nothing

            Dim arrNames() As String = strPropertyPath.Split(CChar("."))
            ' A one-segment path skips this loop and searches the children of xmlProperties
            ' directly.
            For ctr As Integer = 0 To arrNames.Length - 2
                Dim child_name As String = arrNames(ctr)

                xmlFinal = SwXml.FindChildElementByName(xmlFinal, child_name, False)
                If xmlFinal Is Nothing Then Return Nothing
            Next

            Dim last_name As String = arrNames(arrNames.Length - 1)

            ' Called without recursion, so only direct children of the walked element are
            ' candidates.
            For Each xmlChild As System.Xml.XmlElement In SwXml.FindChildElementsByName(xmlFinal, last_name)
                If SwXml.GetAttributeString(xmlChild, strAttributeName) = strAttributeValue Then
                    ' FOUND IT!
                    Return xmlChild
                End If
            Next

            ' FAILING THAT, return the second-to-last xmlElement, LAST_NAME will be
            ' a NEW element you need to insert into the DOM
            Return xmlFinal
        End Function

        ''' <summary>
        ''' Returns the InnerText of the resolved element, which joins any nested text.
        ''' strDefaultValue is returned only when the path does not resolve.
        ''' </summary>
        Public Shared Function GetPropertyString(xmlProperties As System.Xml.XmlElement, _
                ByVal strPropertyPath As String, _
                Optional ByVal strDefaultValue As String = "") As String

            Dim xmlFound As System.Xml.XmlElement = Aldenor.Xml.SwXml.XmlProperties.GetPropertyElement(xmlProperties, strPropertyPath)
            If xmlFound Is Nothing Then Return strDefaultValue
            Return xmlFound.InnerText

        End Function

        ''' <summary>
        ''' GetPropertyString is called without a default, so a missing path gives "" and
        ''' SwInteger.Parse supplies intDefaultValue.
        ''' </summary>
        Public Shared Function GetPropertyInteger(xmlProperties As System.Xml.XmlElement, _
                ByVal strPropertyPath As String, _
                Optional ByVal intDefaultValue As Integer = 0) As Integer

            Dim strValue As String = Aldenor.Xml.SwXml.XmlProperties.GetPropertyString(xmlProperties, strPropertyPath)
            Return SwInteger.Parse(strValue, intDefaultValue, "")
        End Function

        ''' <summary>
        ''' A missing path supplies the text of boolDefault, "True" or "False", to SwBoolean.Parse.
        ''' </summary>
        Public Shared Function GetPropertyBoolean(xmlProperties As System.Xml.XmlElement, _
            ByVal strPropertyPath As String, Optional ByVal boolDefault As Boolean = False) As Boolean
            Dim strValue As String = Aldenor.Xml.SwXml.XmlProperties.GetPropertyString(xmlProperties, strPropertyPath, boolDefault.ToString)
            Return SwBoolean.Parse(strValue)
        End Function


        ''' <summary>
        ''' An &lt;rgb&gt; child wins when its radix attribute is "16" or absent, and it is read by
        ''' SwColor.FromHexPairTriplet. Any other radix falls through to a &lt;name&gt; child read
        ''' by Color.FromName. With neither child, colorDefault is returned. Example: &lt;rgb
        ''' radix="10"&gt; beside &lt;name&gt;Red&lt;/name&gt; gives the named colour.
        ''' </summary>
        Public Shared Function GetPropertyColor(xmlProperties As System.Xml.XmlElement, _
                ByVal strPropertyPath As String, ByVal colorDefault As System.Drawing.Color) As System.Drawing.Color

            Dim xmlFound As System.Xml.XmlElement = Aldenor.Xml.SwXml.XmlProperties.GetPropertyElement(xmlProperties, strPropertyPath)
            If xmlFound Is Nothing Then Return colorDefault

            Dim xmlRGB As System.Xml.XmlElement = FindChildElementByName(xmlFound, "rgb")
            If Not xmlRGB Is Nothing Then
                Select Case SwXml.GetAttributeString(xmlRGB, "radix")
                    Case "16", ""
                        ' Return the color
                        Return SwColor.FromHexPairTriplet(xmlRGB.InnerText)
                    Case Else
                        Exit Select
                End Select
            End If

            Dim xmlName As System.Xml.XmlElement = FindChildElementByName(xmlFound, "name")
            If xmlName Is Nothing Then Return colorDefault

            Return System.Drawing.Color.FromName(xmlName.InnerText)
        End Function

        Public Shared Function GetPropertyFont(xmlProperties As System.Xml.XmlElement, _
                ByVal strPropertyPath As String, ByVal fontDefault As Aldenor.Drawing.SwFont) As Aldenor.Drawing.SwFont

            ' fontFound starts as fontDefault.Clone rather than fontDefault itself, and each
            ' setter below writes to fontFound. With no default, a new SwFont is the base.
            Dim fontFound As New Aldenor.Drawing.SwFont
            If Not fontDefault Is Nothing Then fontFound = fontDefault.Clone

            Dim xmlFound As System.Xml.XmlElement = Aldenor.Xml.SwXml.XmlProperties.GetPropertyElement(xmlProperties, strPropertyPath)
            If xmlFound Is Nothing Then Return fontFound

            ' Each value reads a one-segment path under the resolved element and falls back to the
            ' current value of fontFound. A font element that lists only <size> keeps the
            ' default's name and styles.
            fontFound.FontName = Aldenor.Xml.SwXml.XmlProperties.GetPropertyString(xmlFound, "name", fontFound.FontName)
            fontFound.FontSize = Aldenor.Xml.SwXml.XmlProperties.GetPropertyInteger(xmlFound, "size", fontFound.FontSize)
            fontFound.FontBold = Aldenor.Xml.SwXml.XmlProperties.GetPropertyBoolean(xmlFound, "bold", fontFound.FontBold)
            fontFound.FontItalics = Aldenor.Xml.SwXml.XmlProperties.GetPropertyBoolean(xmlFound, "italics", fontFound.FontItalics)
            fontFound.FontUnderline = Aldenor.Xml.SwXml.XmlProperties.GetPropertyBoolean(xmlFound, "underline", fontFound.FontUnderline)
            Return fontFound
        End Function

    End Class

    ''' <summary>
    ''' Filter callback used by SaveObjectToXml and LoadObjectFromXml. The flag arrives True and
    ''' ByRef, and setting it to False excludes that property. Only properties pass through it, not
    ''' fields.
    ''' </summary>
    Public Delegate Sub CheckProperty(propInfo As System.Reflection.PropertyInfo, ByRef boolIncludeProperty As Boolean)

End Class

End Namespace
