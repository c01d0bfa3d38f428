' Wraps one Niagara XML element and caches its properties element, so callers can read names and
' typed property values without handling the XML themselves. Assigning XmlNode, whether through
' the constructor or directly, refreshes the cache. Clearing it makes the name-like properties and
' Description return empty strings.
Imports System.Xml

Namespace Node.Devices.Niagara
Public Class VeltaLiaNiagaraNodeWrapper

  Public Property XmlNode As XmlElement
    Get
      Return mvarXmlNode
    End Get
    Set(value As XmlElement)
      ' The properties element is looked up once, here, so XmlProperties stays in step with
      ' XmlNode and the getters below do not search again on each call.
      mvarXmlNode = value
      If value Is Nothing Then
        mvarXmlProperties = Nothing
      Else
        mvarXmlProperties = VeltaLiaNiagaraXmlFile.Node.GetProperties(value)
      End If
    End Set
  End Property
  Private mvarXmlNode As XmlElement

  ''' <summary>
  ''' Holds Nothing whenever XmlNode is Nothing. The GetProperty functions below pass it on
  ''' unchecked, so the shared helper receives it either way.
  ''' </summary>
  Public ReadOnly Property XmlProperties As XmlElement
    Get
      Return mvarXmlProperties
    End Get
  End Property
  Private mvarXmlProperties As XmlElement

  Public Sub New(xeNode As XmlElement)
    Me.XmlNode = xeNode
  End Sub

  Public ReadOnly Property Swid As String
    Get
      If XmlNode Is Nothing Then Return String.Empty
      Return VeltaLiaNiagaraXmlFile.Node.GetSwid(XmlNode)
    End Get
  End Property

  Public ReadOnly Property Name As String
    Get
      If XmlNode Is Nothing Then Return String.Empty
      Return VeltaLiaNiagaraXmlFile.Node.GetName(XmlNode)
    End Get
  End Property

  ''' <summary>
  ''' Walks up to intIncludeParentNameLevels ancestors and puts each name in front, joined by "_".
  ''' For example, the node Temp under AHU1 under Site, with 2 levels, gives "Site_AHU1_Temp". A
  ''' level of 0 or less returns only the node's own name.
  ''' </summary>
  Default Public ReadOnly Property NameWithParentNames(intIncludeParentNameLevels As Integer) As String
    Get
      If XmlNode Is Nothing Then Return String.Empty
      Dim xe As XmlElement = XmlNode
      Dim strResult As String = VeltaLiaNiagaraXmlFile.Node.GetName(xe)
      For intCount As Integer = 1 To intIncludeParentNameLevels
        xe = Aldenor.Xml.SwXml.ParentElement(xe)
        ' Stops early at the top of the document, so asking for more levels than exist returns the
        ' full chain without failing.
        If xe Is Nothing Then Exit For
        strResult = VeltaLiaNiagaraXmlFile.Node.GetName(xe) & "_" & strResult
      Next
      Return strResult
    End Get
  End Property

  Public ReadOnly Property [Class] As String
    Get
      If XmlNode Is Nothing Then Return String.Empty
      Return VeltaLiaNiagaraXmlFile.Node.GetClass(XmlNode)
    End Get
  End Property

  Public ReadOnly Property Description As String
    Get
      If XmlProperties Is Nothing Then Return String.Empty
      Return Aldenor.Xml.SwXml.XmlProperties.GetPropertyString(XmlProperties, "description", "")
    End Get
  End Property

  Public Function GetPropertyString(strPropertyPath As String, Optional strDefaultValue As String = "") As String
    Return Aldenor.Xml.SwXml.XmlProperties.GetPropertyString(XmlProperties, strPropertyPath, strDefaultValue)
  End Function

  Public Function GetPropertyInteger(strPropertyPath As String, Optional intDefaultValue As Integer = 0) As Integer
    Return Aldenor.Xml.SwXml.XmlProperties.GetPropertyInteger(XmlProperties, strPropertyPath, intDefaultValue)
  End Function

  Public Function GetPropertyBoolean(strPropertyPath As String, Optional boolDefault As Boolean = False) As Boolean
    Return Aldenor.Xml.SwXml.XmlProperties.GetPropertyBoolean(XmlProperties, strPropertyPath, boolDefault)
  End Function

  Public Function GetPropertyColor(strPropertyPath As String, colorDefault As System.Drawing.Color) As System.Drawing.Color
    Return Aldenor.Xml.SwXml.XmlProperties.GetPropertyColor(XmlProperties, strPropertyPath, colorDefault)
  End Function

  Public Function GetPropertyFont(strPropertyPath As String, fontDefault As Aldenor.Drawing.SwFont) As Aldenor.Drawing.SwFont
    Return Aldenor.Xml.SwXml.XmlProperties.GetPropertyFont(XmlProperties, strPropertyPath, fontDefault)
  End Function

End Class
End Namespace
