' Holds the settings for one node property: its display text, whether it is read from or written
' to XML and the database, edit restrictions, format and Pz info, a default value and earlier
' names. The getters for label, column heading and database field name fall back to other values
' while their own field is empty, so these follow the property name until set explicitly. Clone
' builds a new definition through the constructor and then copies the settings across, giving the
' copy its own name list and format info.
Imports Aldenor.Qt.Dx
Imports Aldenor.Types


Namespace Node.Base
    ''' <summary>
    ''' Describes one typed property of a node: its names, labels and headings, and whether it is
    ''' loaded from or saved to XML and the database.
    ''' </summary>
    Public Class VeltaLiaNodePropertyDefinition


        ''' <summary>
        ''' The property name is what a definition shows wherever it is turned into text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return mvarPropertyName
        End Function

        ''' <summary>
        ''' In Visual Basic, the = operator treats Nothing as equal to an empty string, so passing
        ''' Nothing as the label leaves the label derived from the name, just as an empty string
        ''' does.
        ''' </summary>
        Public Sub New(ByVal strPropertyName As String, ByVal strPropertyLabel As String)
            mvarPropertyName = strPropertyName
            mvarPropertyLabel = strPropertyLabel
        End Sub

        Dim mvarIsPrimaryKey As Boolean = False
        Public Property IsPrimaryKey() As Boolean
            Get
                Return mvarIsPrimaryKey
            End Get
            Set(ByVal Value As Boolean)
                mvarIsPrimaryKey = Value
            End Set
        End Property

        ''' <summary>
        ''' The name feeds ToString, the derived label and the fallback database field name, so
        ''' changing it changes all three wherever they are still unset.
        ''' </summary>
        Dim mvarPropertyName As String = String.Empty
        Public Property PropertyName() As String
            Get
                Return mvarPropertyName
            End Get
            Set(ByVal Value As String)
                mvarPropertyName = Value
            End Set
        End Property

        Dim mvarPropertyLabel As String = String.Empty
        Public Property PropertyLabel() As String
            Get
                ' An unset label is derived from the property name on every read, so renaming the
                ' property also changes the derived label.
                If mvarPropertyLabel = String.Empty Then Return SwString.StrUncram(Me.PropertyName)
                Return mvarPropertyLabel
            End Get
            Set(ByVal Value As String)
                mvarPropertyLabel = Value
            End Set
        End Property

        ''' <summary>
        ''' Example: with heading and label both empty, the heading is StrUncram applied to the
        ''' name; setting only the label makes the heading return that label.
        ''' </summary>
        Dim mvarColumnHeading As String = String.Empty
        Public Property ColumnHeading() As String
            Get
                ' The fallback chain is heading, then label, then the value derived from the name.
                If mvarColumnHeading = String.Empty Then Return Me.PropertyLabel
                Return mvarColumnHeading
            End Get
            Set(ByVal Value As String)
                mvarColumnHeading = Value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the headings above, the group heading has no fallback, so an unset value reads
        ''' back as an empty string.
        ''' </summary>
        Dim mvarGroupHeading As String = String.Empty
        Public Property GroupHeading() As String
            Get
                Return mvarGroupHeading
            End Get
            Set(ByVal Value As String)
                mvarGroupHeading = Value
            End Set
        End Property

        ''' <summary>
        ''' All four persistence flags start False, so a new definition is neither loaded nor saved
        ''' through XML or the database until a caller sets them.
        ''' </summary>
        Dim mvarLoadFromXml As Boolean = False
        Public Property LoadFromXml() As Boolean
            Get
                Return mvarLoadFromXml
            End Get
            Set(ByVal Value As Boolean)
                mvarLoadFromXml = Value
            End Set
        End Property

        Dim mvarSaveToXml As Boolean = False
        Public Property SaveToXml() As Boolean
            Get
                Return mvarSaveToXml
            End Get
            Set(ByVal Value As Boolean)
                mvarSaveToXml = Value
            End Set
        End Property

        Dim mvarLoadFromDatabase As Boolean = False
        Public Property LoadFromDatabase() As Boolean
            Get
                Return mvarLoadFromDatabase
            End Get
            Set(ByVal Value As Boolean)
                mvarLoadFromDatabase = Value
            End Set
        End Property

        Dim mvarSaveToDatabase As Boolean = False
        Public Property SaveToDatabase() As Boolean
            Get
                Return mvarSaveToDatabase
            End Get
            Set(ByVal Value As Boolean)
                mvarSaveToDatabase = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting this to an empty string or Nothing restores the fallback, because both compare
        ''' equal to String.Empty here.
        ''' </summary>
        Dim mvarDatabaseFieldName As String = String.Empty
        Public Property DatabaseFieldName() As String
            Get
                ' With no explicit field name, the property name is used as the database column
                ' name.
                If mvarDatabaseFieldName = String.Empty Then Return Me.PropertyName
                Return mvarDatabaseFieldName
            End Get
            Set(ByVal Value As String)
                mvarDatabaseFieldName = Value
            End Set
        End Property

        Dim mvarIsQtnid As Boolean = False
        Public Property IsQtnid() As Boolean
            Get
                Return mvarIsQtnid
            End Get
            Set(ByVal Value As Boolean)
                mvarIsQtnid = Value
            End Set
        End Property

        Dim mvarDontAllowUserEdit As Boolean = False
        Public Property DontAllowUserEdit() As Boolean
            Get
                Return mvarDontAllowUserEdit
            End Get
            Set(ByVal Value As Boolean)
                mvarDontAllowUserEdit = Value
            End Set
        End Property


        Dim mvarAllowFreeForm As Boolean = False
        Public Property AllowFreeForm() As Boolean
            Get
                Return mvarAllowFreeForm
            End Get
            Set(ByVal Value As Boolean)
                mvarAllowFreeForm = Value
            End Set
        End Property


        ''' <summary>
        ''' Each definition starts with its own new format info instance rather than a shared one.
        ''' </summary>
        Dim mvarFormatInfo As New VeltaLiaNodePropertyFormatInfo
        Public Property FormatInfo() As VeltaLiaNodePropertyFormatInfo
            Get
                Return mvarFormatInfo
            End Get
            Set(ByVal Value As VeltaLiaNodePropertyFormatInfo)
                mvarFormatInfo = Value
            End Set
        End Property

        ''' <summary>
        ''' As with the format info, each definition starts with its own new Pz info instance.
        ''' </summary>
        Dim mvarPzInfo As New VeltaLiaNodePropertyPzInfo
        Public Property PzInfo() As VeltaLiaNodePropertyPzInfo
            Get
                Return mvarPzInfo
            End Get
            Set(ByVal Value As VeltaLiaNodePropertyPzInfo)
                mvarPzInfo = Value
            End Set
        End Property

        ''' <summary>
        ''' The default value starts as Nothing until a caller assigns one.
        ''' </summary>
        Dim mvarDefaultValue As VeltaLiaDxBase
        Public Property DefaultValue() As VeltaLiaDxBase
            Get
                Return mvarDefaultValue
            End Get
            Set(ByVal Value As VeltaLiaDxBase)
                mvarDefaultValue = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored list itself, so callers can add earlier names to it
        ''' directly; the setter also accepts Nothing.
        ''' </summary>
        Dim mvarPreviousNames As New List(Of String)
        Public Property PreviousNames() As List(Of String)
            Get
                Return mvarPreviousNames
            End Get
            Set(ByVal Value As List(Of String))
                mvarPreviousNames = Value
            End Set
        End Property

        ''' <summary>
        ''' PzInfo and DefaultValue are not assigned here, so the copy keeps the new Pz info and the
        ''' Nothing default value that its field initializers give it.
        ''' </summary>
        Public Function Clone() As VeltaLiaNodePropertyDefinition
            ' The label is read through its getter, so a clone of a definition with no label
            ' stores the derived label as a fixed value.
            Clone = New VeltaLiaNodePropertyDefinition(PropertyName, PropertyLabel)
            With Me
                Clone.LoadFromXml = .LoadFromXml
                Clone.SaveToXml = .SaveToXml
                Clone.LoadFromDatabase = .LoadFromDatabase
                Clone.SaveToDatabase = .SaveToDatabase
                ' The field name is read through its getter, so an unset field name is stored on
                ' the copy as the current property name. Renaming the copy later does not change
                ' its database field name.
                Clone.DatabaseFieldName = .DatabaseFieldName
                ' A new list is built from the original, so names added to either list later do
                ' not appear in the other, and a Nothing list stays Nothing.
                Clone.PreviousNames = If(.PreviousNames Is Nothing, Nothing, New List(Of String)(.PreviousNames))
                Clone.IsPrimaryKey = .IsPrimaryKey
                Clone.IsQtnid = .IsQtnid
                ' This reads the field rather than the property. An unset heading therefore stays
                ' unset and keeps following the clone's label.
                If .mvarColumnHeading <> String.Empty Then Clone.ColumnHeading = .mvarColumnHeading
                Clone.DontAllowUserEdit = .DontAllowUserEdit
                Clone.AllowFreeForm = .AllowFreeForm
                ' The format info is cloned, so range changes on the copy do not affect the
                ' original.
                Clone.FormatInfo = .FormatInfo.Clone()
                ' The group heading has no fallback, so copying it through the property keeps an
                ' empty value empty.
                Clone.GroupHeading = .GroupHeading
            End With
        End Function

    End Class
End Namespace
