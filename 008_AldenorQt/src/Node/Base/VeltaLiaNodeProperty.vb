' Binds one property definition to its typed value and to the property set that holds it. The
' constructor points the value back at this property, so value, property and set reference one
' another. The value cannot be replaced after construction. Loading, data-column and grid-column
' helpers defer to the value object and take names and headings from the definition.
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Dx
Imports Aldenor.Types
Imports System.Windows.Forms
Namespace Node.Base
    Public Class VeltaLiaNodeProperty

        Public Sub New(ByVal def As VeltaLiaNodePropertyDefinition,
                       ByVal dxValue As VeltaLiaDxBase,
                       ByVal setOwner As VeltaLiaNodePropertySet)
            mvarPropertyDefintion = def
            mvarPropertyValue = dxValue
            mvarOwnerSet = setOwner
            ' dxValue must not be Nothing, since its back-reference is set here.
            dxValue.OwnerNodeProperty = Me
        End Sub

        Dim mvarOwnerSet As VeltaLiaNodePropertySet
        Public Property OwnerSet() As VeltaLiaNodePropertySet
            Get
                Return mvarOwnerSet
            End Get
            Set(ByVal Value As VeltaLiaNodePropertySet)
                mvarOwnerSet = Value
            End Set
        End Property

        Dim mvarPropertyDefintion As VeltaLiaNodePropertyDefinition
        Public Property PropertyDefintion() As VeltaLiaNodePropertyDefinition
            Get
                Return mvarPropertyDefintion
            End Get
            Set(ByVal Value As VeltaLiaNodePropertyDefinition)
                mvarPropertyDefintion = Value
            End Set
        End Property

        Dim mvarPropertyValue As Aldenor.Qt.Dx.VeltaLiaDxBase
        Public ReadOnly Property PropertyValue() As Aldenor.Qt.Dx.VeltaLiaDxBase
            Get
                Return mvarPropertyValue
            End Get
        End Property

        ''' <summary>
        ''' The value reads the column named by DatabaseFieldName and returns any messages; an empty
        ''' string means it loaded or that the definition skips database loading.
        ''' </summary>
        Public Function LoadFromDatarow(ByVal dr As System.Data.DataRow) As String
            With Me
                If .PropertyDefintion.LoadFromDatabase Then Return .PropertyValue.LoadFromDatarow(dr, .PropertyDefintion.DatabaseFieldName)
            End With
            Return String.Empty
        End Function

        Public Function GetDataColumn(Optional ByVal strPropertyNamePrefix As String = "") As DataColumn
            With Me
                ' A value that reports no column type gets no column, and callers skip the
                ' Nothing.
                If .PropertyValue.GetDataColumnType() Is Nothing Then Return Nothing
                ' The column name is prefix plus property name, e.g. prefix 'Owner.' and property
                ' 'Name' give 'Owner.Name'.
                Dim dataColumn As New DataColumn(strPropertyNamePrefix & .PropertyDefintion.PropertyName, .PropertyValue.GetDataColumnType())
                Return dataColumn
            End With
        End Function

        Public Function GetVariantType() As SwVariantType
            With Me
                Return .PropertyValue.GetVariantType()
            End With
        End Function

        Public Function GetDataGridViewColumn() As DataGridViewColumn
            With Me
                Dim col As DataGridViewColumn = .PropertyValue.GetDataGridViewColumn()
                ' Name and DataPropertyName both use the unprefixed property name, so a grid bound
                ' to a table from CreateDataTable finds its column; the header shows ColumnHeading
                ' instead.
                col.Name = .PropertyDefintion.PropertyName
                col.DataPropertyName = .PropertyDefintion.PropertyName
                col.HeaderText = .PropertyDefintion.ColumnHeading
                Return col
            End With
        End Function

    End Class

End Namespace
