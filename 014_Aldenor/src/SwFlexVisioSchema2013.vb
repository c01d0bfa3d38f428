' Supplies one fixed set of package relationship types, part content types and XML namespaces
' through ISwFlexVisioSchema, so code that reads or writes the package takes its strings from one
' object. It also offers a namespace manager that lets XPath queries use the prefixes p and r.
Imports System.Xml
Imports System.Xml.Linq

Public Class SwFlexVisioSchema2013
    Implements ISwFlexVisioSchema

    ''' <summary>
    ''' Every relationship type and both namespaces below use the https scheme. The 2016 class holds
    ''' the same paths under http, so the two sets never compare equal as whole strings.
    ''' </summary>
    Public ReadOnly Property VisioRelationshipDocument As String = "https://schemas.microsoft.com/visio/2010/relationships/document" Implements ISwFlexVisioSchema.VisioRelationshipDocument
    Public ReadOnly Property VisioRelationshipPages As String = "https://schemas.microsoft.com/visio/2010/relationships/pages" Implements ISwFlexVisioSchema.VisioRelationshipPages
    Public ReadOnly Property VisioRelationshipPage As String = "https://schemas.microsoft.com/visio/2010/relationships/page" Implements ISwFlexVisioSchema.VisioRelationshipPage
    Public ReadOnly Property VisioRelationshipMasters As String = "https://schemas.microsoft.com/visio/2010/relationships/masters" Implements ISwFlexVisioSchema.VisioRelationshipMasters
    Public ReadOnly Property VisioRelationshipMaster As String = "https://schemas.microsoft.com/visio/2010/relationships/master" Implements ISwFlexVisioSchema.VisioRelationshipMaster
    Public ReadOnly Property VisioRelationshipCustomProperties As String = "https://schemas.openxmlformats.org/officeDocument/2006/relationships/custom-properties" Implements ISwFlexVisioSchema.VisioRelationshipCustomProperties
    Public ReadOnly Property VisioRelationshipImage As String = "https://schemas.openxmlformats.org/officeDocument/2006/relationships/image" Implements ISwFlexVisioSchema.VisioRelationshipImage

    ''' <summary>
    ''' Content types have no URI scheme. They are the same in both schema classes, and the image
    ''' types cover only JPEG and PNG parts.
    ''' </summary>
    Public ReadOnly Property VisioContentTypeRelationships As String = "application/vnd.openxmlformats-package.relationships+xml" Implements ISwFlexVisioSchema.VisioContentTypeRelationships
    Public ReadOnly Property VisioContentTypeMasters As String = "application/vnd.ms-visio.masters+xml" Implements ISwFlexVisioSchema.VisioContentTypeMasters
    Public ReadOnly Property VisioContentTypeMaster As String = "application/vnd.ms-visio.master+xml" Implements ISwFlexVisioSchema.VisioContentTypeMaster
    Public ReadOnly Property VisioContentTypePages As String = "application/vnd.ms-visio.pages+xml" Implements ISwFlexVisioSchema.VisioContentTypePages
    Public ReadOnly Property VisioContentTypePage As String = "application/vnd.ms-visio.page+xml" Implements ISwFlexVisioSchema.VisioContentTypePage
    Public ReadOnly Property VisioContentTypeJpeg As String = "image/jpeg" Implements ISwFlexVisioSchema.VisioContentTypeJpeg
    Public ReadOnly Property VisioContentTypePng As String = "image/png" Implements ISwFlexVisioSchema.VisioContentTypePng

    ''' <summary>
    ''' XNamespace converts implicitly from String. Namespace names compare as exact, case-sensitive
    ''' strings, so a document declared under any other spelling is not matched.
    ''' </summary>
    Public ReadOnly Property VisioSchemaMain As XNamespace = "https://schemas.microsoft.com/office/visio/2012/main" Implements ISwFlexVisioSchema.VisioSchemaMain
    Public ReadOnly Property VisioSchemaRelationships As XNamespace = "https://schemas.openxmlformats.org/officeDocument/2006/relationships" Implements ISwFlexVisioSchema.VisioSchemaRelationships

    Public ReadOnly Property NamespaceManager() As XmlNamespaceManager Implements ISwFlexVisioSchema.NamespaceManager

        Get

            ' A Static local in an instance property lives per object, so each schema object
            ' builds its manager on the first read and returns that same manager afterwards.
            Static objNamespaceManager As XmlNamespaceManager = Nothing

            If objNamespaceManager Is Nothing Then

                ' The prefixes p and r matter only to XPath run with this manager. Resolution goes
                ' by namespace URI, so a document may declare different prefixes.
                objNamespaceManager = New XmlNamespaceManager(New System.Xml.NameTable())
                objNamespaceManager.AddNamespace("p", VisioSchemaMain.ToString)
                objNamespaceManager.AddNamespace("r", VisioSchemaRelationships.ToString)

            End If

            Return objNamespaceManager

        End Get

    End Property
End Class
