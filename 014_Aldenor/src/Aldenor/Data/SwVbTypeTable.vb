' Translates ADO field type numbers into a name, a VariantType and an Access SQL column template,
' all held in one dictionary keyed by the number. The constructor fills the built-in rows, and
' LoadFromText may then replace or extend them. Both go through Add, which assigns by key, so the
' last row given for a number wins. The lookups never throw for an unknown number and return a
' fallback instead.
Namespace Aldenor.Data

    ''' <summary>
    ''' Maps ADO field type numbers to their names, in-memory VariantType and Access SQL column type.
    ''' LoadFromText adds or replaces rows from lines "AdoType,AdoName,VariantType,SqlType"; in SqlType,
    ''' {0} is the defined size and {1} the precision.
    ''' </summary>
    Public Class SwVbTypeTable

        Private Class TypeRow
            Public AdoName As String
            Public MemType As VariantType
            Public Sql As String
        End Class

        ''' <summary>
        ''' Keyed by ADO type number; entries are only added or replaced, never removed.
        ''' </summary>
        Private mdict As New Dictionary(Of Integer, TypeRow)

        Public Sub New()
            Add(2, "adSmallInt", VariantType.Integer, "SHORT")
            Add(3, "adInteger", VariantType.Integer, "LONG")
            Add(4, "adSingle", VariantType.Double, "SINGLE")
            Add(5, "adDouble", VariantType.Double, "DOUBLE")
            Add(6, "adCurrency", VariantType.Double, "CURRENCY")
            Add(7, "adDate", VariantType.Date, "DATETIME")
            ' Several numbers share a template: 8, 129, 130, 200 and 202 all give TEXT with the
            ' defined size.
            Add(8, "adBSTR", VariantType.String, "TEXT({0})")
            Add(11, "adBoolean", VariantType.Boolean, "BIT")
            Add(14, "adDecimal", VariantType.Double, "DECIMAL({1})")
            Add(16, "adTinyInt", VariantType.Integer, "BYTE")
            Add(17, "adUnsignedTinyInt", VariantType.Integer, "BYTE")
            ' This template has no placeholder, so Sql ignores size and precision for this type.
            Add(20, "adBigInt", VariantType.Double, "DECIMAL(19)")
            Add(72, "adGUID", VariantType.String, "GUID")
            Add(128, "adBinary", VariantType.Object, "BINARY({0})")
            Add(129, "adChar", VariantType.String, "TEXT({0})")
            Add(130, "adWChar", VariantType.String, "TEXT({0})")
            Add(131, "adNumeric", VariantType.Double, "DECIMAL({1})")
            Add(133, "adDBDate", VariantType.Date, "DATETIME")
            Add(135, "adDBTimeStamp", VariantType.Date, "DATETIME")
            Add(200, "adVarChar", VariantType.String, "TEXT({0})")
            Add(201, "adLongVarChar", VariantType.String, "MEMO")
            Add(202, "adVarWChar", VariantType.String, "TEXT({0})")
            Add(203, "adLongVarWChar", VariantType.String, "MEMO")
            Add(204, "adVarBinary", VariantType.Object, "BINARY({0})")
            Add(205, "adLongVarBinary", VariantType.Object, "LONGBINARY")
        End Sub

        Private Sub Add(intType As Integer, strAdoName As String, memType As VariantType, strSql As String)
            ' Indexer assignment rather than Dictionary.Add, so a repeated number replaces its row
            ' instead of throwing.
            mdict(intType) = New TypeRow With {.AdoName = strAdoName, .MemType = memType, .Sql = strSql}
        End Sub

        ''' <summary>
        ''' A missing file leaves the built-in rows; blank lines and lines starting with ' are skipped.
        ''' </summary>
        Public Sub LoadFromText(strFileName As String)
            If Not System.IO.File.Exists(strFileName) Then Exit Sub
            For Each strLine As String In System.IO.File.ReadAllLines(strFileName)
                If strLine.Trim = String.Empty OrElse strLine.TrimStart.StartsWith("'") Then Continue For
                ' Only the first three commas separate fields; the rest are rejoined below, so
                ' "131,adNumeric,Double,DECIMAL({1},4)" keeps "DECIMAL({1},4)" as its template.
                Dim astr() As String = strLine.Split(","c)
                If astr.Length < 4 Then Continue For
                ' CInt and Enum.Parse throw on a bad number or an unknown type name, which ends
                ' the load with the earlier lines already applied. The type name matches
                ' case-insensitively, so "string" works.
                Add(CInt(astr(0).Trim), astr(1).Trim, CType([Enum].Parse(GetType(VariantType), astr(2).Trim, True), VariantType), String.Join(",", astr, 3, astr.Length - 3).Trim)
            Next
        End Sub

        Public Function ADOStringName(intType As Integer) As String
            If mdict.ContainsKey(intType) Then Return mdict(intType).AdoName
            Return "Type " & intType
        End Function

        Public Function MemType(intType As Integer) As VariantType
            If mdict.ContainsKey(intType) Then Return mdict(intType).MemType
            Return VariantType.Empty
        End Function

        Public Function Sql(intType As Integer, intDefinedSize As Integer, intPrecision As Integer) As String
            ' For example, type 200 with size 50 gives "TEXT(50)", and type 14 with precision 18
            ' gives "DECIMAL(18)".
            If mdict.ContainsKey(intType) Then Return String.Format(mdict(intType).Sql, intDefinedSize, intPrecision)
            Return String.Empty
        End Function

    End Class

End Namespace
