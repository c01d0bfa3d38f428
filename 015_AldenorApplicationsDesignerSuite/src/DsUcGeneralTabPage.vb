' Builds a tab page's layout from its XML element. LoadFromXml reads six power-block ID
' attributes, then walks Sections, then Section, then Row, then Control. Each control element
' becomes an IDsUcControlProperties through DsUcControls.GetColumnControl. Document order is kept
' at every level. xmlTabPage must be assigned before LoadFromXml is called.
Imports Aldenor.Xml

Public Class DsUcGeneralTabPage
    Implements IDsUcTabPage

    ''' <summary>
    ''' One titled group of rows; ID and SectionTitle fall back to an empty string when the
    ''' attributes are absent.
    ''' </summary>
    Public Class Section
        Public SectionRows As New SectionRows
        Public ID As String = String.Empty
        Public SectionTitle As String = String.Empty
    End Class

    ''' <summary>
    ''' The controls of one row, left to right as they appear in the XML.
    ''' </summary>
    Public Class SectionRowControls
        Inherits List(Of IDsUcControlProperties)

    End Class

    ''' <summary>
    ''' A section's rows, top to bottom in document order.
    ''' </summary>
    Public Class SectionRows
        Inherits List(Of SectionRowControls)

    End Class

    ''' <summary>
    ''' Only appended to by LoadFromXml and never cleared, so a second call adds a duplicate copy of
    ''' every section.
    ''' </summary>
    Public Sections As New List(Of Section)()

    Property enmTabPageType As DsUcTabPageType Implements IDsUcTabPage.enmTabPageType
    Property strTabName As String Implements IDsUcTabPage.strTabName

    Property xmlTabPage As System.Xml.XmlElement Implements IDsUcTabPage.xmlTabPage

    Property PowerBlockHotID As String
    Property PowerBlockNeutralID As String
    Property PowerBlockNumberID As String
    Property PowerBlockTagID As String
    Property PowerBlockSectionID As String
    Property PowerBlockValueID As String

    Public Sub LoadFromXml() Implements IDsUcTabPage.LoadFromXml

        PowerBlockHotID = SwXml.GetAttributeString(xmlTabPage, "PowerBlockHotID", String.Empty)
        PowerBlockNeutralID = SwXml.GetAttributeString(xmlTabPage, "PowerBlockNeutralID", String.Empty)
        PowerBlockNumberID = SwXml.GetAttributeString(xmlTabPage, "PowerBlockNumberID", String.Empty)
        PowerBlockTagID = SwXml.GetAttributeString(xmlTabPage, "PowerBlockTagID", String.Empty)
        PowerBlockSectionID = SwXml.GetAttributeString(xmlTabPage, "PowerBlockSectionID", String.Empty)
        PowerBlockValueID = SwXml.GetAttributeString(xmlTabPage, "PowerBlockValueID", String.Empty)

        ' Sections are looked up only under this child; Section elements placed directly under the
        ' tab page element are not read.
        Dim xmlSections As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlTabPage, "Sections", False)

        For Each xmlSection As System.Xml.XmlElement In SwXml.FindChildElementsByName(xmlSections, "Section")
            Dim GeneralTabpageSection As New Section()
            GeneralTabpageSection.ID = SwXml.GetAttributeString(xmlSection, "ID", "")
            GeneralTabpageSection.SectionTitle = SwXml.GetAttributeString(xmlSection, "SectionTitle", "")
            Dim SectionRows_ As New SectionRows()
            For Each xmlRow As System.Xml.XmlElement In SwXml.FindChildElementsByName(xmlSection, "Row")
                Dim SectionRowControls_ As New SectionRowControls()
                For Each xmlControl As System.Xml.XmlElement In SwXml.FindChildElementsByName(xmlRow, "Control")
                    ' GetColumnControl decides the concrete control from the element itself, so
                    ' rows can mix control kinds.
                    Dim Ctrl_ As IDsUcControlProperties = DsUcControls.GetColumnControl(xmlControl)
                    SectionRowControls_.Add(Ctrl_)
                Next
                SectionRows_.Add(SectionRowControls_)
            Next
            ' Replaces the empty SectionRows created by the field initializer with the filled one.
            GeneralTabpageSection.SectionRows = SectionRows_
            Sections.Add(GeneralTabpageSection)
        Next

    End Sub
End Class
