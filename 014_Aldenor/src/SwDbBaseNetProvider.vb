''' <summary>
''' Must exactly match SwDbNetProvider, but with a fewer number of items 
''' </summary>
Public Enum SwDbBaseNetProvider
    None = 0
    Odbc = 1
    OleDb = 2
    Sql = 3

    MySqlByteFx = 5

    ''' <summary>
    ''' Count is 6, one more than MySqlByteFx, and 4 is skipped.
    ''' </summary>
    Count
End Enum
