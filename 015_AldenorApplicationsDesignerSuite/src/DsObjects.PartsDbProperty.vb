' Extends the generated property types. Each PartsDbProperty carries a
' PartsDbPropertyValueCollection, the collection adds lookup by numeric PropertyID, and the table
' adds constructors plus a search that tries one property name under several class names in turn.
Imports Aldenor.Data

Public Class PartsDbProperty
    Inherits PartsDbPropertyGeneratedBase

    '##############################################################################
    '# Private Variables
    '##############################################################################
    Private mvarPropertyValues As PartsDbPropertyValueCollection


    Public Property PropertyValues() As PartsDbPropertyValueCollection
        Get
            PropertyValues = mvarPropertyValues
        End Get
        Set(ByVal Value As PartsDbPropertyValueCollection)
            mvarPropertyValues = Value
        End Set
    End Property


    '##############################################################################
    '# Create
    '##############################################################################
    Public Sub New()
        MyBase.New()
        ' Gives every instance an empty value collection, including those built by the shared
        ' LoadFromDatabase; the setter can still replace it with Nothing.
        Me.PropertyValues = New PartsDbPropertyValueCollection()
    End Sub


End Class


Public Class PartsDbPropertyCollection
    Inherits PartsDbPropertyCollectionGeneratedBase

    Public Function FindByPropertyId(ByVal intPropertyId As Integer) As PartsDbProperty
        ' Turns the id into its key text, so 14 becomes "14", and returns Nothing when no item has
        ' that key.
        Return Me.Item(CStr(intPropertyId))
    End Function



End Class


Public Class PartsDbPropertyTable
    Inherits PartsDbPropertyTableGeneratedBase

    Public Sub New(ByVal strDbFileName As String)
        MyBase.New(strDbFileName)
    End Sub

    Public Sub New(ByVal strDbConn As SwDbConnection)
        MyBase.New(strDbConn)
    End Sub

    ''' <summary>
    ''' Tries ClassName.PropertyName for each class name in array order and returns the first match.
    ''' For example, {"Door", "Panel"} with "Width" tries "Door.Width", then "Panel.Width". An empty
    ''' array or no match gives Nothing, and any error text stops the search.
    ''' </summary>
    Public Overloads Function FindByPropertyFullName(ByVal strClassNames() As String, _
                                                               ByVal strPropertyLocalName As String, _
                                                               Optional ByRef strError As String = "") As PartsDbProperty

        'Try all classnames specified
        For Each strCn As String In strClassNames

            'First try strClassLocalName.strPropertyLocalName
            Dim dbPrp As PartsDbProperty = Me.FindByPropertyFullName(strCn & "." & strPropertyLocalName, strError)
            If Not dbPrp Is Nothing Then
                Return dbPrp
            End If

            'Abort if error
            If strError <> "" Then Return Nothing

        Next strCn

        'Not found
        Return Nothing

    End Function

End Class
