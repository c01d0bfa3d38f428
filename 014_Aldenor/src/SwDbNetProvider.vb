''' <summary>
''' Database provider choices with fixed numeric values; Count follows the last member, so it equals
''' 17.
''' </summary>
Public Enum SwDbNetProvider
    None = 0
    Odbc = 1

    OleDb = 2
    AccessOleDb = 3
    ExcelOleDb = 4
    DbfOleDb = 5
    TextOleDb = 6
    CsvOleDb = 7
    SqlOleDb = 8

    Sql = 9

    SqlCE = 10

    MySqlOleDb = 13
    MySqlByteFx = 14

    IbmAs400OleDb = 15
    ExcelXlsxOleDb = 16

    Count
End Enum
