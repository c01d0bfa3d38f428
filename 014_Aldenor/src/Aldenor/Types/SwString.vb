' Text helpers grouped by region. They build SQL literals; escape text for XML, HTML and CSV;
' search, cut and pad text and change its case; write English plural words; format numbers and
' byte counts; parse and compare names with numbers and version numbers; split lists; and hash and
' TripleDES-encrypt text. Nearly every helper first passes its input through StrNotNull, so a
' Nothing argument behaves like "". SQL values flow from StrSqlParam or StrSqlWhereParam into the
' private StrSqlValue, which picks StrSql, StrSqlDate or an invariant-culture number by type. All
' encryption helpers get their cipher from TripleDesProvider.
Imports System.Globalization

Namespace Aldenor.Types

    ''' <summary>
    ''' String helpers. A module, so files that import Aldenor.Types can call them unqualified.
    ''' Positions taken by StrReplaceSubstr and StrReplaceChar are 1-based, as in Mid.
    ''' </summary>
    Public Module SwString

        Public Const crlf As String = vbCrLf

        ''' <summary>
        ''' Selects which name list StandardListOf returns.
        ''' </summary>
        Public Enum StandardListNames
            DayOfWeek
            MonthOfYear
        End Enum

#Region " IIf / casts "

        ''' <summary>
        ''' A String-typed choice; inside this module an unqualified IIf resolves here before
        ''' Interaction.IIf, so results need no cast from Object. Both arguments are computed before
        ''' the call.
        ''' </summary>
        Public Function IIf(ByVal bool As Boolean, ByVal strTrue As String, ByVal strFalse As String) As String
            If bool Then Return strTrue
            Return strFalse
        End Function

        Public Function SafeCast(ByVal value As Object, Optional ByVal strDefault As String = "") As String
            Try
                If value Is Nothing OrElse IsDBNull(value) Then Return strDefault
                ' CStr follows VB conversion rules, so a Date gives its current-culture text and
                ' True gives "True"; a type with no conversion throws, and the catch returns
                ' strDefault.
                Return CStr(value)
            Catch ex As Exception
                Return strDefault
            End Try
        End Function

        Public Function StrNotNull(ByVal value As Object) As String
            ' Used throughout the module to turn Nothing or DBNull into "" before string methods
            ' run on the value.
            Return SafeCast(value, String.Empty)
        End Function

        Public Function ToUpper(ByVal str As String, ByVal boolToUpper As Boolean) As String
            If boolToUpper Then Return str.ToUpper
            Return str
        End Function

        Public Function StrEither(ByVal strFirst As String, ByVal strSecond As String) As String
            ' VB "<>" treats Nothing as "", so a Nothing first string also yields strSecond.
            If strFirst <> String.Empty Then Return strFirst
            Return strSecond
        End Function

        Public Function StrFirstNonEmpty(ByVal dr As DataRow, ByVal strColumnNames() As String) As String
            For Each strColumn As String In strColumnNames
                ' Every name must be a column of the row, since the indexer runs before SafeCast's
                ' Try; DBNull cells read as "" and are skipped.
                Dim strValue As String = SafeCast(dr(strColumn), String.Empty)
                If strValue <> String.Empty Then Return strValue
            Next
            Return String.Empty
        End Function

        Public Function StrToBoolean(ByVal strValue As String, Optional ByRef strWarning As String = "") As Boolean
            strWarning = String.Empty
            ' Nothing becomes "" and counts as False with no warning; matching ignores case and
            ' surrounding white space, and "-1" is accepted because VB stores True as -1.
            Select Case StrNotNull(strValue).Trim.ToLower
                Case "true", "yes", "y", "t", "on", "1", "-1"
                    Return True
                Case "false", "no", "n", "f", "off", "0", ""
                    Return False
                Case Else
                    ' Any other text also returns False, but strWarning quotes the original
                    ' untrimmed value, so a bad entry can be told apart from a real False.
                    strWarning = "'" & strValue & "' is not a boolean value"
                    Return False
            End Select
        End Function

#End Region

