' Resolves dotted cell paths against a shape's XML element and finds or creates the named sections
' it holds. A path with one part names a top-level Cell, two parts reach the User, Property or an
' indexed Geometry section, and three parts reach a row by index or name in the Paragraph,
' Character, Action or Connection sections. Every step passes the create flag down, so one call
' either builds the whole missing chain of section, row and cell or stops with Nothing at the
' first missing level.
#Region "Imports"

Imports System.Web.Services
Imports System.Runtime.InteropServices
Imports Aldenor.Types
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports Aldenor.Com
Imports Ionic.Zip

#End Region

Public Class SwFlexVisioShapeSheet
    Implements ISwFlexVisioShapeSheetProvider

#Region "Properties"

    Public Property XmlView As XElement
    Public Property Schema As ISwFlexVisioSchema

#End Region

#Region "Create/Get"

    Public Sub New(ByRef schema As ISwFlexVisioSchema, ByRef xView As XElement)
        Me.Schema = schema
        Me.XmlView = xView
    End Sub

    ''' <summary>
    ''' Returns itself, so a shape and a bare shape sheet can both be used through the same provider
    ''' interface.
    ''' </summary>
    Public Function GetShapeSheet() As SwFlexVisioShapeSheet Implements ISwFlexVisioShapeSheetProvider.GetShapeSheet
        Return Me
    End Function

    Default Public ReadOnly Property GetCell(strPath As String) As SwFlexVisioLazyReadWriteCell
        Get
            Return New SwFlexVisioLazyReadWriteCell(Me, strPath)
        End Get
    End Property

    ''' <summary>
    ''' Empty parts are dropped by the split, so "User..Color" resolves like "User.Color"; a path
    ''' with more than three parts, or an unknown prefix, gives Nothing. Prefix matching ignores
    ''' case.
    ''' </summary>
    Public Function GetDirectCell(strPath As String, boolCreateIfNotExist As Boolean) As SwFlexVisioCell Implements ISwFlexVisioShapeSheetProvider.GetDirectCell
        Dim arr = strPath.Split(New String() {"."}, StringSplitOptions.RemoveEmptyEntries)
        If arr.Count = 1 Then
            Dim xCell As XElement = XmlView.XPathSelectElement(String.Format("p:Cell[@N={0}]", SwFlexVisio.Quote(arr(0))), Schema.NamespaceManager)
            If xCell Is Nothing Then
                If boolCreateIfNotExist Then
                    xCell = New XElement(Schema.VisioSchemaMain + "Cell", New XAttribute("N", arr(0)))
                    GetShapeSheet().XmlView.Add(xCell)
                Else
                    Return Nothing
                End If
            End If
            Return New SwFlexVisioCell(xCell)
        ElseIf arr.Count = 2 Then
            Select Case arr(0).ToLower
                Case "user"
                    ' A user path such as "User.Color" reads the Value cell of the row named
                    ' Color; "Prop" paths do the same in the section named Property.
                    Return GetUserSection(boolCreateIfNotExist)?.GetRowByName(arr(1), boolCreateIfNotExist)?("Value", boolCreateIfNotExist)
                Case "prop"
                    Return GetPropertySection(boolCreateIfNotExist)?.GetRowByName(arr(1), boolCreateIfNotExist)?("Value", boolCreateIfNotExist)
                Case Else
                    ' The text after the eight-letter prefix is parsed and reduced by one, so a
                    ' suffix of 2 selects the Geometry section with IX 1; any result below zero is
                    ' clamped to 0.
                    If arr(0).ToLower.StartsWith("geometry") Then
                        Dim intIndex As Integer = SwInteger.Parse(arr(0).Substring(8)) - 1
                        If intIndex < 0 Then intIndex = 0
                        ' Geometry cells are looked up directly under the section element, not
                        ' inside one of its rows.
                        Return GetGeometrySection(intIndex, boolCreateIfNotExist)?.GetCell(arr(1), boolCreateIfNotExist)
                    Else
                        Return Nothing
                    End If
            End Select
        ElseIf arr.Count = 3 Then
            Select Case arr(0).ToLower
                Case "paragraph"
                    ' The middle part is parsed as the row's IX, so "Paragraph.0.HorzAlign" reads
                    ' the HorzAlign cell of row IX 0.
                    Return GetParagraphSection(boolCreateIfNotExist)?.GetRowByIndex(SwInteger.Parse(arr(1)), boolCreateIfNotExist)?(arr(2), boolCreateIfNotExist)
                Case "character", "char"
                    Return GetCharacterSection(boolCreateIfNotExist)?.GetRowByIndex(SwInteger.Parse(arr(1)), boolCreateIfNotExist)?(arr(2), boolCreateIfNotExist)
                Case "actions", "action"
                    ' Action and connection rows are found by their N name rather than by index;
                    ' both singular and plural prefixes are accepted.
                    Return GetActionSection(boolCreateIfNotExist)?.GetRowByName(arr(1), boolCreateIfNotExist)?(arr(2), boolCreateIfNotExist)
                Case "connections", "connection"
                    Return GetConnectionSection(boolCreateIfNotExist)?.GetRowByName(arr(1), boolCreateIfNotExist)?(arr(2), boolCreateIfNotExist)
            End Select
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first Section with that N; a created section is appended after the element's
    ''' existing children.
    ''' </summary>
    Public Function GetSection(strName As String, Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioSection
        Dim xSection As XElement = XmlView.XPathSelectElement(String.Format("p:Section[@N={0}]", SwFlexVisio.Quote(strName)), Schema.NamespaceManager)
        If xSection Is Nothing Then
            If boolCreateIfNotExist Then
                xSection = New XElement(Schema.VisioSchemaMain + "Section", New XAttribute("N", strName))
                XmlView.Add(xSection)
            Else
                Return Nothing
            End If
        End If

        Return New SwFlexVisioSection(Me.Schema, xSection)
    End Function

    ''' <summary>
    ''' Both N and IX must match, so several sections with the same name but different indexes can
    ''' exist side by side.
    ''' </summary>
    Public Function GetIndexedSection(strName As String, intIndex As Integer, Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioSection
        Dim xSection As XElement = XmlView.XPathSelectElement(String.Format("p:Section[@N={0} and @IX={1}]", SwFlexVisio.Quote(strName), SwFlexVisio.Quote(intIndex)), Schema.NamespaceManager)
        If xSection Is Nothing Then
            If boolCreateIfNotExist Then
                xSection = New XElement(Schema.VisioSchemaMain + "Section", New XAttribute("N", strName), New XAttribute("IX", intIndex))
                XmlView.Add(xSection)
            Else
                Return Nothing
            End If
        End If

        Return New SwFlexVisioSection(Me.Schema, xSection)
    End Function

    Public Function GetUserSection(Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioSection
        Return GetSection("User", boolCreateIfNotExist)
    End Function

    Public Function GetPropertySection(Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioSection
        ' The "prop" path prefix leads here, where the section itself is named Property.
        Return GetSection("Property", boolCreateIfNotExist)
    End Function

    Public Function GetConnectionSection(Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioSection
        Return GetSection("Connection", boolCreateIfNotExist)
    End Function

    ''' <summary>
    ''' The index is the zero-based IX, already reduced by one when it comes from a Geometry path.
    ''' </summary>
    Public Function GetGeometrySection(intIndex As Integer, Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioSection
        Return GetIndexedSection("Geometry", intIndex, boolCreateIfNotExist)
    End Function

    Public Function GetParagraphSection(Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioSection
        Return GetSection("Paragraph", boolCreateIfNotExist)
    End Function

    Public Function GetCharacterSection(Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioSection
        Return GetSection("Character", boolCreateIfNotExist)
    End Function

    Public Function GetActionSection(Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioSection
        Return GetSection("Action", boolCreateIfNotExist)
    End Function


#End Region

End Class
