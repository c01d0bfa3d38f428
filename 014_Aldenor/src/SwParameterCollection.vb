' Holds named string parameters in a keyed Visual Basic Collection and offers typed lookups over
' them. Items enter through the Add overloads, and every factory (XML, delimited string, array,
' list, DataRow) builds its collection by calling them. Items leave through Remove, Clear,
' enumeration, the indexers and the string and XML serializers. The name-based getters scan items
' and compare lowercased names, returning the first match. The collection's own keys come from
' whatever Add was given, so keyed and scanned lookups agree only when each key equals its
' parameter name. Add reports failure as a returned message rather than an exception, and an empty
' string means success.
Imports System.Collections.Generic
Imports Aldenor.Types
Imports System.Text
Imports System.Xml
Imports System.Data

Public Class SwParameterCollection
    Implements IEnumerable


    ''' <summary>
    ''' Backing store: a Visual Basic Collection, which is indexed from 1 and matches string keys
    ''' without regard to case, so "Name" and "name" count as one key.
    ''' </summary>
    Dim mcoll As Collection

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        Me.mcoll = New Collection()
    End Sub
#End Region

#Region "Collection-Like"

    Public ReadOnly Property Count() As Integer
        Get
            Return Me.mcoll.Count()
        End Get
    End Property

    ''' <summary>
    ''' Uses the parameter name as the key. It returns an empty string on success and a message for
    ''' a null item or a key already present. The Contains check runs first so that a duplicate is
    ''' reported as a readable message rather than as the exception Collection.Add would raise.
    ''' </summary>
    Public Function Add(ByVal objItem As SwParameter) As String
        Dim strError As String = String.Empty
        If objItem Is Nothing Then
            strError = "Item cannot be null"
            Return strError
        End If

        If (Me.mcoll.Contains(objItem.ParameterName)) Then
            Return String.Format("Item '{0}' already exists in the parameter list", objItem.ParameterName)
        End If

        Try
            Me.mcoll.Add(objItem, objItem.ParameterName)
        Catch e As Exception
            strError = e.Message
        End Try
        Return strError
    End Function

    ''' <summary>
    ''' Builds the SwParameter and defers to the single-argument Add, so the parameter name becomes
    ''' the key.
    ''' </summary>
    Public Function Add(strParameterName As String, strParameterValue As String) As String
        Return Me.Add(New SwParameter(strParameterName, strParameterValue))
    End Function

    ''' <summary>
    ''' Lets the caller choose a key that differs from the parameter name. The name-based getters
    ''' below ignore this key and scan by ParameterName, so a mismatched key is only reachable
    ''' through the string indexer and Remove(String).
    ''' </summary>
    Public Function Add(ByVal objItem As SwParameter, ByVal strKey As String) As String
        Dim strError As String = String.Empty
        If objItem Is Nothing Then
            Return "Item cannot be null"
        End If

        Try

            If Me.mcoll.Contains(strKey) Then
                Return String.Format("Item '{0}' already exists in the parameter list", strKey)
            End If

            Me.mcoll.Add(objItem, strKey)
        Catch e As Exception
            strError = e.Message
        End Try
        Return strError
    End Function

    ''' <summary>
    ''' Matches by reference, not by name, and removes only the first position holding that exact
    ''' object. It returns False when the object is not stored.
    ''' </summary>
    Public Function Remove(ByVal objItem As SwParameter) As Boolean
        Dim n = Me.mcoll.Count
        For i As Integer = 1 To n
            If DirectCast(mcoll.Item(i), SwParameter) Is objItem Then
                Me.mcoll.Remove(i)
                Return True
            End If
        Next
        Return False
    End Function

    Public Function Remove(ByVal strKey As String) As Boolean
        Try
            ' Collection.Remove throws for an unknown key, and the catch turns that into False.
            Me.mcoll.Remove(strKey)
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As SwParameter
        Get
            ' Positions run from 1 to Count. Anything outside that range, including 0 and
            ' negatives, yields Nothing instead of an exception.
            If (intIndex <= 0 Or intIndex > Me.mcoll.Count()) Then
                Return Nothing
            End If
            Return DirectCast(Me.mcoll.Item(intIndex), SwParameter)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal strKey As String) As SwParameter
        Get

            ' Key lookup is case-insensitive, and a missing key yields Nothing rather than the
            ' exception Collection.Item would raise.
            If Not Me.mcoll.Contains(strKey) Then
                Return Nothing
            End If

            Try
                Return DirectCast(Me.mcoll.Item(strKey), SwParameter)
            Catch e As Exception
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Enumerates stored items in insertion order, which fixes the order used by ToXml and both
    ''' ToString methods.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me.mcoll.GetEnumerator()
    End Function

    Public Sub Clear()
        Me.mcoll.Clear()
    End Sub

#End Region


#Region "Xml"

    Function ToXml(xmlDoc As XmlDocument, _
                   ByVal strCollectionNodeName As String, _
                   ByVal strParameterNodeName As String) As XmlElement
        ' Creates one element named by strCollectionNodeName and appends one child per parameter,
        ' each built by SwParameter.ToXml with strParameterNodeName. The returned element is not
        ' attached to xmlDoc.
        Dim xmlParent As XmlElement = xmlDoc.CreateElement(strCollectionNodeName)
        For Each objParameter As SwParameter In Me
            xmlParent.AppendChild(objParameter.ToXml(xmlDoc, strParameterNodeName))
        Next
        Return xmlParent
    End Function

    ''' <summary>
    ''' Reads only direct children. Text and comment nodes, and elements with any other name, are
    ''' skipped, and names are compared case-insensitively. Parsing stops at the first parse error
    ''' or duplicate name, returning Nothing with the message left in strError.
    ''' </summary>
    Public Shared Function ParseXml(ByVal xmlParent As XmlElement, ByRef strError As String, Optional ByVal strParameterNodeName As String = "parameter") As SwParameterCollection
        Dim objCollection As New SwParameterCollection()
        For Each xmlNode As XmlNode In xmlParent.ChildNodes
            Dim xmlChild As XmlElement = TryCast(xmlNode, XmlElement)
            If xmlChild Is Nothing Then Continue For
            Select Case LCase(xmlChild.Name)
                Case strParameterNodeName.ToLower
                    Dim objParameter As SwParameter = SwParameter.ParseXml(xmlChild, strError)
                    If strError <> "" Then
                        Return Nothing
                    End If
                    strError = objCollection.Add(objParameter, objParameter.ParameterName)
                    If strError <> "" Then Return Nothing
            End Select
        Next
        Return objCollection
    End Function