#Region " SQL "

        ''' <summary>
        ''' Quotes text for SQL: apostrophes are doubled, so O'Neil gives 'O''Neil'.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function StrSql(ByVal str As String) As String
            ' As an extension method it can be called as text.StrSql(); Nothing gives two bare
            ' apostrophes.
            Return "'" & StrNotNull(str).Replace("'", "''") & "'"
        End Function

        Public Function StrSql(ByVal str As String, ByVal intMaxLength As Integer) As String
            ' The cap applies before quoting, so doubled apostrophes can make the literal longer:
            ' "O'Neil" with 2 keeps "O'" and gives 'O'''.
            Return StrSql(StrLeft(StrNotNull(str), intMaxLength))
        End Function

        ''' <summary>
        ''' Access takes True/False; other databases 1/0.
        ''' </summary>
        Public Function StrSql(ByVal bool As Boolean, ByVal boolUseMsAccessFormat As Boolean) As String
            If boolUseMsAccessFormat Then Return IIf(bool, "True", "False")
            Return IIf(bool, "1", "0")
        End Function

        Public Function StrSqlTrim(ByVal str As Object) As String
            ' Any object is accepted, turned into text by StrNotNull, then trimmed and quoted.
            Return StrSql(StrNotNull(str).Trim)
        End Function

        ''' <summary>
        ''' Access gives #M/d/yyyy HH:mm:ss#; other databases 'yyyy-MM-dd HH:mm:ss'. The empty date
        ''' gives Null.
        ''' </summary>
        Public Function StrSqlDate(ByVal dt As Date, ByVal boolUseMsAccessFormat As Boolean) As String
            ' SwDate.IsEmptyDate decides; such a date becomes the bare keyword Null, without
            ' quotes.
            If SwDate.IsEmptyDate(dt) Then Return "Null"
            If boolUseMsAccessFormat Then Return StrSqlDateAccess(dt)
            ' The invariant culture keeps digits and separators fixed whatever the machine's
            ' regional settings.
            Return "'" & dt.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
        End Function

        Public Function StrSqlDateAccess(ByVal dt As Date) As String
            ' In a custom format "/" and ":" stand for the culture's separators, so the invariant
            ' culture is what keeps them a slash and a colon.
            Return "#" & dt.ToString("M/d/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "#"
        End Function

        ''' <summary>
        ''' One value of a VALUES or SET list, followed by ", " unless boolLast.
        ''' </summary>
        Public Function StrSqlParam(ByVal value As Object, Optional ByVal boolLast As Boolean = False) As String
            ' Through this overload dates and Booleans use the non-Access forms, because
            ' StrSqlValue is given False.
            Return StrSqlValue(value, False) & IIf(boolLast, "", ", ")
        End Function

        Public Function StrSqlParam(ByVal value As Object, ByVal intMaxLength As Integer, ByVal boolLast As Boolean) As String
            ' Only strings are cut, and before quoting; other types pass through whole.
            If TypeOf value Is String Then value = StrLeft(CStr(value), intMaxLength)
            Return StrSqlParam(value, boolLast)
        End Function

        Public Function StrSqlParam(ByVal dt As Date, ByVal boolUseMsAccessFormat As Boolean, ByVal boolLast As Boolean) As String
            Return StrSqlDate(dt, boolUseMsAccessFormat) & IIf(boolLast, "", ", ")
        End Function

        Public Function StrSqlParam(ByVal bool As Boolean, ByVal boolLast As Boolean, ByVal boolUseMsAccessFormat As Boolean) As String
            Return StrSql(bool, boolUseMsAccessFormat) & IIf(boolLast, "", ", ")
        End Function

        Public Function StrSqlWhereParam(ByVal value As Object) As String
            Return StrSqlValue(value, False)
        End Function

        ''' <summary>
        ''' The order matters: Date and Enum are tested before IFormattable, which both implement,
        ''' so a date gets a SQL date literal and an enum its number rather than its name.
        ''' </summary>
        Private Function StrSqlValue(ByVal value As Object, ByVal boolUseMsAccessFormat As Boolean) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return "Null"
            If TypeOf value Is String OrElse TypeOf value Is Char OrElse TypeOf value Is Guid Then Return StrSql(value.ToString)
            If TypeOf value Is Date Then Return StrSqlDate(CDate(value), boolUseMsAccessFormat)
            If TypeOf value Is Boolean Then Return StrSql(CBool(value), boolUseMsAccessFormat)
            ' CLng gives the underlying value, for example 2 for the third member of an enum
            ' numbered from 0.
            If TypeOf value Is [Enum] Then Return CLng(value).ToString(CultureInfo.InvariantCulture)
            ' Numbers are formatted with the invariant culture, so 1.5 is written "1.5" even where
            ' the local decimal separator is a comma.
            If TypeOf value Is IFormattable Then Return CType(value, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
            ' Anything else is quoted as its ToString text.
            Return StrSql(value.ToString)
        End Function

        Public Function StrSqlErrorMsg(ByVal strMessage As String, ByVal strError As String, ByVal strSql As String) As String
            Dim strReturn As String = strMessage
            ' VB "<>" treats Nothing as "", so a missing error or SQL text just leaves that part
            ' out.
            If strError <> String.Empty Then strReturn &= ": " & strError
            If strSql <> String.Empty Then strReturn &= vbCrLf & vbCrLf & "SQL: " & strSql
            Return strReturn
        End Function

#End Region

#Region " Xml / Html / Csv "

        Public Function StrXml(ByVal value As Object) As String
            ' SecurityElement.Escape replaces <, >, &, the double quote and the apostrophe with
            ' XML entities.
            Return System.Security.SecurityElement.Escape(StrNotNull(value))
        End Function

        Public Function StrHtmlEncode(ByVal str As String, Optional ByVal boolConvertNewLines As Boolean = False, Optional ByVal boolConvertSpaces As Boolean = False) As String
            Dim strReturn As String = System.Net.WebUtility.HtmlEncode(StrNotNull(str))
            ' Each pair of spaces becomes "&nbsp; ", so runs of spaces keep their width in HTML; a
            ' tab becomes four non-breaking spaces.
            If boolConvertSpaces Then strReturn = strReturn.Replace("  ", "&nbsp; ").Replace(vbTab, "&nbsp;&nbsp;&nbsp;&nbsp;")
            ' CRLF is replaced before the lone LF and CR, so a Windows line break gives one <br/>
            ' rather than two.
            If boolConvertNewLines Then strReturn = strReturn.Replace(vbCrLf, "<br/>").Replace(vbLf, "<br/>").Replace(vbCr, "<br/>")
            Return strReturn
        End Function

        ''' <summary>
        ''' "c9" gives Courier New 9pt; the letter picks the family (a Arial, c Courier New, t Times
        ''' New Roman, v Verdana), the number the point size.
        ''' </summary>
        Public Function StrHtmlStyleString(ByVal strStyle As String) As String
            Dim strFamily As String
            ' An empty or Nothing style gives "" here and so falls through to Arial.
            Select Case StrLeft(strStyle, 1).ToLower
                Case "c" : strFamily = "Courier New"
                Case "t" : strFamily = "Times New Roman"
                Case "v" : strFamily = "Verdana"
                Case Else : strFamily = "Arial"
            End Select
            Dim strSize As String = Mid(strStyle, 2)
            ' A one-letter style yields only the family; the text after the letter is used as the
            ' size as given.
            If strSize = String.Empty Then Return "font-family: " & strFamily
            Return "font-family: " & strFamily & "; font-size: " & strSize & "pt"
        End Function

        ''' <summary>
        ''' Quotes a CSV field when it holds a comma, quote or line break; quotes are doubled.
        ''' </summary>
        Public Function StrCsv(ByVal str As String) As String
            str = StrNotNull(str)
            ' Plain fields come back unquoted; only these four characters force quoting.
            If str.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return str
            ' She said "hi" becomes "She said ""hi""" inside outer quotes.
            Return """" & str.Replace("""", """""") & """"
        End Function

#End Region

