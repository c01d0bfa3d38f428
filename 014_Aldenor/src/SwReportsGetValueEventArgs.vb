''' <summary>
''' Passed to GetValueCallback when a field code is found in neither the values list nor Header. Set
''' WasFound and Result to answer.
''' </summary>
Public Class SwReportsGetValueEventArgs
  Inherits System.EventArgs

  Public FieldCode As String = String.Empty     'usually like [tablename.]fieldname[.indexer.Metridder]
  Public TableName As String = String.Empty     'name of data table (i.e. datachildrows, datageneration)
  Public Indexer As String = String.Empty       'the row index to use in the data source
  Public Result As String = String.Empty        'the requested value to be returned
  Public WasFound As Boolean = False            'set true if this is the value being requested

  Public Sub New(strFieldCode As String, Optional strTableName As String = "", Optional strIndexer As String = "")
    FieldCode = strFieldCode
    TableName = strTableName
    Indexer = strIndexer
  End Sub

End Class

''' <summary>
''' A handler sets WasFound. If ErrorMessage is blank, ResultDataView is added as a new source under
''' DataSourceName.
''' </summary>
Public Class SwReportsGetDataSourceEventArgs
  Inherits System.EventArgs

  Public DataSourceName As String = String.Empty  'will be 'Charges', 'DataFinalMeterReadings', 'DataUtilityAccounts' etc; does not start with underlines.  It always includes base table name at front, some users may have same name for table and sub-table.
  Public ResultDataView As DataView               'the dataview to use to match the DataSourceName
  Public WasFound As Boolean = False              'set to true when you find the data source being asked for 
  Public ErrorMessage As String = String.Empty    'use to report an error finding the data source

  Public Sub New(strDataSourceName As String)
    MyClass.DataSourceName = strDataSourceName
  End Sub

End Class

Public Class SwReportsEvaluateExpressionEventArgs
  Inherits System.EventArgs

  Public Expression As String = String.Empty
  Public Result As String = String.Empty
  Public WasFound As Boolean = False
  Public ErrorMessage As String = String.Empty

  Public Sub New(strExpression As String)
    MyClass.Expression = strExpression
  End Sub
End Class
