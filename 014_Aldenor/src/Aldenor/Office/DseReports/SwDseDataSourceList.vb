' Holds the report's data sources and resolves names and field codes against them.
' FindByDataSourceName first tries an exact case-insensitive name, then an underscore-prefixed
' name. After that it raises GetDataSource and keeps any DataView a handler supplies.
' GetDataFieldValue and GetAdvancedFieldValue use that lookup to read single values, indexed rows
' or totals. The same file also defines a 1-based collection of expression nodes.
Imports Aldenor.Types.SwString
Imports Aldenor.Data


Namespace Aldenor.Office.DseReports

Public Class SwDseDataSourceList
  Inherits List(Of SwDseDataSource)

  Public Function AddDataTable(strDataSourceName As String, dt As DataTable, Optional intDataSourceFlags As SwReportDataSourceFlags = SwReportDataSourceFlags.None, Optional strIndexField As String = "", Optional strIndexField2 As String = "") As SwDseDataSource
    Dim src As New SwDseDataSource()
    src.DataSourceName = strDataSourceName
    src.DataSourceType = SwDseDataSourceType.DataTable
    src.DataTable = dt
    src.IndexField = strIndexField
    src.IndexField2 = strIndexField2
    src.Flags = intDataSourceFlags
    Me.Add(src)
    Return src
  End Function

  Public Function AddDataView(strName As String, dv As DataView) As SwDseDataSource
    Dim src As New SwDseDataSource()
    src.DataSourceName = strName
    src.DataSourceType = SwDseDataSourceType.DataView
    src.DataView = dv
    Me.Add(src)
    Return src
  End Function


  ''' <summary>
  ''' No table is stored here. Because the type is DataTable, the first GetDataTable or ensured
  ''' lookup fills it through the callback and its parameters.
  ''' </summary>
  Public Function AddLoadOnDemandDataTable(strDataSourceName As String, callback As SwDseDataSource.LoadOnDemandDataTableDelegate, Optional params() As Object = Nothing, Optional intDataSourceFlag As SwReportDataSourceFlags = SwReportDataSourceFlags.None, Optional strIndexField As String = "", Optional strIndexField2 As String = "") As SwDseDataSource
    Dim src As New SwDseDataSource()
    src.DataSourceName = strDataSourceName
    src.DataSourceType = SwDseDataSourceType.DataTable
    src.DataTableCallback = callback
    src.DataTableCallbackParameters = params
    src.Flags = intDataSourceFlag
    src.IndexField = strIndexField
    src.IndexField2 = strIndexField2
    Me.Add(src)
    Return src
  End Function

  Public Event GetDataSource(ByVal sender As Object, ByVal e As SwReportsGetDataSourceEventArgs)


  ''' <summary>
  ''' Names are compared case-insensitively. A matched source is returned even when its load failed,
  ''' so callers must check strError as well as the result. With boolEnsureLoaded, a successful load
  ''' resets strError to empty.
  ''' </summary>
  Public Function FindByDataSourceName(strName As String, Optional boolEnsureLoaded As Boolean = False, Optional boolCheckForUnderscoredName As Boolean = False, Optional ByRef strError As String = "", Optional dseReport As SwDseReport = Nothing, Optional dseSection As DseSection = Nothing) As SwDseDataSource

    If strName = String.Empty Then Return Nothing

    'first look for exact match with existing data sources
    For Each src In Me
      ' Sources flagged OnlyShowInViewer are skipped here, but the underscore pass below does not
      ' check that flag.
      If src.DataSourceName.ToLower = strName.ToLower AndAlso ((src.Flags And SwReportDataSourceFlags.OnlyShowInViewer) = 0) Then
        If boolEnsureLoaded Then
          'these properties are needed for the current loadondemand callbacks
          src.TempDseReport = dseReport
          src.TempDseSection = dseSection
          strError = src.LoadDataTableOnDemandIfNeeeded()
          If strError <> String.Empty Then
            strError = "Unable to load DataSource '" & src.DataSourceName & "': " & strError
          End If
        End If
        Return src
      End If
    Next

    'look to see if there is a table name starting with underscore (backward compatability)
    If boolCheckForUnderscoredName Then
      For Each src In Me
        ' E.g. a request for "Header" matches a source stored as "_Header".
        If src.DataSourceName.ToLower = "_" & strName.ToLower Then
          If boolEnsureLoaded Then
            src.TempDseReport = dseReport
            src.TempDseSection = dseSection
            strError = src.LoadDataTableOnDemandIfNeeeded()
            If strError <> String.Empty Then
              strError = "Unable to load DataSource '" & src.DataSourceName & "': " & strError
            End If
          End If
          Return src
        End If
      Next
    End If

    'raise the GetDataSource event in case someone wants to provide this table for us to use
    Dim args As New SwReportsGetDataSourceEventArgs(strName)
    RaiseEvent GetDataSource(Me, args)
    ' If no handler sets WasFound, control falls through to return Nothing and strError is left
    ' untouched.
    If args.WasFound Then
      If args.ErrorMessage <> String.Empty Then
        strError = String.Format("Error getting DataSource '{0}' by event: {1}", strName, args.ErrorMessage)
        Return Nothing
      Else
        Dim src As New SwDseDataSource()
        src.DataView = args.ResultDataView
        src.DataSourceName = strName
        src.DataSourceType = SwDseDataSourceType.DataView
        ' Adding the supplied view to the list means later lookups of this name match in the first
        ' loop and do not raise the event again.
        Me.Add(src)
        Return src
      End If
    End If
    'datasource not found
    Return Nothing
  End Function

  'get the value with the specified fieldcode
  Public Function GetDataFieldValue(strFieldCode As String, listValues As SwParameterCollection, Optional callback As GetValueCallback = Nothing) As String
    'strFieldCode can be like : [tablename.]Fieldname[.Indexer][.MeterNumber]
    If strFieldCode.Contains(".") Then Return GetAdvancedFieldValue(strFieldCode)

    'look in our values list
    If listValues IsNot Nothing Then
      ' Lookup order: dotted codes go to GetAdvancedFieldValue, then this values list is checked,
      ' then the first Header row, then the callback. The first hit wins, and an empty string
      ' means nothing matched.
      If listValues.ParameterExists(strFieldCode) Then Return listValues.GetParameterString(strFieldCode, "")
    End If

    'look in header table
    Dim strError As String = ""
    ' Only DataTable is read below, so a Header held only as a DataView is not consulted, and only
    ' row 0 supplies values.
    Dim dse As SwDseDataSource = FindByDataSourceName("Header", True, True, strError)
    If dse IsNot Nothing Then
      If dse.DataTable IsNot Nothing Then
        If dse.DataTable.Rows.Count > 0 Then
          If SwDataTable.HasColumn(dse.DataTable, strFieldCode) Then
            Return SwDataRow.GetStringValue(dse.DataTable.Rows(0), strFieldCode, "", "")
          End If
        End If
      End If
    End If

    If callback IsNot Nothing Then
      Dim args As New SwReportsGetValueEventArgs(strFieldCode)
      ' The callback reports a hit by setting WasFound and Result on the args.
      callback(Me, args)
      If args.WasFound Then Return args.Result
    End If
    Return String.Empty
  End Function


  'get the value with the specified fieldcode
  Public Function GetAdvancedFieldValue(strFieldCode As String) As String
    ' With a code like Charges[2].Amount, the text after the last dot is the field and the text
    ' before it is the table. A bracketed part of the table name becomes the indexer and is cut
    ' from the name.
    Dim strError As String = String.Empty

    'split the field code into component pieces
    Dim strFieldName As String = StrRightAfterLastString(strFieldCode, ".", "")
    Dim strTableName As String = StrLeftBeforeLastString(strFieldCode, ".", "")
    Dim strIndexer As String = String.Empty
    If strTableName.Contains("[") Then
      StrInsideDelimiters(strTableName, "[", "]", True, strIndexer)
      strTableName = StrLeftBeforeString(strTableName, "[", "")
    End If

    'find the table
    Dim dse As SwDseDataSource = FindByDataSourceName(strTableName, True, True, strError)
    ' A missing table and a failed on-demand load both give this marker text instead of an error.
    If dse Is Nothing OrElse strError <> String.Empty Then Return "<?Table?>"

    'get the meter number (format: Table1.rowindex)
    strIndexer = strIndexer.ToLower.Trim

    If strIndexer = String.Empty Then
      'no indexer or # so get the current record, at row 0
      Dim dr As DataRow = dse.GetDataRow(0)
      If dr Is Nothing Then
        Return "<?EOF?>"
      Else
        Return SwDataRow.GetStringValue(dr, strFieldName, "", "")
      End If

    ElseIf strIndexer.EndsWith("*") Then
      'for a column with more than one child row, total all child rows
      If dse.IndexField = String.Empty Then
        'there is currently not index here so give up
        Return String.Empty
      Else
        Dim dblResult As Double = 0
        For Each row As DataRow In GetSourceRows(dse)
          Dim strValue As String = SwDataRow.GetStringValue(row, dse.IndexField, "", "").ToLower.Trim
          ' Like treats the lowercased indexer as a pattern, so "2*" matches IndexField values
          ' "2", "20" and "2b". Only IndexField takes part in totals.
          If strValue Like strIndexer Then
            dblResult += SwDataRow.GetDoubleValue(row, strFieldName, 0, 0)
          End If
        Next
        Return dblResult.ToString
      End If


    Else
      'must be equal to value in index column
      If dse.IndexField <> String.Empty Then
        ' This is an exact match after lowercasing and trimming. The first matching row wins, and
        ' IndexField is searched fully before IndexField2.
        For Each row As DataRow In GetSourceRows(dse)
          If SwDataRow.GetStringValue(row, dse.IndexField, "", "").ToLower.Trim = strIndexer Then
            Return SwDataRow.GetStringValue(row, strFieldName, "", "")
          End If
        Next
      End If
      If dse.IndexField2 <> String.Empty Then
        For Each row As DataRow In GetSourceRows(dse)
          If SwDataRow.GetStringValue(row, dse.IndexField2, "", "").ToLower.Trim = strIndexer Then
            Return SwDataRow.GetStringValue(row, strFieldName, "", "")
          End If
        Next
      End If
      Return String.Empty
    End If
  End Function

  ''' <summary>
  ''' Copies the rows into a list, preferring DataTable when both are set. A view yields its visible
  ''' rows in view order, and a source with neither gives an empty list.
  ''' </summary>
  Private Function GetSourceRows(dse As SwDseDataSource) As List(Of DataRow)
    Dim rows As New List(Of DataRow)
    If dse.DataTable IsNot Nothing Then
      For Each row As DataRow In dse.DataTable.Rows
        rows.Add(row)
      Next
    ElseIf dse.DataView IsNot Nothing Then
      For Each drv As DataRowView In dse.DataView
        rows.Add(drv.Row)
      Next
    End If
    Return rows
  End Function

  ''' <summary>
  ''' No load is requested from the lookup, but GetDataTable still runs the on-demand load, and a
  ''' DataView source becomes a copied table.
  ''' </summary>
  Public Function SwExpressionFetchLookupTableCallback(strTableName As String) As SwLookupTable
    Dim strError As String = String.Empty
    Dim dse As SwDseDataSource = FindByDataSourceName(strTableName, False, True, strError)
    If dse Is Nothing Then Return Nothing
    Dim dt As DataTable = dse.GetDataTable
    If dt Is Nothing Then Return Nothing
    Return New SwLookupTable(dt, True)
  End Function

  Public Delegate Sub GetValueCallback(sender As Object, e As SwReportsGetValueEventArgs)


End Class

End Namespace


Namespace Aldenor.Data.Expressions

''' <summary>
''' Nodes are kept in a VB Collection, so positions run from 1 to Count.
''' </summary>
Public Class SwExpressionNodeCollection
  Implements System.Collections.IEnumerable
  Private mcoll As Collection

  Public Sub New()
    mcoll = New Collection
  End Sub

  Public ReadOnly Property Count() As Integer
    Get
      Return mcoll.Count
    End Get
  End Property

  Public Sub Add(expr As SwExpressionNode)

    If (expr Is Nothing) Then
      Throw New ArgumentException(" Item cannot be null")
    End If
    Try
      mcoll.Add(expr)
    Catch ex As Exception
      Stop
    End Try
  End Sub

  ''' <summary>
  ''' Walks from the end so that a removal does not shift positions still to be visited. Every entry
  ''' that is the same object as expr is removed.
  ''' </summary>
  Public Sub Remove(expr As SwExpressionNode)
    Dim count As Integer
    Dim intCount As Integer = mcoll.Count
    For count = intCount To 1 Step -1
      If mcoll.Item(count) Is expr Then
        mcoll.Remove(count)
      End If
    Next
  End Sub

  Default Public ReadOnly Property Item(intIndex As Integer) As SwExpressionNode
    Get
      ' Positions outside 1 to Count give Nothing instead of throwing.
      If intIndex <= 0 Or intIndex > mcoll.Count() Then
        Return Nothing
      End If
      Return CType(mcoll.Item(intIndex), SwExpressionNode)
    End Get
  End Property

  Public Function GetEnumerator() As System.Collections.IEnumerator _
      Implements System.Collections.IEnumerable.GetEnumerator
    Return mcoll.GetEnumerator()
  End Function

End Class

End Namespace