#Region " Left / Right / Find "

        Public Function StrLeft(ByVal str As String, ByVal intLength As Integer) As String
            str = StrNotNull(str)
            ' A zero or negative length gives "", and a length past the end gives the whole text.
            If intLength <= 0 Then Return String.Empty
            If intLength >= str.Length Then Return str
            Return str.Substring(0, intLength)
        End Function

        Public Function StrRight(ByVal str As String, ByVal intLength As Integer) As String
            str = StrNotNull(str)
            If intLength <= 0 Then Return String.Empty
            If intLength >= str.Length Then Return str
            Return str.Substring(str.Length - intLength)
        End Function

        Public Function StrLeftBeforeString(ByVal str As String, ByVal strFind As String, Optional ByVal strDefault As String = "") As String
            Dim intPos As Integer = StrNotNull(str).IndexOf(strFind, StringComparison.Ordinal)
            ' The empty-find test is needed because IndexOf("") returns 0, which would otherwise
            ' give "" instead of strDefault; a Nothing str gives -1 here, so it never reaches
            ' Substring.
            If intPos < 0 OrElse strFind = String.Empty Then Return strDefault
            Return str.Substring(0, intPos)
        End Function

        Public Function StrLeftBeforeLastString(ByVal str As String, ByVal strFind As String, Optional ByVal strDefault As String = "") As String
            ' "a.b.c" with "." gives "a.b" here, and "c" from StrRightAfterLastString.
            Dim intPos As Integer = StrNotNull(str).LastIndexOf(strFind, StringComparison.Ordinal)
            If intPos < 0 OrElse strFind = String.Empty Then Return strDefault
            Return str.Substring(0, intPos)
        End Function

        Public Function StrRightAfterString(ByVal str As String, ByVal strFind As String, Optional ByVal strDefault As String = "") As String
            ' Returns the text after the first match: "key=a=b" with "=" gives "a=b".
            Dim intPos As Integer = StrNotNull(str).IndexOf(strFind, StringComparison.Ordinal)
            If intPos < 0 OrElse strFind = String.Empty Then Return strDefault
            Return str.Substring(intPos + strFind.Length)
        End Function

        Public Function StrRightAfterLastString(ByVal str As String, ByVal strFind As String, Optional ByVal strDefault As String = "") As String
            Dim intPos As Integer = StrNotNull(str).LastIndexOf(strFind, StringComparison.Ordinal)
            If intPos < 0 OrElse strFind = String.Empty Then Return strDefault
            Return str.Substring(intPos + strFind.Length)
        End Function

        ''' <summary>
        ''' Text between the first strStart and the next strEnd after it, or "" when either is missing.
        ''' </summary>
        Public Function StrSubStringBetween(ByVal str As String, ByVal strStart As String, ByVal strEnd As String) As String
            Dim strInside As String = String.Empty
            StrInsideDelimiters(str, strStart, strEnd, False, strInside)
            Return strInside
        End Function

        Public Function StrFindInsideDelimiters(ByVal str As String, ByVal strStart As String, ByVal strEnd As String) As String
            Return StrSubStringBetween(str, strStart, strEnd)
        End Function

        Public Function StrInsideDelimiters(ByVal str As String, ByVal strStart As String, ByVal strEnd As String, ByVal boolTrim As Boolean, ByRef strInside As String) As Boolean
            strInside = String.Empty
            Dim intStart As Integer = StrNotNull(str).IndexOf(strStart, StringComparison.Ordinal)
            If intStart < 0 Then Return False
            ' The end delimiter is searched for only after the start delimiter, so "[a][b]" with
            ' "[" and "]" gives "a".
            intStart += strStart.Length
            Dim intEnd As Integer = str.IndexOf(strEnd, intStart, StringComparison.Ordinal)
            ' When either delimiter is missing, strInside stays "" and False is returned, which
            ' StrSubStringBetween passes on as "".
            If intEnd < 0 Then Return False
            strInside = str.Substring(intStart, intEnd - intStart)
            If boolTrim Then strInside = strInside.Trim
            Return True
        End Function

        ''' <summary>
        ''' Returns the text before the first delimiter and removes it and the delimiter from str;
        ''' with no delimiter the whole text is returned and str becomes "".
        ''' </summary>
        Public Function StrStripValue(ByRef str As String, ByVal strDelimiter As String) As String
            str = StrNotNull(str)
            ' Repeated calls walk a list: "a,b,c" with "," returns "a" and leaves "b,c", then "b"
            ' leaving "c", then "c" leaving "".
            Dim intPos As Integer = str.IndexOf(strDelimiter, StringComparison.Ordinal)
            Dim strValue As String
            If intPos < 0 Then
                strValue = str
                str = String.Empty
            Else
                strValue = str.Substring(0, intPos)
                str = str.Substring(intPos + strDelimiter.Length)
            End If
            Return strValue
        End Function

        Public Function StrCharInSet(ByVal strChars As String, ByVal strSet As String) As Boolean
            If String.IsNullOrEmpty(strChars) OrElse String.IsNullOrEmpty(strSet) Then Return False
            ' True when any single character of strChars occurs anywhere in strSet; an empty or
            ' Nothing value on either side gives False.
            Return strChars.IndexOfAny(strSet.ToCharArray) >= 0
        End Function

        Public Function StrCharInSet(ByVal strChars As String, ByVal strSet() As String) As Boolean
            If strSet Is Nothing Then Return False
            ' The entries are joined, so every character of every entry counts as a member of the
            ' set.
            Return StrCharInSet(strChars, String.Join("", strSet))
        End Function

        Public Function StrStringInSet(ByVal str As String, ByVal strSet() As String, ByVal boolIgnoreCase As Boolean) As Boolean
            If strSet Is Nothing Then Return False
            For Each strEntry As String In strSet
                ' String.Compare is culture-aware here, and two Nothing values compare equal.
                If String.Compare(str, strEntry, boolIgnoreCase) = 0 Then Return True
            Next
            Return False
        End Function

        Public Function StrLike(ByVal str As String, ByVal strPattern As String) As Boolean
            ' VB Like patterns: ? matches one character, * any run, # one digit and [list] one of
            ' the listed characters.
            Return StrNotNull(str) Like strPattern
        End Function

        Public Function StrContainsBadCharMessage(ByVal str As String, ByVal strBadChars As String, ByVal strMessage As String) As String
            For Each c As Char In StrNotNull(str)
                ' Only the first bad character found is reported, in place of each "%c": "a/b"
                ' with bad characters "/\" and "Name may not hold %c" gives "Name may not hold /".
                If strBadChars.IndexOf(c) >= 0 Then Return strMessage.Replace("%c", c.ToString)
            Next
            Return String.Empty
        End Function

        Public Function StrCharIsIdentifierChar(ByVal c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c
        End Function

#End Region

#Region " Prefix / Suffix / Replace "

        Public Function StrEnsurePrefix(ByVal str As String, ByVal strPrefix As String) As String
            ' The check is case-sensitive, unlike StrEnsureSuffix, which ignores case by default.
            If StrNotNull(str).StartsWith(strPrefix, StringComparison.Ordinal) Then Return str
            Return strPrefix & str
        End Function

        Public Function StrEnsureNoPrefix(ByVal str As String, ByVal strPrefix As String) As String
            ' Only one copy of the prefix is removed, and an empty prefix leaves the text as it
            ' is.
            If strPrefix <> String.Empty AndAlso StrNotNull(str).StartsWith(strPrefix, StringComparison.Ordinal) Then Return str.Substring(strPrefix.Length)
            Return StrNotNull(str)
        End Function

        Public Function StrEnsureSuffix(ByVal str As String, ByVal strSuffix As String, Optional ByVal boolIgnoreCase As Boolean = True) As String
            Dim cmp As StringComparison = If(boolIgnoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
            ' With the default, "FILE.TXT" already counts as ending in ".txt" and is returned
            ' unchanged.
            If StrNotNull(str).EndsWith(strSuffix, cmp) Then Return str
            Return StrNotNull(str) & strSuffix
        End Function

        Public Function StrEnsureNoSuffix(ByVal str As String, ByVal strSuffix As String) As String
            If strSuffix <> String.Empty AndAlso StrNotNull(str).EndsWith(strSuffix, StringComparison.Ordinal) Then Return str.Substring(0, str.Length - strSuffix.Length)
            Return StrNotNull(str)
        End Function

        Public Function StrReplaceSubstr(ByVal str As String, ByVal intStart As Integer, ByVal intLength As Integer, ByVal strNew As String) As String
            str = StrNotNull(str)
            ' Positions are 1-based: "abcdef" from 3 for 2 with "XY" keeps "ab", inserts "XY" and
            ' resumes at 0-based index 4, giving "abXYef".
            Dim intAfter As Integer = intStart - 1 + intLength
            ' A length of 0 inserts ("abc", 2, 0, "X" gives "aXbc"), and a start past the end
            ' appends ("abc", 5, 1, "Z" gives "abcZ").
            Return StrLeft(str, intStart - 1) & strNew & If(intAfter < str.Length, str.Substring(intAfter), String.Empty)
        End Function

        Public Function StrReplaceChar(ByVal str As String, ByVal intPos As Integer, ByVal c As Char) As String
            Return StrReplaceSubstr(str, intPos, 1, c.ToString)
        End Function

        Public Function StrTrimWhitespace(ByVal str As String) As String
            ' Only spaces and tabs are trimmed; line breaks stay.
            Return StrNotNull(str).Trim(" "c, ControlChars.Tab)
        End Function

        Public Function StrAlphaNumerics(ByVal str As String) As String
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In StrNotNull(str)
                ' IsLetterOrDigit accepts letters and digits of any script, not just ASCII.
                If Char.IsLetterOrDigit(c) Then sb.Append(c)
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Drops control characters; tabs and line breaks only when asked.
        ''' </summary>
        Public Function StrRemoveUnprintableCharacters(ByVal str As String, ByVal boolRemoveTabs As Boolean, ByVal boolRemoveNewLines As Boolean) As String
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In StrNotNull(str)
                If c = ControlChars.Tab Then
                    If Not boolRemoveTabs Then sb.Append(c)
                ElseIf c = ControlChars.Cr OrElse c = ControlChars.Lf Then
                    If Not boolRemoveNewLines Then sb.Append(c)
                ElseIf Not Char.IsControl(c) Then
                    sb.Append(c)
                End If
            Next
            Return sb.ToString
        End Function

