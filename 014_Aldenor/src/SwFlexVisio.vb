' Finds where Visio is installed and which version it is through the registry, and offers helpers
' for reading and writing the XML parts of a Visio package. The executable path comes from a
' two-step lookup, from the Visio.Drawing CLSID to that CLSID's LocalServer32 entry. That path is
' the base for both the stencil path and the executable's product version. The major version is
' found separately, by probing per-user Office keys. The package helpers resolve a relationship to
' a PackagePart, load its XML into an XDocument and write it back; the XElement helpers then
' search that XML by local name, by attribute or by relationship id.
Imports System.IO
Imports System.IO.Packaging
Imports System.Xml
Imports System.Xml.XPath

Imports Microsoft.Win32

Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Types

Public Class SwFlexVisio

#Region "Constants"
    Public Shared ReadOnly Property VisioStencilBasicFlowchartUS As String = "BASFLO_U.VSSX"
    Public Shared ReadOnly Property VisioStencilBasicFlowchartMetric As String = "BASFLO_M.VSSX"
    Public Shared ReadOnly Property VisioExeVersion2010RTM As String = "14.0.4763.1000"
    Public Shared ReadOnly Property VisioExeVersion2010SP1 As String = "14.0.6029.1000"
    ''' <summary>
    ''' IsVisio2010SP2OrLater uses this as the lowest accepted product version when the detected
    ''' version is 2010.
    ''' </summary>
    Public Shared ReadOnly Property VisioExeVersion2010SP2 As String = "14.0.7015.1000"
    Public Shared ReadOnly Property ClsIdVisio As String = "{00021A00-0000-0000-C000-000000000046}"
#End Region

#Region "Stencils"
   ''' <summary>
   ''' Builds the path as the executable's folder plus "Visio Content", the fixed folder "1033" and
   ''' the file name. For example, an executable at C:\V\VISIO.EXE and BASFLO_U.VSSX give C:\V\Visio
   ''' Content\1033\BASFLO_U.VSSX. On failure it returns Nothing and writes a message to strError;
   ''' on success strError is left as the caller passed it.
   ''' </summary>
   Public Shared Function GetStencilFullPath(ByVal strStencilFileName As String,
                                             ByRef strError As String) As String
      Dim strVisioExeFullPath As String = GetVisioExeFullPath()

      ' GetVisioExeFullPath reports every failure as String.Empty, so this single check covers a
      ' missing key, a missing value and a swallowed exception.
      If strVisioExeFullPath = String.Empty Then
         strError = "Failed to get stencil path: Unknown Visio install location"
         Return Nothing
      End If

      Dim strStencilFullPath As String = Path.Combine _
      (Path.GetDirectoryName(strVisioExeFullPath), "Visio Content",
       "1033", strStencilFileName)

      If Not SwFile.FileExists(strStencilFullPath) Then
         strError = $"Stencil does not exist: {strStencilFullPath}"
         Return Nothing
      End If

      Return strStencilFullPath
   End Function
#End Region

