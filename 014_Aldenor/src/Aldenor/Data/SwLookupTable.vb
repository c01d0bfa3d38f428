' Keeps a DataTable or DataView and builds a hash index for a column on demand, so rows can be
' found by a column value without scanning. CreateIndex checks the column, maps its CLR type name
' to a variant type, casts each row's value to that type and stores the row under it. It then
' caches the index in mcollIndexes under the column name. FindRow, FindRowCaseInsensitive,
' GetIndex and RemoveRow all call CreateIndex first, so the first use of a column pays for the
' build and later calls reuse it. Assigning either data source throws away every cached index.
' Failures come back as message strings rather than exceptions.
Imports Aldenor.Types

Namespace Aldenor.Data

  Public Class SwLookupTable

    ''' <summary>
    ''' Source rows; when both this and mdvDataView are set, CreateIndex reads only this table.
    ''' </summary>
    Private mdtDataTable As DataTable
    Private mdvDataView As DataView
    ''' <summary>
    ''' Built indexes keyed by column name; replaced by an empty collection whenever either data
    ''' source is assigned, so no index outlives the rows it was built from.
    ''' </summary>
    Private mcollIndexes As SwLookupTableIndexCollection

    ' If any data table lookup framework method encounters and error and IgnoreErrors = true, the error is ignored
    ' and the offending row is skipped
    Public IgnoreErrors As Boolean

    ''' <summary>
    ''' Leaves the index collection unset until a data source is assigned; CreateIndex returns its
    ''' no-source message before it touches the collection.
    ''' </summary>
    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal dtDataTable As DataTable, ByVal boolIgnoreErrors As Boolean)
      MyBase.New()
      Me.DataTable = dtDataTable
      IgnoreErrors = boolIgnoreErrors
    End Sub

    Public Sub New(ByVal dtDataTable As DataTable)
      MyBase.New()
      Me.DataTable = dtDataTable
    End Sub

    Public Sub New(ByVal dvDataView As DataView)
      MyBase.New()

      Me.DataView = dvDataView
    End Sub

    Public Sub New(ByVal dvDataView As DataView, ByVal boolIgnoreErrors As Boolean)
      MyBase.New()

      Me.DataView = dvDataView
      Me.IgnoreErrors = boolIgnoreErrors
    End Sub

    Public Property DataTable As DataTable
      Get
        DataTable = mdtDataTable
      End Get
      Set(ByVal value As DataTable)
        mdtDataTable = value
        ' Assigning discards every cached index, including ones built from a DataView, while
        ' mdvDataView itself is left as it was.
        mcollIndexes = New SwLookupTableIndexCollection()
      End Set
    End Property

    Public Property DataView As DataView
      Get
        Return mdvDataView
      End Get
      Set(ByVal value As DataView)
        mdvDataView = value
        mcollIndexes = New SwLookupTableIndexCollection()
      End Set
    End Property

    ''' <summary>
    ''' Free-form values for callers; nothing in this class reads them.
    ''' </summary>
    Private mvarCustomProperties As New Dictionary(Of String, Object)
    Public ReadOnly Property CustomProperties() As Dictionary(Of String, Object)
      Get
        Return mvarCustomProperties
      End Get
    End Property

    ''' <summary>
    ''' Builds the index for one column at most once and returns an empty string on success or an
    ''' error message otherwise; row-level failures are never thrown to the caller.
    ''' </summary>
    Public Function CreateIndex(ByVal strColumnName As String, Optional ByVal boolDeCaseStrings As Boolean = False) As String
      ' Ensure that the requested index field exists
      ' Both DataTable and DataView are supported
      If mdtDataTable Is Nothing And mdvDataView Is Nothing Then Return "Unable to create Lookup Table index.  No DataTable or DataView has been assigned."
      ' An index already cached for the column is reused as is, whatever boolDeCaseStrings is on
      ' this call.
      If Not mcollIndexes.Item(strColumnName) Is Nothing Then Return String.Empty

      If Not mdtDataTable Is Nothing Then
        If Not mdtDataTable.Columns.Contains(strColumnName) Then
          Return "Unable to create Lookup Table index.  Column '" & strColumnName & "' does not exist."
        Else
          Dim strDataType As String = mdtDataTable.Columns(strColumnName).DataType.ToString
          ' The column's CLR type name is mapped to a variant type; None or Error means the column
          ' cannot be used as a key.
          Dim vtDataType As SwVariantType = SwType.CtsNameToVariant(strDataType)
          If vtDataType = SwVariantType.None Or vtDataType = SwVariantType.Error Then
            Return "Unable to create Lookup Table index.  Column '" & strColumnName & "' is of incompatible data type '" & strDataType & "'"
          End If

          ' Sized to the row count so the hashtable does not have to regrow while it fills.
          Dim ndxNew As New SwLookupTableIndex(mdtDataTable.Rows.Count, vtDataType)

          For Each drDataRow As DataRow In mdtDataTable.Rows
            Try
              Dim objIndexKey As Object
              ' Lowercased keys let FindRowCaseInsensitive match regardless of case; only String
              ' columns are folded.
              If boolDeCaseStrings AndAlso vtDataType = SwVariantType.String Then
                objIndexKey = drDataRow.GetStringValue(strColumnName, "", "").ToLower
              Else
                objIndexKey = New SwVariant(drDataRow.Item(strColumnName)).CastTo(vtDataType).Value
              End If

              ' Duplicate keys keep the first row: with keys 5, 7, 5 the index holds rows one and
              ' two, and the third is skipped.
              If Not ndxNew.ContainsKey(objIndexKey) Then ndxNew.Add(drDataRow, objIndexKey)
            Catch ex As Exception
              ' On an error return the partial index is never stored, so the next call rebuilds it
              ' from scratch.
              If Not IgnoreErrors Then
                Return "Unable to create Lookup Table index for column '" & strColumnName & "' with key '" & Convert.ToString(drDataRow.Item(strColumnName)) & "': " & ex.Message
              Else
                ' Ignore this error
              End If
            End Try
          Next

          mcollIndexes.Add(ndxNew, strColumnName)

          Return String.Empty

        End If
      Else
        ' Only rows visible through the view's filter are enumerated below, though the column
        ' check runs against the underlying table.
        If Not mdvDataView.Table.Columns.Contains(strColumnName) Then
          Return "Unable to create Lookup Table index.  Column '" & strColumnName & "' does not exist."
        Else
          Dim strDataType As String = mdvDataView.Table.Columns(strColumnName).DataType.ToString
          Dim vtDataType As SwVariantType = SwType.CtsNameToVariant(strDataType)
          If vtDataType = SwVariantType.None Or vtDataType = SwVariantType.Error Then
            Return "Unable to create Lookup Table index.  Column '" & strColumnName & "' is of incompatible data type '" & strDataType & "'"
          End If

          Dim ndxNew As New SwLookupTableIndex(mdvDataView.Count, vtDataType)

          For Each drv As DataRowView In mdvDataView
            Dim drDataRow As DataRow = drv.Row
            Try
              ' With no ContainsKey check here, a repeated value makes Hashtable.Add throw. The
              ' build then either ends with an error or, under IgnoreErrors, skips that row and
              ' keeps the first one.
              ndxNew.Add(drDataRow, New SwVariant(drDataRow.Item(strColumnName)).CastTo(vtDataType).Value)
            Catch ex As Exception
              If Not IgnoreErrors Then
                Return "Unable to create Lookup Table index for column '" & strColumnName & "' with key '" & Convert.ToString(drDataRow.Item(strColumnName)) & "': " & ex.Message
              Else
                ' Ignore this error
              End If
            End Try
          Next

          mcollIndexes.Add(ndxNew, strColumnName)

          Return String.Empty

        End If
      End If

    End Function

    ''' <summary>
    ''' Returns the whole index for direct use, building it first if needed; on failure strError
    ''' holds the message and the result is Nothing.
    ''' </summary>
    Public Function GetIndex(ByVal strColumnName As String, ByRef strError As String) As SwLookupTableIndex
      strError = String.Empty

      strError = CreateIndex(strColumnName)
      If strError <> "" Then Return Nothing

      Return mcollIndexes.Item(strColumnName)

    End Function

    Public Function FindRow(ByVal strColumnName As String, ByVal objValue As Object, Optional ByRef strError As String = "") As DataRow
      strError = String.Empty

      strError = CreateIndex(strColumnName)
      If strError <> "" Then Return Nothing

      ' The index casts objValue to the column's type before hashing, so a missing key and a
      ' failed cast both give Nothing.
      Return mcollIndexes.Item(strColumnName).Item(objValue)

    End Function

    Public Function FindRowCaseInsensitive(ByVal strColumnName As String, ByVal objValue As Object, ByRef strError As String) As DataRow
      strError = String.Empty

      strError = CreateIndex(strColumnName, True)
      If strError <> "" Then Return Nothing

      ' The search value is lowered to match the keys folded in CreateIndex.
      Return mcollIndexes.Item(strColumnName).Item(CStr(objValue).ToLower)

    End Function

    Public Function RemoveRow(ByVal strColumnName As String, ByVal objValue As Object, ByRef strError As String) As Boolean
      strError = String.Empty

      strError = CreateIndex(strColumnName)
      If strError <> "" Then Return False

      ' Removes the key from the cached index only; the DataRow stays in the table and in the
      ' indexes of other columns.
      Return mcollIndexes.Item(strColumnName).Remove(objValue)

    End Function

  End Class
End Namespace