#End Region

#Region " Pad / Repeat / Case "

        Public Function StrRepeat(ByVal str As String, ByVal intCount As Integer) As String
            Dim sb As New System.Text.StringBuilder
            ' A count of zero or less gives "".
            For i As Integer = 1 To intCount
                sb.Append(str)
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Pads on the right to intLength; longer text is cut unless boolTruncate is False. An
        ''' empty pad string pads with spaces.
        ''' </summary>
        Public Function StrPad(ByVal str As String, ByVal intLength As Integer, Optional ByVal strPadChar As String = " ", Optional ByVal boolTruncate As Boolean = True) As String
            str = StrNotNull(str)
            If boolTruncate Then str = StrLeft(str, intLength)
            ' Only the first character of strPadChar is used: "abc", 5, "." gives "abc..".
            Return str.PadRight(intLength, PadChar(strPadChar))
        End Function

        Public Function StrPadRight(ByVal str As String, ByVal intLength As Integer, ByVal strPadChar As String) As String
            Return StrNotNull(str).PadRight(intLength, PadChar(strPadChar))
        End Function

        Public Function StrPadLeft(ByVal str As String, ByVal intLength As Integer, ByVal strPadChar As String) As String
            Return StrNotNull(str).PadLeft(intLength, PadChar(strPadChar))
        End Function

        Public Function StrPadCenter(ByVal str As String, ByVal intLength As Integer, ByVal strPadChar As String) As String
            str = StrNotNull(str)
            ' Odd padding puts the extra character on the right: "ab" padded to 5 gets one on the
            ' left and two on the right, " ab  ".
            Dim intLeft As Integer = Math.Max(0, (intLength - str.Length) \ 2)
            Return str.PadLeft(str.Length + intLeft, PadChar(strPadChar)).PadRight(intLength, PadChar(strPadChar))
        End Function

        Public Function StrPadZero(ByVal lngValue As Long, ByVal intDigits As Integer) As String
            ' Invariant digits with leading zeros: 42 with 5 gives "00042", and a longer number is
            ' not cut.
            Return lngValue.ToString(CultureInfo.InvariantCulture).PadLeft(intDigits, "0"c)
        End Function

        Private Function PadChar(ByVal strPadChar As String) As Char
            If String.IsNullOrEmpty(strPadChar) Then Return " "c
            Return strPadChar(0)
        End Function

        Public Function StrInitCaps(ByVal str As String) As String
            Dim chars() As Char = StrNotNull(str).ToLower.ToCharArray
            For i As Integer = 0 To chars.Length - 1
                ' The text is lowercased first, then each character at the start or after a
                ' non-letter-or-digit is raised: "o'neil-SMITH" gives "O'Neil-Smith".
                If i = 0 OrElse Not Char.IsLetterOrDigit(chars(i - 1)) Then chars(i) = Char.ToUpper(chars(i))
            Next
            Return New String(chars)
        End Function

        ''' <summary>
        ''' Splits a crammed name into words: "ThisIsAName" gives "This Is A Name", "ASDBlock" gives
        ''' "ASD Block", underscores become spaces.
        ''' </summary>
        Public Function StrUncram(ByVal str As String) As String
            str = StrNotNull(str).Replace("_", " ")
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To str.Length - 1
                Dim c As Char = str(i)
                ' No space is added at the start or after an existing space, so text that already
                ' has spaces does not get double spaces.
                If i > 0 AndAlso str(i - 1) <> " "c Then
                    Dim cPrev As Char = str(i - 1)
                    Dim boolNextLower As Boolean = i + 1 < str.Length AndAlso Char.IsLower(str(i + 1))
                    ' An upper-case letter starts a new word after a lower-case letter or a digit,
                    ' or after another capital when a lower-case letter follows it; this splits
                    ' "ASDBlock" before the B.
                    If Char.IsUpper(c) AndAlso (Char.IsLower(cPrev) OrElse Char.IsDigit(cPrev) OrElse (Char.IsUpper(cPrev) AndAlso boolNextLower)) Then
                        sb.Append(" "c)
                    ElseIf Char.IsDigit(c) AndAlso Char.IsLetter(cPrev) Then
                        sb.Append(" "c)
                    End If
                End If
                sb.Append(c)
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Removes white space: "Air Handler 1" gives "AirHandler1".
        ''' </summary>
        Public Function StrCram(ByVal str As String) As String
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In StrNotNull(str)
                ' Char.IsWhiteSpace also removes tabs and line breaks.
                If Not Char.IsWhiteSpace(c) Then sb.Append(c)
            Next
            Return sb.ToString
        End Function

#End Region

#Region " Plural / grammar "

        Public Function StrPlural(ByVal lngCount As Long) As String
            ' Every count other than 1, including 0 and negatives, takes "s".
            Return IIf(lngCount = 1, "", "s")
        End Function

        ''' <summary>
        ''' The count and the noun: StrPlural("file", 3) gives "3 files", StrPlural("file", 1) "1 file".
        ''' </summary>
        Public Function StrPlural(ByVal strNoun As String, ByVal lngCount As Long, Optional ByVal strSuffix As String = "s") As String
            ' A custom suffix handles other endings: StrPlural("box", 2, "es") gives "2 boxes",
            ' and a count of 0 gives "0 boxes".
            Return lngCount.ToString & " " & strNoun & IIf(lngCount = 1, "", strSuffix)
        End Function

        Public Function StrIsAre(ByVal lngCount As Long) As String
            Return IIf(lngCount = 1, "is", "are")
        End Function

        Public Function StrIsArePlural(ByVal lngCount As Long, ByVal strNoun As String, Optional ByVal strSuffix As String = "s") As String
            ' A count of 2 with "file" gives "are 2 files".
            Return StrIsAre(lngCount) & " " & StrPlural(strNoun, lngCount, strSuffix)
        End Function

        Public Function StrWasWere(ByVal lngCount As Long) As String
            Return IIf(lngCount = 1, "was", "were")
        End Function

        Public Function StrHasHave(ByVal lngCount As Long) As String
            Return IIf(lngCount = 1, "has", "have")
        End Function

        Public Function StrItThem(ByVal lngCount As Long) As String
            Return IIf(lngCount = 1, "it", "them")
        End Function

        Public Function StrItThey(ByVal lngCount As Long) As String
            Return IIf(lngCount = 1, "it", "they")
        End Function