#Region "GetInstalledVisioVersion"
   ''' <summary>
   ''' Probes from newest to oldest, so a machine with keys for several versions reports the newest
   ''' one. Any registry exception is swallowed and gives Unknown, which stays distinct from
   ''' NotInstalled.
   ''' </summary>
   Public Shared Function GetInstalledVisioVersion() As SwFlexVisioFileVersion
      Try
         If SwVisioApplication.IsVisioNotInstalled() Then Return SwFlexVisioFileVersion.NotInstalled

         For Each intKnownVisioVersion As Integer In New SwFlexVisioFileVersion() _
             {SwFlexVisioFileVersion.Version2019_365, SwFlexVisioFileVersion.Version2016, SwFlexVisioFileVersion.Version2013, _
              SwFlexVisioFileVersion.Version2010, SwFlexVisioFileVersion.Version2007, _
              SwFlexVisioFileVersion.Version2003, SwFlexVisioFileVersion.Version2002, _
              SwFlexVisioFileVersion.Version2000}

            ' The enum member's numeric value becomes the major version in the key path, so a
            ' member with value 16 probes Software\Microsoft\Office\16.0\Visio. Only the key's
            ' existence is tested; its values are not read.
            Using regKeyVisioExe As RegistryKey = Registry.CurrentUser.OpenSubKey _
             ($"Software\Microsoft\Office\{intKnownVisioVersion}.0\Visio")

               If regKeyVisioExe IsNot Nothing Then Return CType(intKnownVisioVersion, SwFlexVisioFileVersion)
            End Using
         Next
      Catch ex As Exception
      End Try

      Return SwFlexVisioFileVersion.Unknown
   End Function
#End Region

#Region "GetVisioExeVersion"
   ''' <summary>
   ''' Reads the default value of Visio.Drawing\CLSID under HKEY_CLASSES_ROOT, then the default
   ''' value of that CLSID's LocalServer32 key under WOW6432Node. Every failure path, exceptions
   ''' included, returns String.Empty rather than Nothing.
   ''' </summary>
   Public Shared Function GetVisioExeFullPath() As String
      Try
         Dim strClsIdVisio As String = String.Empty

         ' find the CLSID
         Using regKeyClsIdVisio As RegistryKey = Registry.ClassesRoot.OpenSubKey("Visio.Drawing\\CLSID")
            If regKeyClsIdVisio IsNot Nothing Then
               strClsIdVisio = regKeyClsIdVisio.GetValue(Nothing)?.ToString
               If strClsIdVisio Is Nothing Then Return String.Empty
            End If
         End Using

         ' use the CLSID to get the full path of the Visio Application
         Using regKeyVisioExe As RegistryKey =
             Registry.ClassesRoot.OpenSubKey($"WOW6432Node\CLSID\{strClsIdVisio}\LocalServer32")

            If regKeyVisioExe IsNot Nothing Then
               Dim strVisioExeFullPath As String = regKeyVisioExe.GetValue(Nothing)?.ToString
               If strVisioExeFullPath Is Nothing Then Return String.Empty
               Return strVisioExeFullPath
            End If
         End Using

         Return String.Empty
      Catch ex As Exception
         Return String.Empty
      End Try
   End Function

   Public Shared Function GetVisioExeVersion() As String
      Dim strVisioExeFullPath As String = GetVisioExeFullPath()
      If strVisioExeFullPath = String.Empty Then Return String.Empty
      Dim verVisio As FileVersionInfo = FileVersionInfo.GetVersionInfo(strVisioExeFullPath)
      Return verVisio.ProductVersion
   End Function

   ''' <summary>
   ''' For Visio 2010 the service-pack level is decided by comparing the executable's product
   ''' version with the SP2 constant. Every other version relies on the enum order, so 2013 and any
   ''' later member count as newer.
   ''' </summary>
   Public Shared Function IsVisio2010SP2OrLater() As Boolean
      Dim intVisioFileVersion As SwFlexVisioFileVersion = GetInstalledVisioVersion()
      If intVisioFileVersion = SwFlexVisioFileVersion.Version2010 Then _
         Return SwString.StrVersionNumberBIsSameOrLaterThanA(VisioExeVersion2010SP2,
                                                             GetVisioExeVersion())
      Return intVisioFileVersion >= SwFlexVisioFileVersion.Version2013
   End Function

   Public Shared Function IsVisio2013OrLater() As Boolean
      Return GetInstalledVisioVersion() >= SwFlexVisioFileVersion.Version2013
   End Function
#End Region

#Region "Visio Zip Parts Utils"
    ''' <summary>
    ''' Resolves the first package-level relationship of the given type against the package root
    ''' "/". It returns Nothing when the package has no such relationship.
    ''' </summary>
    Public Shared Function GetPackagePart(filePackage As Package, relationship As String) As PackagePart
        Dim docRelationship As PackageRelationship = filePackage.GetRelationshipsByType(relationship).FirstOrDefault()

        Dim part As PackagePart = Nothing

        If Not IsNothing(docRelationship) Then
            Dim id As Uri = PackUriHelper.ResolvePartUri(New Uri("/", UriKind.Relative), docRelationship.TargetUri)
            part = filePackage.GetPart(id)
        End If

        Return part
    End Function

    ''' <summary>
    ''' Returns the PackagePart for the given relationship to this part (NOTE: SOurce part must not already be referenced as a REL in filePackage.)
    ''' </summary>
    ''' <param name="filePackage">Package Containing relationship</param>
    ''' <param name="sourcePart">Source part that may contain a rel of the given type</param>
    ''' <param name="relationship">relationship type</param>
    ''' <returns>Returns PackagePart if part exists</returns>
    Public Shared Function GetPackagePart(filePackage As Package,
                                          sourcePart As PackagePart,
                                          relationship As String) As PackagePart
        ' find relationship of the given type
        Dim docRelationship As PackageRelationship = sourcePart.GetRelationshipsByType(relationship).FirstOrDefault()

        ' Stays Nothing when the source part has no relationship of this type, so callers must
        ' check for Nothing before using the result.
        Dim part As PackagePart = Nothing
        If Not IsNothing(docRelationship) Then
            ' The target is resolved relative to the source part. For example, a target of
            ' pages/pages.xml from /visio/document.xml resolves to /visio/pages/pages.xml.
            Dim id As Uri = PackUriHelper.ResolvePartUri(sourcePart.Uri, docRelationship.TargetUri)
            part = filePackage.GetPart(id)
        End If

        Return part
    End Function

    ''' <summary>
    ''' The whole part is read into memory, and the stream is disposed right after loading. Edits to
    ''' the XDocument therefore reach the package only through SaveXDocumentToPart.
    ''' </summary>
    Public Shared Function GetXMLFromPart(packagePart As PackagePart) As XDocument
        Dim partDocument As XDocument = Nothing

        Using stream As Stream = packagePart.GetStream()
            partDocument = XDocument.Load(stream)
        End Using

        Return partDocument
    End Function

    Public Shared Sub SaveXDocumentToPart(packagePart As PackagePart,
                                          ByVal partXML As XDocument)
        Dim xwSettings As XmlWriterSettings = New XmlWriterSettings
        xwSettings.Encoding = System.Text.Encoding.UTF8

        ' FileMode.Create truncates the part first, so no bytes of the old content remain when the
        ' new document is shorter.
        Using partStream As Stream = packagePart.GetStream(System.IO.FileMode.Create)
            Using xmlWriter As XmlWriter = XmlWriter.Create(partStream)
                partXML.WriteTo(xmlWriter)

                ' Flushing before the stream is disposed makes sure buffered output reaches the
                ' part.
                xmlWriter.Flush()
                xmlWriter.Close()
            End Using
        End Using
    End Sub
