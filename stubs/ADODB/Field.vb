' Stand-in for ADO's Field: name, ADO type, sizes and the current row's value of one column.
Public Class Field
    Private ReadOnly mvarRecordset As Recordset
    Private ReadOnly mvarColumn As DataColumn

    Friend Sub New(ByVal rs As Recordset, ByVal column As DataColumn)
        mvarRecordset = rs
        mvarColumn = column
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return mvarColumn.ColumnName
        End Get
    End Property

    Public ReadOnly Property Value As Object
        Get
            Return mvarRecordset.CurrentRow(mvarColumn)
        End Get
    End Property

    Public ReadOnly Property Type As DataTypeEnum
        Get
            Select Case System.Type.GetTypeCode(mvarColumn.DataType)
                Case TypeCode.Boolean : Return DataTypeEnum.adBoolean
                Case TypeCode.Byte : Return DataTypeEnum.adUnsignedTinyInt
                Case TypeCode.Int16 : Return DataTypeEnum.adSmallInt
                Case TypeCode.Int32 : Return DataTypeEnum.adInteger
                Case TypeCode.Int64 : Return DataTypeEnum.adBigInt
                Case TypeCode.Single : Return DataTypeEnum.adSingle
                Case TypeCode.Double : Return DataTypeEnum.adDouble
                Case TypeCode.Decimal : Return DataTypeEnum.adNumeric
                Case TypeCode.DateTime : Return DataTypeEnum.adDate
                ' Real ADO takes the type from the column's declared SQL type, so nvarchar(4000)
                ' is adVarWChar and varchar is adVarChar there; here every string column is a W
                ' type, and one longer than 255 or of unknown length is adLongVarWChar.
                Case TypeCode.String : Return If(mvarColumn.MaxLength > 0 AndAlso mvarColumn.MaxLength <= 255, DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar)
            End Select
            If mvarColumn.DataType Is GetType(Guid) Then Return DataTypeEnum.adGUID
            If mvarColumn.DataType Is GetType(Byte()) Then Return DataTypeEnum.adLongVarBinary
            Return DataTypeEnum.adVariant
        End Get
    End Property

    ''' <summary>Characters for text, bytes for other types.</summary>
    Public ReadOnly Property DefinedSize As Integer
        Get
            Select Case Type
                Case DataTypeEnum.adVarWChar : Return mvarColumn.MaxLength
                Case DataTypeEnum.adLongVarWChar, DataTypeEnum.adLongVarBinary : Return Integer.MaxValue
                Case DataTypeEnum.adBoolean, DataTypeEnum.adSmallInt : Return 2
                Case DataTypeEnum.adUnsignedTinyInt : Return 1
                Case DataTypeEnum.adInteger, DataTypeEnum.adSingle : Return 4
                Case DataTypeEnum.adGUID : Return 16
                Case DataTypeEnum.adNumeric : Return 19
                Case Else : Return 8
            End Select
        End Get
    End Property

    Public ReadOnly Property ActualSize As Integer
        Get
            Dim v As Object = Value
            If IsDBNull(v) Then Return 0
            If TypeOf v Is String Then Return CStr(v).Length
            If TypeOf v Is Byte() Then Return CType(v, Byte()).Length
            Return DefinedSize
        End Get
    End Property

    ''' <summary>Digits for numbers, 255 where it does not apply.</summary>
    Public ReadOnly Property Precision As Byte
        Get
            Select Case Type
                Case DataTypeEnum.adUnsignedTinyInt : Return 3
                Case DataTypeEnum.adSmallInt : Return 5
                Case DataTypeEnum.adInteger : Return 10
                Case DataTypeEnum.adBigInt : Return 19
                Case DataTypeEnum.adSingle : Return 7
                Case DataTypeEnum.adDouble : Return 15
                ' Real ADO reports the declared precision, such as 10 for decimal(10,2); this stub
                ' gives 28 for every adNumeric column.
                Case DataTypeEnum.adNumeric : Return 28
                Case Else : Return 255
            End Select
        End Get
    End Property

    Public ReadOnly Property NumericScale As Byte
        Get
            ' Real ADO reports the declared scale, such as 2 for decimal(10,2); this stub gives 4
            ' for every adNumeric column.
            Return If(Type = DataTypeEnum.adNumeric, CByte(4), CByte(255))
        End Get
    End Property
End Class