#End Region

#Region " Numbers and formats "

        Public Function StrIsNumericEnUs(ByVal str As String) As Boolean
            Dim dbl As Double
            ' Float allows surrounding white space, a sign, a decimal point and an exponent, so
            ' "1,234.5e2" counts as numeric; SwGlobalization.USCulture supplies the separators.
            Return Double.TryParse(StrNotNull(str), NumberStyles.Float Or NumberStyles.AllowThousands, SwGlobalization.USCulture, dbl)
        End Function

        ''' <summary>
        ''' Formats with the VB6 Format function codes, e.g. "00" or "#,##0".
        ''' </summary>
        Public Function StrFormatVB6(ByVal value As Object, ByVal strFormat As String) As String
            Return Format(value, strFormat)
        End Function

        Public Function StrFormatCurrency(ByVal value As Object, Optional ByVal intDecimals As Integer = 2) As String
            ' Nothing and DBNull give "" before any formatting is tried.
            If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
            Try
                ' FormatCurrency uses the current culture's currency symbol; a value it cannot
                ' convert throws, and the catch returns the value unformatted.
                Return FormatCurrency(value, intDecimals)
            Catch ex As Exception
                Return StrNotNull(value)
            End Try
        End Function

        Public Function StrNumNotZero(ByVal dblValue As Double) As String
            If dblValue = 0 Then Return String.Empty
            Return dblValue.ToString
        End Function

        ''' <summary>
        ''' A fraction as percent: 0.125 with 1 decimal gives "12.5%"; zero gives "".
        ''' </summary>
        Public Function StrNumNotZeroPercent(ByVal dblFraction As Double, ByVal intDecimals As Integer) As String
            ' NaN is blanked along with zero.
            If dblFraction = 0 OrElse Double.IsNaN(dblFraction) Then Return String.Empty
            ' The value is multiplied by 100 before formatting, and the decimal separator follows
            ' the current culture.
            Return (dblFraction * 100).ToString("F" & intDecimals.ToString) & "%"
        End Function

        Public Function StrFormatByteCount(ByVal lngBytes As Long) As String
            ' "/" in VB is floating-point division, so fractions survive: 1536 bytes gives "1.5
            ' KB". Each unit starts at 1024 of the unit before it.
            If lngBytes < 1024 Then Return lngBytes.ToString & " bytes"
            If lngBytes < 1024L * 1024 Then Return (lngBytes / 1024).ToString("0.0") & " KB"
            If lngBytes < 1024L * 1024 * 1024 Then Return (lngBytes / 1024 / 1024).ToString("0.0") & " MB"
            Return (lngBytes / 1024 / 1024 / 1024).ToString("0.00") & " GB"
        End Function

        ''' <summary>
        ''' The count in kilobytes, rounded up, with group separators; callers add " KB".
        ''' </summary>
        Public Function StrFormatByteCountKB(ByVal lngBytes As Long) As String
            ' Ceiling rounds any partial kilobyte up: 1 byte gives "1", 1025 bytes "2" and 0 bytes
            ' "0".
            Return Math.Ceiling(lngBytes / 1024).ToString("#,##0")
        End Function

        Public Function StrFormatByteCountMB(ByVal lngBytes As Long) As String
            ' 1572864 bytes gives "1.5".
            Return (lngBytes / 1024 / 1024).ToString("#,##0.0")
        End Function

        Public Function StrFormatBps(ByVal dblBitsPerSecond As Double) As String
            ' The units step by 1000, not 1024, and "0.#" drops a zero tenth: 1500000 gives "1.5
            ' Mbps" and 2000 gives "2 Kbps".
            If dblBitsPerSecond >= 1000000000 Then Return (dblBitsPerSecond / 1000000000).ToString("0.#") & " Gbps"
            If dblBitsPerSecond >= 1000000 Then Return (dblBitsPerSecond / 1000000).ToString("0.#") & " Mbps"
            If dblBitsPerSecond >= 1000 Then Return (dblBitsPerSecond / 1000).ToString("0.#") & " Kbps"
            Return dblBitsPerSecond.ToString("0") & " bps"
        End Function

        ''' <summary>
        ''' North American numbers: 10 digits give "(555) 123-4567", 7 give "123-4567", a leading 1 is
        ''' dropped; digits beyond 10 are the extension, kept only when boolIncludeExtension. Text
        ''' with another digit count is returned unchanged.
        ''' </summary>
        Public Function StrFormatPhone(ByVal strPhone As String, ByVal boolIncludeExtension As Boolean) As String
            Dim strDigits As String = String.Empty
            For Each c As Char In StrNotNull(strPhone)
                If Char.IsDigit(c) Then strDigits &= c
            Next
            ' The 1 is dropped only when there are more than 10 digits: "1-555-123-4567" becomes
            ' 5551234567 and then "(555) 123-4567", while a 10-digit number starting with 1 keeps
            ' it.
            If strDigits.Length > 10 AndAlso strDigits.StartsWith("1") Then strDigits = strDigits.Substring(1)
            If strDigits.Length = 7 Then Return strDigits.Substring(0, 3) & "-" & strDigits.Substring(3)
            ' Eight or nine digits, or fewer than seven, return the input as typed.
            If strDigits.Length < 10 Then Return strPhone
            Dim strReturn As String = "(" & strDigits.Substring(0, 3) & ") " & strDigits.Substring(3, 3) & "-" & strDigits.Substring(6, 4)
            ' The twelve digits "555123456789" give "(555) 123-4567 x89" when the extension is
            ' wanted.
            If boolIncludeExtension AndAlso strDigits.Length > 10 Then strReturn &= " x" & strDigits.Substring(10)
            Return strReturn
        End Function

        Public Function StrHex(ByVal intValue As Integer, ByVal intDigits As Integer) As String
            ' Hex writes a negative number as eight two's-complement digits, and PadLeft never
            ' shortens, so intDigits is only a minimum.
            Return Hex(intValue).PadLeft(intDigits, "0"c)
        End Function

        Public Function StrFromHex(ByVal strHex As String, ByVal intDefault As Integer) As Integer
            Try
                ' "FFFFFFFF" reads as -1, since the digits fill all 32 bits; text that is not hex
                ' throws, and the catch returns intDefault.
                Return Convert.ToInt32(StrNotNull(strHex).Trim, 16)
            Catch ex As Exception
                Return intDefault
            End Try
        End Function

        ''' <summary>
        ''' Base 36 (0-9 then A-Z): 35 gives "Z", 36 gives "10".
        ''' </summary>
        Public Function StrHex36(ByVal lngValue As Long) As String
            Const strDigits As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            If lngValue = 0 Then Return "0"
            Dim strReturn As String = String.Empty
            ' Digits are built from the lowest up: 71 mod 36 is 35, giving "Z", then 71 \ 36 is 1,
            ' giving "1Z".
            Dim lngRest As Long = Math.Abs(lngValue)
            While lngRest > 0
                strReturn = strDigits(CInt(lngRest Mod 36)) & strReturn
                lngRest \= 36
            End While
            If lngValue < 0 Then strReturn = "-" & strReturn
            Return strReturn
        End Function

        ''' <summary>
        ''' 1 gives "A", 26 "Z", 27 "AA", as spreadsheet columns.
        ''' </summary>
        Public Function StrNumberAsOneOrTwoLetterIndex(ByVal intNumber As Integer) As String
            If intNumber <= 0 Then Return String.Empty
            If intNumber <= 26 Then Return ChrW(AscW("A"c) + intNumber - 1)
            ' Each further 26 adds a letter by recursion: 52 gives "A" and then (51 mod 26) "Z",
            ' so "AZ"; 53 gives "BA" and 703 gives "AAA". Subtracting 1 first makes 26 map to Z
            ' instead of carrying.
            Return StrNumberAsOneOrTwoLetterIndex((intNumber - 1) \ 26) & ChrW(AscW("A"c) + (intNumber - 1) Mod 26)
        End Function

        ''' <summary>
        ''' Each character as two hex digits: vbCrLf gives "0D0A".
        ''' </summary>
        Public Function StrBufferToHexBytes(ByVal str As String) As String
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In StrNotNull(str)
                ' Only the low eight bits of each character are written, so the round trip through
                ' StrHexBytesToBuffer holds only for characters up to U+00FF.
                sb.Append(StrHex(AscW(c) And &HFF, 2))
            Next
            Return sb.ToString
        End Function

        Public Function StrHexBytesToBuffer(ByVal strHexBytes As String) As String
            Dim sb As New System.Text.StringBuilder
            strHexBytes = StrNotNull(strHexBytes)
            ' Pairs are read from the left; a trailing odd digit is ignored, and a pair that is
            ' not hex becomes character 0.
            For i As Integer = 0 To strHexBytes.Length - 2 Step 2
                sb.Append(ChrW(StrFromHex(strHexBytes.Substring(i, 2), 0)))
            Next
            Return sb.ToString
        End Function

#End Region

#Region " Prefix and index / number and suffix "

        ''' <summary>
        ''' Splits trailing digits off a name: "AI12" gives prefix "AI" and index 12. A prefix passed
        ''' in must match (ignoring case). False when there are no trailing digits.
        ''' </summary>
        Public Function StrParsePrefixAndIndex(ByVal str As String, ByRef strPrefix As String, ByRef intIndex As Integer) As Boolean
            str = StrNotNull(str)
            Dim intPos As Integer = str.Length
            ' Walks back over the trailing digits: for "AI12" it stops after "AI", and text made
            ' only of digits gives the prefix "".
            While intPos > 0 AndAlso Char.IsDigit(str(intPos - 1))
                intPos -= 1
            End While
            If intPos = str.Length Then Return False
            Dim strFoundPrefix As String = str.Substring(0, intPos)
            ' VB "<>" treats Nothing as "", so a Nothing prefix also means any prefix; the
            ' comparison ignores case.
            If strPrefix <> String.Empty AndAlso String.Compare(strPrefix, strFoundPrefix, True) <> 0 Then Return False
            ' Too many digits for an Integer makes TryParse fail, so False is returned.
            If Not Integer.TryParse(str.Substring(intPos), intIndex) Then Return False
            ' On success strPrefix takes the text's own spelling, even when the caller's prefix
            ' differed in case.
            strPrefix = strFoundPrefix
            Return True
        End Function

        Public Function StrFormatPrefixAndIndex(ByVal str As String, Optional ByVal intDigits As Integer = 8) As String
            Dim strPrefix As String = String.Empty
            Dim intIndex As Integer
            If Not StrParsePrefixAndIndex(str, strPrefix, intIndex) Then Return StrNotNull(str)
            ' "AI12" gives "AI00000012"; names padded this way sort by their number when compared
            ' as plain text.
            Return strPrefix & intIndex.ToString.PadLeft(intDigits, "0"c)
        End Function

        Public Function StrComparePrefixAndIndex(ByVal strA As String, ByVal strB As String) As Integer
            Dim strPrefixA As String = String.Empty, strPrefixB As String = String.Empty
            Dim intA, intB As Integer
            ' Here "AI9" comes before "AI10", though a plain text comparison puts "AI10" first;
            ' the prefixes are compared first, ignoring case.
            If StrParsePrefixAndIndex(strA, strPrefixA, intA) AndAlso StrParsePrefixAndIndex(strB, strPrefixB, intB) Then
                Dim intCompare As Integer = String.Compare(strPrefixA, strPrefixB, True)
                If intCompare <> 0 Then Return intCompare
                Return intA.CompareTo(intB)
            End If
            ' When either name lacks trailing digits, both are compared as whole text, ignoring
            ' case.
            Return String.Compare(strA, strB, True)
        End Function

        ''' <summary>
        ''' Splits leading digits off: "12A" gives 12 and "A". False when there are no leading digits.
        ''' </summary>
        Public Function StrParseNumberAndSuffix(ByVal str As String, ByRef intNumber As Integer, ByRef strSuffix As String) As Boolean
            str = StrNotNull(str).Trim
            Dim intPos As Integer = 0
            While intPos < str.Length AndAlso Char.IsDigit(str(intPos))
                intPos += 1
            End While
            ' strSuffix is set even when False is returned: "A12" gives 0 and the suffix "A12".
            strSuffix = str.Substring(intPos)
            intNumber = 0
            If intPos = 0 Then Return False
            Return Integer.TryParse(str.Substring(0, intPos), intNumber)
        End Function

        Public Function StrCompareNumberAndSuffix(ByVal strA As String, ByVal strB As String) As Integer
            Dim intA, intB As Integer
            Dim strSuffixA As String = String.Empty, strSuffixB As String = String.Empty
            If StrParseNumberAndSuffix(strA, intA, strSuffixA) AndAlso StrParseNumberAndSuffix(strB, intB, strSuffixB) Then
                ' "9B" comes before "10A" because the numbers are compared before the suffixes.
                If intA <> intB Then Return intA.CompareTo(intB)
                Return String.Compare(strSuffixA, strSuffixB, True)
            End If
            Return String.Compare(strA, strB, True)
        End Function

