' Stand-in for DSOFile (OLE document properties; no COM here): summary and custom properties of a file are kept in a plain XML file beside it (<file>.dsoprops.xml).
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace DSOFile

    ''' <summary>
    ''' The stub's Open never reads its options argument, so these values change nothing here,
    ''' whereas DSOFile applies them when it opens a file.
    ''' </summary>
    Public Enum dsoFileOpenOptions
        dsoOptionDefault = 0
        dsoOptionUseMBCStringsForNewSets = 2
    End Enum

    Public Class SummaryProperties
        Public Property Title As String = String.Empty
        Public Property Subject As String = String.Empty
        Public Property Author As String = String.Empty
        Public Property Keywords As String = String.Empty
        Public Property Comments As String = String.Empty
        Public Property Category As String = String.Empty
        Public Property RevisionNumber As String = String.Empty
        Public Property ApplicationName As String = String.Empty
    End Class

    Public Class CustomProperty
        Public Property Name As String = String.Empty
        Public Property Value As Object
        ''' <summary>1 = string (0 would be an empty/unknown property).</summary>
        Public ReadOnly Property [Type] As Integer
            Get
                ' Always 1, even for a Value that is not a string, and values loaded by Open are
                ' strings, whereas DSOFile reports each property's stored type.
                Return 1
            End Get
        End Property
    End Class

    ''' <summary>
    ''' There is no Add, unlike DSOFile's CustomProperties, whose Add creates a named custom
    ''' property.
    ''' </summary>
    Public Class CustomProperties
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of CustomProperty)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As CustomProperty
            Get
                If TypeOf index Is String Then Return Items.Find(Function(p) String.Equals(p.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                Return Items(CInt(index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    <ProgId("DSOFile.OleDocumentProperties")>
    Public Class OleDocumentPropertiesClass
        Private mFile As String
        Private mReadOnly As Boolean
        Public ReadOnly Property SummaryProperties As New SummaryProperties
        Public ReadOnly Property CustomProperties As New CustomProperties

        Public Sub Open(sfilename As String, Optional [readOnly] As Boolean = False, Optional options As dsoFileOpenOptions = dsoFileOpenOptions.dsoOptionDefault)
            If Not IO.File.Exists(sfilename) Then Throw New COMException("The system cannot find the file specified.", &H80070002)
            mFile = sfilename
            mReadOnly = [readOnly]
            CustomProperties.Items.Clear()
            If Not IO.File.Exists(mFile & ".dsoprops.xml") Then Return
            Dim x = XElement.Load(mFile & ".dsoprops.xml")
            Dim s = x.<Summary>.FirstOrDefault()
            If s IsNot Nothing Then
                SummaryProperties.Title = s.@Title : SummaryProperties.Subject = s.@Subject : SummaryProperties.Author = s.@Author
                SummaryProperties.Keywords = s.@Keywords : SummaryProperties.Comments = s.@Comments : SummaryProperties.Category = s.@Category
                SummaryProperties.RevisionNumber = s.@RevisionNumber : SummaryProperties.ApplicationName = s.@ApplicationName
            End If
            For Each p In x.<Property>
                CustomProperties.Items.Add(New CustomProperty With {.Name = p.@Name, .Value = p.Value})
            Next
        End Sub

        Public Sub Save()
            If mFile Is Nothing OrElse mReadOnly Then Throw New COMException("The document is read-only or not open.", &H80030005)
            Dim s = SummaryProperties
            Dim x As New XElement("OleDocumentProperties", New XElement("Summary", New XAttribute("Title", s.Title), New XAttribute("Subject", s.Subject),
                New XAttribute("Author", s.Author), New XAttribute("Keywords", s.Keywords), New XAttribute("Comments", s.Comments),
                New XAttribute("Category", s.Category), New XAttribute("RevisionNumber", s.RevisionNumber), New XAttribute("ApplicationName", s.ApplicationName)))
            For Each p In CustomProperties.Items
                x.Add(New XElement("Property", New XAttribute("Name", p.Name), If(p.Value Is Nothing, String.Empty, p.Value.ToString())))
            Next
            x.Save(mFile & ".dsoprops.xml")
        End Sub

        Public Sub Close(Optional saveBeforeClose As Boolean = False)
            If saveBeforeClose Then Save()
            mFile = Nothing
        End Sub
    End Class

    Public Class OleDocumentProperties
        Inherits OleDocumentPropertiesClass
    End Class
End Namespace