#End Region

   ''' <summary>
   ''' Matches on local name only, so elements with that name in any namespace, at any depth, are
   ''' returned. Because of DefaultIfEmpty, a search with no match yields one Nothing item instead
   ''' of an empty sequence, and callers must allow for that item.
   ''' </summary>
   Public Shared Function GetXElementsByName(ByVal partXML As XDocument,
                                              ByVal elementType As String) As IEnumerable(Of XElement)
      Dim elements As IEnumerable(Of XElement) = partXML.Descendants _
          .Where(Function(element) element.Name.LocalName = elementType) _
          .Select(Function(element) element) _
          .DefaultIfEmpty()
      Return elements
   End Function

   ''' <summary>
   ''' Returns the first element whose attribute equals the value, or Nothing when none does. Every
   ''' element examined must carry the attribute, because its Value is read without a null check.
   ''' </summary>
   Public Shared Function GetXElementByAttribute(ByVal elements As IEnumerable(Of XElement),
                                                  ByVal attributeName As String,
                                                  ByVal attributeValue As String) As XElement
      Dim element As XElement = elements _
          .Where(Function(el) el.Attribute(attributeName).Value = attributeValue) _
          .Select(Function(el) el) _
          .DefaultIfEmpty _
          .FirstOrDefault

      Return element
   End Function

#Region "Visio Table Static Funcs"
   ''' <summary>
   ''' Wraps the object's text in double quotes, so 12 becomes "12" with the quotes included. Quotes
   ''' already inside the text are passed through unchanged.
   ''' </summary>
   Public Shared Function Quote(ByVal obj As Object) As String
      Return String.Format("""{0}""", obj.ToString)
    End Function
#End Region

   ''' <summary>
   ''' Looks only at direct children of xRoot, reading each child's p:Rel element through the
   ''' schema's namespace manager and comparing its id in the relationships namespace. xTarget
   ''' receives the first match, or Nothing if none matches. xRoot itself is not reassigned.
   ''' </summary>
   Public Shared Sub GetViewByReferenceId(ByVal schema As ISwFlexVisioSchema,
                                           ByRef xRoot As XElement,
                                           ByRef xTarget As XElement,
                                           ByVal strReferenceId As String)
      xTarget = xRoot.Elements() _
          .Where(Function(x) x.XPathSelectElement("p:Rel", schema.NamespaceManager) _
          .Attribute(schema.VisioSchemaRelationships + "id").Value = strReferenceId) _
          .FirstOrDefault

   End Sub

   Public Delegate Function IdGenerator() As Integer

End Class