#End Region


#Region "Factory Methods"

    Public Shared Function FromString(ByVal strParameterPairList As String, _
                                       ByVal strSeparator As String, _
                                       Optional ByVal strSubSeparator As String = "=", _
                                       Optional ByVal boolDecodeValues As Boolean = False) As SwParameterCollection
        ' Empty entries are dropped, so "a=1;;b=2;" split on ";" yields two pairs, "a=1" and
        ' "b=2".
        Dim arrPairs As String() = strParameterPairList.Split(New String() {strSeparator}, StringSplitOptions.RemoveEmptyEntries)
        Return SwParameterCollection.FromStringArray(arrPairs, strSubSeparator, boolDecodeValues)
    End Function


    Public Shared Function FromStringArray(strParameterPairs As String(), _
                                          Optional ByVal strSubSeparator As String = "=", _
                                          Optional ByVal boolDecodeValues As Boolean = False) As SwParameterCollection
        Dim collection As New SwParameterCollection()
        For Each strParamPair As String In strParameterPairs
            Dim param As SwParameter = SwParameter.FromString(strParamPair, strSubSeparator, boolDecodeValues)
            ' The message from Add is discarded, so when a name repeats, the first occurrence
            ' stays and later ones are silently dropped.
            collection.Add(param, param.ParameterName)
        Next
        Return collection
    End Function

    Public Shared Function FromListOfString(strParameterPairs As List(Of String)) As SwParameterCollection
        Dim collection As New SwParameterCollection()
        For Each strParamPair As String In strParameterPairs
            ' Always splits on "=" without decoding. Repeated names keep the first occurrence, as
            ' in FromStringArray.
            Dim param As SwParameter = SwParameter.FromString(strParamPair, "=", False)
            collection.Add(param, param.ParameterName)
        Next
        Return collection
    End Function

    Public Shared Function FromDataRow(ByVal dr As DataRow, _
                                       ByVal boolIgnoreEmptyValues As Boolean) As SwParameterCollection
        Dim collection As New SwParameterCollection()
        For Each objColumn As DataColumn In dr.Table().Columns
            ' DBNull.ToString returns an empty string, so with boolIgnoreEmptyValues set, null
            ' columns are skipped along with empty ones.
            Dim strValue As String = dr(objColumn).ToString()
            If boolIgnoreEmptyValues AndAlso String.Equals(strValue, String.Empty) Then
                ' don't add it
            Else
                ' Each column name becomes both the parameter name and its key.
                collection.Add(objColumn.ColumnName, strValue)
            End If
        Next
        Return collection
    End Function


