' Stand-in for ADO's DataTypeEnum: the ADO type numbers of the columns a Recordset can hold.
Public Enum DataTypeEnum
    adSmallInt = 2
    adInteger = 3
    adSingle = 4
    adDouble = 5
    adDate = 7
    adBoolean = 11
    adVariant = 12
    adUnsignedTinyInt = 17
    adBigInt = 20
    adGUID = 72
    adNumeric = 131
    adVarWChar = 202
    adLongVarWChar = 203
    adLongVarBinary = 205
End Enum
