' Adds display-text columns to data tables by looking stored integer codes up in the shared lookup
' tables, and picks the current language's entry out of a multi-language datasheet string. The
' column helpers fetch lookup tables by name from LookUpTableDictionary and call into them without
' a null check, so those tables must be loaded first. The shared label strings are resolved
' through the text translations in the language of the current globals.
Imports Aldenor.Data
Imports Aldenor.Types

Public Class DalvirixTable

    ''' <summary>
    ''' These shared fields are evaluated once, when the class is initialized, so they keep the
    ''' language active at that moment; a later language change does not update them.
    ''' </summary>
    Public Shared SelectText As String = DalvirixTextTranslations.GetText("lblSelectText") & "..."
    Public Shared SelectAccessoryText As String = DalvirixTextTranslations.GetText("lblSelectAccessories") & "..."
    Public Shared ConfigureSetup As String = DalvirixTextTranslations.GetText("lblConfigureSetup")

    ''' <summary>
    ''' For each name in strColumns, adds a companion "&lt;name&gt;Text" column and fills it row by
    ''' row; the column name is also the lookup table name.
    ''' </summary>
    Public Shared Sub PopulateEnumerations(ByVal dt As DataTable, ByVal strColumns() As String)
        For Each strColumn As String In strColumns
            dt.Columns.Add(strColumn & "Text")
        Next

        For Each dr As DataRow In dt.Rows
            For Each strColumn As String In strColumns
                Dim tbl As Data.LookUpTable = Data.LookUpTableDictionary.FindLookUpTable(strColumn)
                ' An integer column holds one code; a column of any other type is read as a
                ' pipe-delimited list of codes.
                If dt.Columns(strColumn).DataType Is GetType(Integer) Then
                    Dim iValue As Integer = dr.GetIntegerValue(strColumn, 0)
                    Dim tblValue As Data.LookUpValue = tbl.FindByValue(iValue)
                    ' An unknown code leaves the new text cell at its default value rather than an
                    ' empty string.
                    If tblValue Is Nothing Then Continue For
                    dr(strColumn & "Text") = tblValue.GetDisplayText
                Else
                    Dim strValue As String = dr.GetStringValue(strColumn, "")
                    ' Example: "|3||7|" becomes "|3,7|" and then "3,7", which splits into 3 and 7;
                    ' their display texts are joined as "A, B". Non-numeric or unknown parts are
                    ' skipped, so a row with no matches gets an empty string.
                    strValue = strValue.Replace("||", ",").Replace("|", "")
                    Dim strText As String = String.Empty
                    For Each strOne As String In strValue.Split(","c)
                        Dim intValue As Integer = 0
                        If Not Integer.TryParse(strOne, intValue) Then
                            Continue For
                        End If

                        Dim tblValue As Data.LookUpValue = tbl.FindByValue(intValue)
                        If tblValue Is Nothing Then Continue For

                        If strText <> String.Empty Then strText &= ", "
                        strText &= tblValue.GetDisplayText
                    Next
                    dr(strColumn & "Text") = strText
                End If
            Next strColumn
        Next dr
    End Sub

    ''' <summary>
    ''' Single-column variant in which the lookup table name can differ from the column name; the
    ''' column is always read as an integer, defaulting to 0.
    ''' </summary>
    Public Shared Sub PopulateEnumeration(ByVal dt As DataTable, ByVal strColumnName As String, ByVal strEnumerationName As String)

        dt.Columns.Add(strColumnName & "Text")

        Dim tbl As Data.LookUpTable = Data.LookUpTableDictionary.FindLookUpTable(strEnumerationName)

        For Each dr As DataRow In dt.Rows
            Dim iValue As Integer = dr.GetIntegerValue(strColumnName, 0)
            Dim tblValue As Data.LookUpValue = tbl.FindByValue(iValue)
            If tblValue Is Nothing Then Continue For
            dr(strColumnName & "Text") = tblValue.GetDisplayText
        Next dr
    End Sub

    ''' <summary>
    ''' In region AM the input is returned unchanged. Otherwise it is parsed with "|" between pairs
    ''' and "=" between name and value, and the value whose name equals the current language's enum
    ''' name is returned. If no name matches, the result is an empty string.
    ''' </summary>
    Public Shared Function ParseDatasheetColumn(ByVal strDatasheetName As String) As String
        If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
            Return strDatasheetName
        End If
        Dim spc As SwParameterCollection = SwParameterCollection.FromString(strDatasheetName, "|", "=")
        For Each sp As SwParameter In spc
            If sp.ParameterName = DalvirixGlobals.Current.Language.ToString Then
                Return sp.ParameterValue
            End If
        Next sp
        Return String.Empty
    End Function

End Class