#End Region


#Region "ToStringMethods"

    Public Function ToString(Optional ByVal strSeparator As String = ";") As String
        Dim strb As New StringBuilder()
        For Each objParam As SwParameter In Me
            ' The separator goes only between items, so items a=1 and b=2 give "a=1;b=2" with no
            ' trailing separator.
            If (strb.Length > 0) Then
                strb.Append(strSeparator)
            End If
            strb.Append(objParam.ToString())
        Next
        Return strb.ToString()
    End Function

    Public Function ToStringEncoded(Optional ByVal strSeparator As String = ";") As String
        Dim strb As New StringBuilder()
        For Each objParam As SwParameter In Me
            If (strb.Length > 0) Then
                strb.Append(strSeparator)
            End If
            ' Same joining as ToString, but each item supplies its encoded form.
            strb.Append(objParam.ToStringEncoded())
        Next
        Return strb.ToString()
    End Function

    Public Function ToStringArray() As String()
        ' An empty collection gives New String(-1), which is a zero-length array. Positions 1..n
        ' of the collection map to array slots 0..n-1.
        Dim arr As String() = New String(Me.Count() - 1) {}
        Dim n As Integer = Me.mcoll.Count
        For i As Integer = 1 To n
            arr(i - 1) = Me.Item(i).ToString()
        Next
        Return arr
    End Function

#End Region

