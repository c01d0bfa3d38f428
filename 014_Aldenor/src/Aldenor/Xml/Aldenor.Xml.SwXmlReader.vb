Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Schema
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.IO
Imports Aldenor.Ioc
Imports Aldenor.Ioc.SwControlerContainer
Imports Aldenor.Strings

Namespace Aldenor.Xml
Public Class SwXmlReader
    ''' <summary>
    ''' Each call replaces this reader and shares mstrErrorMsg, so one instance runs one load at a
    ''' time.
    ''' </summary>
    Private WithEvents reader As XmlValidatingReader
    ''' <summary>
    ''' Empty means no error so far; validation only runs while it is empty.
    ''' </summary>
    Private mstrErrorMsg As String

    Public Function LoadAndValidate(ByVal strXmlFileName As String, ByVal strXsdFileName As String,
                                    ByVal assem As Assembly, ByRef strError As String) As XmlDocument
        Dim xscSchemas As New XmlSchemaCollection()
        Dim fsXsd As Stream
        Try
            Dim strAssemblyName = SwReflection.GetAssemblyName(assem)

            ''Retrieve stream object for the XSD schema 
            fsXsd = SwReflection.GetAssemblyResourceAsStream(assem, strXsdFileName, strError)
            ' A non-empty strError after the lookup is treated as failure.
            If strError <> "" Then Return Nothing

        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        End Try

        Dim txrXsd As New XmlTextReader(fsXsd)

        '' Now add name of schema file and XMLTextReader object to the collection.
        Try
            ' A schema error goes to mstrErrorMsg, not strError; the load below then skips
            ' validation and returns that message.
            xscSchemas.Add(strXsdFileName, txrXsd)
        Catch ex As Exception
            mstrErrorMsg = ex.Message
        End Try

        ' Add has already read the schema, so its stream can be closed here.
        fsXsd.Close()

        ''Now Load and validate xml file

        If SwFile.FileExists(strXmlFileName) Then
            Return Me.LoadAndValidate(strXmlFileName, xscSchemas, strError)
        End If

        ''Assume xmlfile is an embedded resource
        ''Read the requested xml from the given assembly
        Dim fsXml As Stream = SwStream.LoadFromAssembly(assem, strXmlFileName, strError)
        If fsXml Is Nothing Then
            mstrErrorMsg = ""
            Return Nothing
        End If

        Return Me.LoadAndValidate(fsXml, xscSchemas, strError)

    End Function

    Public Function LoadAndValidate(ByVal strXmlFileName As String, ByVal strXsdFileName As String,
                                    ByRef strError As String) As XmlDocument
        Dim xscSchemas As New XmlSchemaCollection()
        Try
            ' The schema is keyed by its file name without the folder; the full path is used to
            ' read it.
            xscSchemas.Add(Path.GetFileName(strXsdFileName), strXsdFileName)
        Catch ex As Exception
            mstrErrorMsg = ex.Message
        End Try
        Return Me.LoadAndValidate(strXmlFileName, xscSchemas, strError)
    End Function

    Public Function LoadAndValidate(ByVal strXmlFileName As String, ByVal xscSchemas As XmlSchemaCollection,
                                    ByRef strError As String) As XmlDocument
        Dim xdocInstance As New XmlDocument()
        ''Create an XmlTextReader for reading the xml
        Dim xtrInstance As New XmlTextReader(strXmlFileName)

        ' Now Create the XmlValidatingReader
        reader = New XmlValidatingReader(xtrInstance)
        ' Only local files are opened: DTDs or included schemas are not fetched from the network.
        reader.XmlResolver = New LocalFileResolver

        ' Add the XmlSchemaCollection
        ' Set the validation type to XSD (Schema)
        If mstrErrorMsg = "" Then
            reader.ValidationType = ValidationType.Schema
            reader.Schemas.Add(xscSchemas)
            ' Add the ValidationEventHandler
            AddHandler reader.ValidationEventHandler, AddressOf ValidationHandler
            ' Load the XmlDocument to the XmlValidatingReader
            mstrErrorMsg = ""
            Try
                ' With a handler attached, validation problems arrive through it; errors that
                ' still throw, such as malformed XML, are caught here.
                xdocInstance.Load(reader)
            Catch ex As Exception
                mstrErrorMsg = ex.Message
            End Try
        End If
        ' Both readers are closed on every path, including when the load was skipped.
        reader.Close()
        xtrInstance.Close()

        ' On success strError is left as the caller passed it.
        If mstrErrorMsg <> "" Then
            strError = mstrErrorMsg
            mstrErrorMsg = ""
            Return Nothing
        End If

        Return xdocInstance

    End Function

    Public Function LoadAndValidate(ByVal streamXmlFile As Stream, ByVal xscSchemas As XmlSchemaCollection,
                                    ByRef strError As String) As XmlDocument
        Dim xdocInstance As New XmlDocument()
        ''Create an XmlTextReader for reading the xml
        Dim xtrInstance As New XmlTextReader(streamXmlFile)

        ' Now Create the XmlValidatingReader
        reader = New XmlValidatingReader(xtrInstance)
        reader.XmlResolver = New LocalFileResolver

        ' Add the XmlSchemaCollection
        ' Set the validation type to XSD (Schema)
        If mstrErrorMsg = "" Then
            reader.ValidationType = ValidationType.Schema
            reader.Schemas.Add(xscSchemas)
            ' Add the ValidationEventHandler
            AddHandler reader.ValidationEventHandler, AddressOf ValidationHandler
            ' Load the XmlDocument to the XmlValidatingReader
            mstrErrorMsg = ""
            Try
                xdocInstance.Load(reader)
            Catch ex As Exception
                mstrErrorMsg = ex.Message
            End Try
        End If
        reader.Close()
        ' Closing the text reader also closes the caller's stream, so it cannot be reused
        ' afterwards.
        xtrInstance.Close()

        If mstrErrorMsg <> "" Then
            strError = mstrErrorMsg
            mstrErrorMsg = ""
            Return Nothing
        End If

        Return xdocInstance

    End Function

    Public Function LoadAndValidateString(ByVal strXml As String, ByVal strXsdFileName As String,
                                          ByRef strError As String) As XmlDocument
        Dim xdocInstance As New XmlDocument()
        Dim xscSchemas As New XmlSchemaCollection()

        ' Now Create the XmlValidatingReader
        reader = New XmlValidatingReader(strXml, XmlNodeType.Document, New XmlParserContext(Nothing, Nothing, Nothing, XmlSpace.None))
        reader.XmlResolver = New LocalFileResolver


        Try
            xscSchemas.Add(Path.GetFileName(strXsdFileName), strXsdFileName)
        Catch ex As Exception
            mstrErrorMsg = ex.Message
        End Try


        ' Add the XmlSchemaCollection
        ' Set the validation type to XSD (Schema)
        If mstrErrorMsg = "" Then
            reader.ValidationType = ValidationType.Schema
            reader.Schemas.Add(xscSchemas)
            ' Add the ValidationEventHandler
            AddHandler reader.ValidationEventHandler, AddressOf ValidationHandler
            ' Load the XmlDocument to the XmlValidatingReader
            mstrErrorMsg = ""
            Try
                xdocInstance.Load(reader)
            Catch ex As Exception
                mstrErrorMsg = ex.Message
            End Try
        End If
        reader.Close()

        If mstrErrorMsg <> "" Then
            strError = mstrErrorMsg
            mstrErrorMsg = ""
            Return Nothing
        End If

        Return xdocInstance

    End Function

    ''' <summary>
    ''' Only the first message is kept, and warnings fail the load too; CStr gives the severity's
    ''' number, for example "[1] " for a warning.
    ''' </summary>
    Private Sub ValidationHandler(ByVal sender As Object, ByVal args As ValidationEventArgs)
        ' Add error or warning to the ErrorsAndWarnings
        If mstrErrorMsg = "" Then mstrErrorMsg = "[" & CStr(args.Severity) & "] " & args.Message
    End Sub

    ''' <summary>
    ''' Opens local files only. The validator uses the schemas added to the reader only while it
    ''' has a resolver, so the reader gets this one rather than none.
    ''' </summary>
    Private Class LocalFileResolver
        Inherits XmlUrlResolver
        Public Overrides Function GetEntity(absoluteUri As Uri, role As String, ofObjectToReturn As Type) As Object
            If Not absoluteUri.IsFile Then Throw New XmlException("Not fetched: " & absoluteUri.ToString)
            Return MyBase.GetEntity(absoluteUri, role, ofObjectToReturn)
        End Function
    End Class


End Class
End Namespace
