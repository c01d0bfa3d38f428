' Loads an input tab page from its XML element. It reads the enabler ID attribute, then an
' optional Columns element, then an optional Points element. The points are loaded against the
' columns already read, so the two lists share column definitions.
Imports Aldenor.Xml

Public Class DsUcIOInputTabPage
    Implements IDsUcTabPage

    Public ControllerTabPageColumns As New DsUcTabPageColumnList()
    Public ControllerTabPagePoints As New DsUcPointList()


    Property enmTabPageType As DsUcTabPageType Implements IDsUcTabPage.enmTabPageType
    Property strTabName As String Implements IDsUcTabPage.strTabName
    Property xmlTabPage As System.Xml.XmlElement Implements IDsUcTabPage.xmlTabPage

    Private mvarEnablerValueID As String
    Public Property EnablerValueID() As String
        Get
            EnablerValueID = mvarEnablerValueID
        End Get
        Set(ByVal Value As String)
            mvarEnablerValueID = Value
        End Set
    End Property

    Public Sub LoadFromXml() Implements IDsUcTabPage.LoadFromXml

        ' Writes the backing field directly; an absent attribute is given String.Empty as its
        ' fallback.
        mvarEnablerValueID = SwXml.GetAttributeString(xmlTabPage, "EnablerValueID", String.Empty)

        Dim xmlTabPageColumns As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlTabPage, "Columns", False)
        ' If there is no Columns element, the column list is left as it was, which is empty on a
        ' first load.
        If Not xmlTabPageColumns Is Nothing Then ControllerTabPageColumns.LoadFromXml(xmlTabPageColumns)

        Dim xmlTabPagePoints As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlTabPage, "Points", False)
        ' This must stay after the columns load, because the points receive the filled column
        ' list.
        If Not xmlTabPagePoints Is Nothing Then ControllerTabPagePoints.LoadFromXml(xmlTabPagePoints, ControllerTabPageColumns)

    End Sub

End Class