#Region "Common Methods"

    Public Function ParameterExists(ByVal strParameterName As String) As Boolean
        For Each objParameter As SwParameter In Me.mcoll
            ' Linear scan comparing lowercased names; the first item whose name matches wins. The
            ' same pattern is repeated in each getter below.
            If Equals(objParameter.ParameterName.ToLower(), strParameterName.ToLower()) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function GetParameter(ByVal strParameterName As String) As SwParameter
        For Each objParameter As SwParameter In Me.mcoll
            If Equals(objParameter.ParameterName.ToLower(), strParameterName.ToLower()) Then
                Return objParameter
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A missing name returns strDefaultValue. A present name with an empty value returns that
    ''' empty value, not the default.
    ''' </summary>
    Public Function GetParameterValue(ByVal strParameterName As String, _
                                      Optional ByVal strDefaultValue As String = "") As String
        For Each objParameter As SwParameter In Me.mcoll
            If Equals(objParameter.ParameterName.ToLower(), strParameterName.ToLower()) Then
                Return objParameter.ParameterValue
            End If
        Next
        Return strDefaultValue
    End Function

    Public Function GetParameterString(ByVal strParameterName As String, _
                                       Optional ByVal strDefaultValue As String = "") As String
        Return GetParameterValue(strParameterName, strDefaultValue)
    End Function

    Public Function GetParameterBoolean(ByVal strParameterName As String, _
                                        Optional ByVal boolIfNotFound As Boolean = False, _
                                        Optional ByVal boolTreatEmptyAsTrue As Boolean = False) As Boolean
        For Each objParameter As SwParameter In Me.mcoll
            If Equals(objParameter.ParameterName.ToLower(), strParameterName.ToLower()) Then
                ' Lets a bare flag whose value is empty count as set. Otherwise the value is
                ' handed to SwBoolean.Parse, and boolIfNotFound applies only when the name is
                ' absent.
                If Equals(objParameter.ParameterValue, String.Empty) AndAlso boolTreatEmptyAsTrue Then
                    Return True
                End If
                Return SwBoolean.Parse(objParameter.ParameterValue)
            End If
        Next
        Return boolIfNotFound
    End Function

    Public Function GetParameterInteger(ByVal strParameterName As String, _
                                       Optional ByVal intDefaultValue As Integer = 0) As Integer
        For Each objParameter As SwParameter In Me.mcoll
            If Equals(objParameter.ParameterName.ToLower(), strParameterName.ToLower()) Then
                ' The default is handed on to SwInteger.Parse, which decides the result for
                ' unparseable text. Here it is used directly only when the name is absent.
                Return SwInteger.Parse(objParameter.ParameterValue, intDefaultValue, "")
            End If
        Next
        Return intDefaultValue
    End Function

    Public Function GetParameterDouble(ByVal strParameterName As String, _
                                       Optional ByVal dblDefaultValue As Double = 0) As Double
        For Each objParameter As SwParameter In Me.mcoll
            If Equals(objParameter.ParameterName.ToLower(), strParameterName.ToLower()) Then
                Return SwDouble.Parse(objParameter.ParameterValue, dblDefaultValue, False)
            End If
        Next
        Return dblDefaultValue
    End Function

    Public Function GetParameterDate(ByVal strParameterName As String) As Date
        For Each objParameter As SwParameter In Me.mcoll
            If Equals(objParameter.ParameterName.ToLower(), strParameterName.ToLower()) Then
                ' When the name is absent the result is SwDate.EmptyDate. Otherwise it is whatever
                ' SwDate.Parse returns.
                Return SwDate.Parse(objParameter.ParameterValue, False)
            End If
        Next
        Return SwDate.EmptyDate
    End Function

    Public Function GetParameterDateEnUs(ByVal strParameterName As String) As Date
        Dim strTimestamp As String = GetParameterString(strParameterName, "")
        If Equals(strTimestamp, String.Empty) Then
            Return SwDate.EmptyDate()
        End If
        Dim dt As Date = Nothing

        ' Fixes an en-US culture with "/" and ":" separators and explicit patterns, so the result
        ' does not depend on the machine's regional settings.
        Dim cultureInfo As Global.System.Globalization.CultureInfo = Global.System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        cultureInfo.DateTimeFormat.DateSeparator = "/"
        cultureInfo.DateTimeFormat.TimeSeparator = ":"
        cultureInfo.DateTimeFormat.ShortDatePattern = "M/d/yyyy"
        cultureInfo.DateTimeFormat.LongTimePattern = "h:mm:ss tt"
        cultureInfo.DateTimeFormat.FullDateTimePattern = "M/d/yyyy h:mm:ss tt"

        ' A general parse is tried first, then an exact match on "M/d/yyyy h:mm:ss tt". If both
        ' fail, or the value is missing or empty, the result is SwDate.EmptyDate.
        If Date.TryParse(strTimestamp, cultureInfo, Global.System.Globalization.DateTimeStyles.None, dt) Then
            Return dt
        ElseIf Date.TryParseExact(strTimestamp, "M/d/yyyy h:mm:ss tt", cultureInfo, System.Globalization.DateTimeStyles.None, dt) Then
            Return dt
        End If
        Return SwDate.EmptyDate
    End Function
    Public Function GetParameterGuid(ByVal strParameterName As String) As Guid
        Dim strValue As String = GetParameterValue(strParameterName, "")
        If Equals(strValue, String.Empty) Then
            Return Guid.Empty
        End If
        ' The Guid constructor throws on malformed text, and the catch turns that, like a missing
        ' or empty value, into Guid.Empty.
        Try
            Return New Guid(strValue)
        Catch e As Exception
            Return Guid.Empty
        End Try
    End Function

    Public Sub SetParameterValue(ByVal strParameterName As String, _
                                 ByVal strValue As String)
        Dim objParameter As SwParameter = Nothing
        ' The case-insensitive scan and the case-insensitive key lookup agree only when the item's
        ' key equals its name. A match is updated in place, keeping its position; otherwise a new
        ' parameter is appended at the end.
        If Me.ParameterExists(strParameterName) Then
            objParameter = Me.Item(strParameterName)
            objParameter.ParameterValue = strValue
        Else
            objParameter = New SwParameter(strParameterName, strValue)
            Me.Add(objParameter)
        End If
    End Sub

    Public Shared Function SetParameterValue(ByVal strParameterList As String, _
                                             ByVal strParameterName As String, _
                                             ByVal strValue As String, _
                                             Optional ByVal strSeparator As String = ";") As String
        ' Parses the delimited list, applies the change and serializes again, always joining with
        ' ";" whatever separator the input used.
        Dim list As SwParameterCollection = SwParameterCollection.FromString(strParameterList, strSeparator, "=", False)
        list.SetParameterValue(strParameterName, strValue)
        Return list.ToString(";")
    End Function

#End Region


End Class