#End Region

#Region " Version numbers "

        ''' <summary>
        ''' Compares dotted version numbers part by part as numbers: "1.10" is later than "1.9".
        ''' Missing parts count as 0.
        ''' </summary>
        Private Function StrVersionCompare(ByVal strA As String, ByVal strB As String) As Integer
            Dim astrA() As String = StrNotNull(strA).Trim.Split("."c)
            Dim astrB() As String = StrNotNull(strB).Trim.Split("."c)
            For i As Integer = 0 To Math.Max(astrA.Length, astrB.Length) - 1
                Dim lngA As Long = 0, lngB As Long = 0
                ' A part that is not a number counts as 0, since TryParse leaves 0 on failure:
                ' "1.x" equals "1.0", and "1.2" equals "1.2.0".
                If i < astrA.Length Then Long.TryParse(astrA(i).Trim, lngA)
                If i < astrB.Length Then Long.TryParse(astrB(i).Trim, lngB)
                If lngA <> lngB Then Return lngA.CompareTo(lngB)
            Next
            Return 0
        End Function

        Public Function StrVersionNumberBIsLaterThanA(ByVal strA As String, ByVal strB As String) As Boolean
            ' The arguments are swapped, so the result is True when strB is the larger: ("1.9",
            ' "1.10") gives True.
            Return StrVersionCompare(strB, strA) > 0
        End Function

        Public Function StrVersionNumberBIsSameOrLaterThanA(ByVal strA As String, ByVal strB As String) As Boolean
            Return StrVersionCompare(strB, strA) >= 0
        End Function

        Public Function StrVersionNumberIsLater(ByVal strA As String, ByVal strB As String) As Boolean
            ' Uses the same argument order as StrVersionNumberBIsLaterThanA: True when strB is
            ' later.
            Return StrVersionNumberBIsLaterThanA(strA, strB)
        End Function

        Public Function StrVersionNumberIsSameOrLater(ByVal strA As String, ByVal strB As String) As Boolean
            Return StrVersionNumberBIsSameOrLaterThanA(strA, strB)
        End Function

