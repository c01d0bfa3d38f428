' Holds one allowed value of a property together with its display text, display order, and
' optional master and table references. PropertyText, PropertyDisplayValue and PropertyDisplayText
' all read and write the same stored text, and fall back to PropertyValue when that text is empty.
' ParseXml fills only the value and its text from XML attributes. The remaining fields keep their
' defaults until a caller sets them.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.Data
Imports Aldenor.Data.VariantHandling
Imports Microsoft.Office.Interop

''' <summary>
''' class QLibPropertyValue
''' </summary>
''' <remarks>
''' class QLibPropertyValue
''' Each instance of this class is a possible value for a property having
''' options.
''' </remarks>
Public Class QLibPropertyValue

    'default property values
    Private mvarPropertyValue As String
    '*****************************************************************************
    '*****************************************************************************
    'private properties
    Private mvarPropertyText As String 'optional text to display to user, in place
    '                                  of PropertyValue.
    Private mvarParentProperty As QLibProperty  'pointer to parent property
    ''' <summary>
    ''' Integer fields start at 0, and ParseXml does not fill them.
    ''' </summary>
    Private mvarPropertyValueInteger As Integer
    Private mvarPropertyDisplayOrder As Integer
    Private mvarMasterValueInteger As Integer
    Private mvarMasterValueString As String  'For External Property Value Tables
    Private mvarPvTable As String
    ''' <summary>
    ''' Not set by ParseXml; it stays 0 until a caller assigns it.
    ''' </summary>
    Private mvarPVID As Integer

	Public Sub New()

	End Sub
	'*****************************************************************************
	'*****************************************************************************
	'property value property
	Public Property PropertyValue() As String
		Get
			PropertyValue = mvarPropertyValue
		End Get
		Set(ByVal newvalue As String)
			mvarPropertyValue = newvalue
		End Set
	End Property

	'*****************************************************************************
	'property text property
	Public Property PropertyText() As String
		Get
			' Empty or unset text falls back to the value, so a value of 3 with no text displays
			' as 3.
			If mvarPropertyText = "" Then
				PropertyText = mvarPropertyValue
			Else
				PropertyText = mvarPropertyText
			End If
		End Get
		Set(ByVal newvalue As String)
			mvarPropertyText = newvalue
		End Set
	End Property

	'*****************************************************************************
	'PropertyDisplayValue property
	Public Property PropertyDisplayValue() As String
		Get
			' Same stored text and fallback as PropertyText, so setting this property also changes
			' what PropertyText returns.
			If mvarPropertyText = "" Then
				PropertyDisplayValue = mvarPropertyValue
			Else
				PropertyDisplayValue = mvarPropertyText
			End If
		End Get
		Set(ByVal newvalue As String)
			' Writes the shared text field, not the value.
			mvarPropertyText = newvalue
		End Set
	End Property
	'*****************************************************************************
	'PropertyDisplayText property
	Public Property PropertyDisplayText() As String
		Get
			' A third view of the same text with the same fallback. All three setters share one
			' field, so the last one assigned wins.
			If mvarPropertyText = "" Then
				PropertyDisplayText = mvarPropertyValue
			Else
				PropertyDisplayText = mvarPropertyText
			End If
		End Get
		Set(ByVal newvalue As String)
			mvarPropertyText = newvalue
		End Set
	End Property
	'*****************************************************************************
	'PropertyDisplayOrder property
	Public Property PropertyDisplayOrder() As Integer
		Get
			PropertyDisplayOrder = mvarPropertyDisplayOrder
		End Get
		Set(ByVal newvalue As Integer)
			mvarPropertyDisplayOrder = newvalue
		End Set
	End Property
	'*****************************************************************************

	'*****************************************************************************
	'Master Integer Property
	Public Property MasterValueInteger() As Integer
		Get
			MasterValueInteger = mvarMasterValueInteger
		End Get
		Set(ByVal newvalue As Integer)
			mvarMasterValueInteger = newvalue
		End Set
	End Property

	'*****************************************************************************
	'Master String Property
	Public Property MasterValueString() As String
		Get
			MasterValueString = mvarMasterValueString
		End Get
		Set(ByVal newvalue As String)
			mvarMasterValueString = newvalue
		End Set
	End Property
	'*****************************************************************************
	'parent property
	Public Property ParentProperty() As QLibProperty
		Get
			ParentProperty = mvarParentProperty
		End Get
		Set(ByVal newvalue As QLibProperty)
			mvarParentProperty = newvalue
		End Set
	End Property

	'*****************************************************************************
	'PvTable property
	Public Property PvTable() As String
		Get

            Return mvarPvTable
		End Get
		Set(ByVal newvalue As String)

            mvarPvTable = newvalue
		End Set
	End Property
	'*****************************************************************************
	'PVID property
	Public Property PVID() As Integer
		Get
            Return mvarPVID
		End Get
		Set(ByVal newvalue As Integer)

            mvarPVID = newvalue
		End Set
	End Property

    '*****************************************************************************************
    'populate class from properties
    Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As QLibPropertyValue
        Dim objPropertyValue As New QLibPropertyValue

        With objPropertyValue
            ' A missing propertytext attribute stores empty text, so the getters show
            ' PropertyValue instead.
            .PropertyText = GetAttributeValue(xmlParent, "propertytext", "")
            .PropertyValue = GetAttributeValue(xmlParent, "propertyvalue", "")
        End With

        ' Nothing here can fail, so strError is always cleared, overwriting any earlier message
        ' from the caller.
        strError = ""
        Return objPropertyValue

    End Function
    ' ******************************************************************************************

End Class