#End Region

#Region " Split / lists "

        ''' <summary>
        ''' Splits on CRLF, LF or CR.
        ''' </summary>
        Public Function SplitLines(ByVal str As String, ByVal boolRemoveEmptyLines As Boolean) As String()
            ' CRLF is listed first, so Split takes it whole at a line end and gives one break
            ' rather than an empty entry between CR and LF.
            Return StrNotNull(str).Split(New String() {vbCrLf, vbLf, vbCr}, If(boolRemoveEmptyLines, StringSplitOptions.RemoveEmptyEntries, StringSplitOptions.None))
        End Function

        ''' <summary>
        ''' Splits on any of the delimiters. boolTrim trims each entry (of chTrim, or white space when
        ''' chTrim is Nothing) before empty entries are removed.
        ''' </summary>
        Public Function StrSplit(ByVal str As String, ByVal strDelimiters() As String, ByVal chTrim() As Char, ByVal options As StringSplitOptions, ByVal boolTrim As Boolean) As String()
            ' Splitting keeps empty entries here, so they can be judged after trimming.
            Dim astr() As String = StrNotNull(str).Split(strDelimiters, StringSplitOptions.None)
            Dim list As New List(Of String)
            For Each strEntry As String In astr
                ' Trimming comes before the empty check, so "a, ,b" split on "," with trimming
                ' drops the blank middle entry.
                If boolTrim Then strEntry = If(chTrim Is Nothing, strEntry.Trim, strEntry.Trim(chTrim))
                If options = StringSplitOptions.RemoveEmptyEntries AndAlso strEntry = String.Empty Then Continue For
                list.Add(strEntry)
            Next
            Return list.ToArray
        End Function

        Public Function StrSplitToList(ByVal str As String, ByVal strDelimiters() As String, ByVal chTrim() As Char, ByVal options As StringSplitOptions, ByVal boolTrim As Boolean) As List(Of String)
            Return New List(Of String)(StrSplit(str, strDelimiters, chTrim, options, boolTrim))
        End Function

        Public Function StrSplitToList(ByVal str As String, ByVal strDelimiter As String) As List(Of String)
            ' String.Split on "" returns one empty entry, so empty or Nothing text is caught first
            ' and gives an empty list.
            If String.IsNullOrEmpty(str) Then Return New List(Of String)
            Return New List(Of String)(str.Split(New String() {strDelimiter}, StringSplitOptions.None))
        End Function

        ''' <summary>
        ''' One entry of a delimited list; "" when the index is out of range.
        ''' </summary>
        Public Function StrListEntry(ByVal strList As String, ByVal strDelimiter As String, ByVal intIndex As Integer, ByVal boolIndexIsOneBased As Boolean, ByVal boolTrim As Boolean, ByVal boolRemoveEmptyEntries As Boolean) As String
            Dim astr() As String = StrSplit(strList, New String() {strDelimiter}, Nothing, If(boolRemoveEmptyEntries, StringSplitOptions.RemoveEmptyEntries, StringSplitOptions.None), boolTrim)
            ' "a;b;c" with ";" and one-based index 2 gives "b"; with boolRemoveEmptyEntries the
            ' index counts only non-empty entries.
            If boolIndexIsOneBased Then intIndex -= 1
            If intIndex < 0 OrElse intIndex >= astr.Length Then Return String.Empty
            Return astr(intIndex)
        End Function

        ''' <summary>
        ''' Names indexed from 1 (element 0 is ""): days Sunday to Saturday, months January to
        ''' December.
        ''' </summary>
        Public Function StandardListOf(ByVal listName As StandardListNames) As String()
            Dim list As New List(Of String) From {String.Empty}
            Select Case listName
                Case StandardListNames.DayOfWeek
                    ' Invariant DayNames runs from Sunday to Saturday, so after the leading ""
                    ' each name sits at its DayOfWeek value plus 1.
                    list.AddRange(CultureInfo.InvariantCulture.DateTimeFormat.DayNames)
                Case StandardListNames.MonthOfYear
                    ' MonthNames holds 13 entries, the last one empty, and Take(12) drops it so
                    ' the list ends at December.
                    list.AddRange(CultureInfo.InvariantCulture.DateTimeFormat.MonthNames.Take(12))
            End Select
            Return list.ToArray
        End Function

#End Region

#Region " Misc "

        Public Function ValidateEmail(ByVal strEmail As String) As Boolean
            Return System.Text.RegularExpressions.Regex.IsMatch(StrNotNull(strEmail).Trim, "^[^@\s]+@[^@\s]+\.[^@\s]+$")
        End Function

        ''' <summary>
        ''' Writes the text to the file and opens it in Notepad.
        ''' </summary>
        Public Sub StrShowInNotepad(ByVal strText As String, ByVal strFileName As String)
            ' WriteAllText replaces any existing file of that name.
            System.IO.File.WriteAllText(strFileName, strText)
            ' The path is quoted so that spaces in it do not split it into several arguments.
            Process.Start("notepad.exe", """" & strFileName & """")
        End Sub

        Public Function HashSha256(ByVal str As String) As String
            Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
                ' BitConverter.ToString gives upper-case byte pairs joined by hyphens; removing
                ' the hyphens leaves 64 hex characters.
                Return BitConverter.ToString(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(StrNotNull(str)))).Replace("-", "")
            End Using
        End Function

#End Region

#Region " Encryption "

        Private Function TripleDesProvider(ByVal strKey As String) As System.Security.Cryptography.TripleDESCryptoServiceProvider
            Dim des As New System.Security.Cryptography.TripleDESCryptoServiceProvider
            Using md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
                ' MD5 turns any key string into 16 bytes, which TripleDES takes as a two-part key.
                des.Key = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(StrNotNull(strKey)))
            End Using
            ' ECB uses no IV, so the key string alone is enough to decrypt, and the same text with
            ' the same key always gives the same output.
            des.Mode = System.Security.Cryptography.CipherMode.ECB
            des.Padding = System.Security.Cryptography.PaddingMode.PKCS7
            ' The caller owns the returned provider, and both callers here dispose of it with
            ' Using.
            Return des
        End Function

        Private Function EncryptTripleDesBytes(ByVal strText As String, ByVal strKey As String) As Byte()
            Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(StrNotNull(strText))
            Using des As System.Security.Cryptography.TripleDESCryptoServiceProvider = TripleDesProvider(strKey)
                ' One TransformFinalBlock handles the whole text; PKCS7 pads to whole 8-byte
                ' blocks, so 3 bytes of text give 8 bytes, or 12 Base64 characters.
                Return des.CreateEncryptor.TransformFinalBlock(bytes, 0, bytes.Length)
            End Using
        End Function

        Private Function DecryptTripleDesBytes(ByVal bytes() As Byte, ByVal strKey As String) As String
            Using des As System.Security.Cryptography.TripleDESCryptoServiceProvider = TripleDesProvider(strKey)
                Return System.Text.Encoding.UTF8.GetString(des.CreateDecryptor.TransformFinalBlock(bytes, 0, bytes.Length))
            End Using
        End Function

        ''' <summary>
        ''' TripleDES with the MD5 hash of strKey as key; the result is Base64.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function EncryptTripleDes(ByVal strText As String, ByVal strKey As String) As String
            ' Base64 turns the cipher bytes into text that can be stored as a string.
            Return Convert.ToBase64String(EncryptTripleDesBytes(strText, strKey))
        End Function

        ''' <summary>
        ''' Reverses EncryptTripleDes; empty or undecryptable text gives strDefault.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function DecryptTripleDes(ByVal strEncrypted As String, ByVal strKey As String, Optional ByVal strDefault As String = "") As String
            If String.IsNullOrEmpty(strEncrypted) Then Return strDefault
            Try
                ' Bad Base64 throws a FormatException and a decryption error such as a padding
                ' mismatch also throws; both come back as strDefault.
                Return DecryptTripleDesBytes(Convert.FromBase64String(strEncrypted), strKey)
            Catch ex As Exception
                Return strDefault
            End Try
        End Function

        Public Function StrEncryptAsHexBytes(ByVal strText As String, ByVal strKey As String) As String
            ' Two upper-case hex digits per byte with no separators, so 8 cipher bytes give 16
            ' characters.
            Return BitConverter.ToString(EncryptTripleDesBytes(strText, strKey)).Replace("-", "")
        End Function

        Public Function StrDecryptFromHexBytes(ByVal strHexByteString As String, ByVal strKey As String) As String
            If String.IsNullOrEmpty(strHexByteString) Then Return String.Empty
            Try
                ' Length \ 2 ignores a trailing odd character; a pair that is not hex throws, and
                ' the catch returns "".
                Dim bytes(strHexByteString.Length \ 2 - 1) As Byte
                For i As Integer = 0 To bytes.Length - 1
                    bytes(i) = Convert.ToByte(strHexByteString.Substring(i * 2, 2), 16)
                Next
                Return DecryptTripleDesBytes(bytes, strKey)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Its callers pass hidden string literals, which this project does not decode: always "".
        ''' </summary>
        Public Function StrDecrypt(ByVal strText As String, ByVal strKey As String) As String
            Return String.Empty
        End Function

#End Region

    End Module

End Namespace
