Imports System.IO
Imports System.Xml.XPath
Imports Aldenor
Imports Aldenor.Data

Public Class SwFlexVisioDocument
    Implements ISwFlexVisioShapeSheetProvider

    Private Property DocumentPart As Packaging.PackagePart
    Private Property PagesPart As Packaging.PackagePart
    Private Property MastersPart As Packaging.PackagePart

    Private Property PageId As Integer = 1
    Private Property MasterId As Integer = 1

    Public Property ParentFile As SwFlexVisioFile

    Public Property Pages As List(Of SwFlexVisioPage) = New List(Of SwFlexVisioPage)
    Public Property Masters As List(Of SwFlexVisioMaster) = New List(Of SwFlexVisioMaster)

    Public Property XmlDocument As XDocument
    Public Property XmlPages As XDocument
    Public Property XmlMasters As XDocument

    Public Sub New(ByRef file As SwFlexVisioFile, ByRef part As Packaging.PackagePart)
        ParentFile = file
        DocumentPart = part

        ' Pages, then masters, then the document XML. The pages and masters parts and their
        ' relationships are created if the document part lacks them.
        PagesPart = LoadOrCreatePagesPackage()
        LoadPagesXml()

        MastersPart = LoadOrCreateMastersPackage()
        LoadMastersXml()

        XmlDocument = GetXMLFromPart(Me.DocumentPart)
    End Sub

    ''' <summary>
    ''' Writes back only the pages list, masters list and document XML. Entries added to the Pages
    ''' and Masters collections are saved through XmlPages and XmlMasters.
    ''' </summary>
    Public Sub Save()
        SaveXDocumentToPart(PagesPart, Me.XmlPages)
        SaveXDocumentToPart(MastersPart, Me.XmlMasters)
        SaveXDocumentToPart(DocumentPart, Me.XmlDocument)
    End Sub

#Region "Shape Sheet"

    ''' <summary>
    ''' Returns the shape sheet for the document
    ''' </summary>
    ''' <returns></returns>
    Public Function GetShapeSheet() As SwFlexVisioShapeSheet Implements ISwFlexVisioShapeSheetProvider.GetShapeSheet
        ' The "p" prefix must be mapped in the schema's namespace manager. A new wrapper is built
        ' on each call over the element in XmlDocument.
        Dim xmlDocumentSheet As XElement = _
            Me.XmlDocument.XPathSelectElement("/p:VisioDocument/p:DocumentSheet",
                                              Me.ParentFile.Schema.NamespaceManager)

        Return New SwFlexVisioShapeSheet(ParentFile.Schema, xmlDocumentSheet)
    End Function

    ''' <summary>
    ''' String accessor for a cell on the shape sheet
    ''' </summary>
    ''' <param name="strPath"></param>
    ''' <returns></returns>
    Public ReadOnly Property GetCell(strPath As String) As SwFlexVisioLazyReadWriteCell
        Get
            Return New SwFlexVisioLazyReadWriteCell(Me, strPath)
        End Get
    End Property

    ''' <summary>
    ''' String accessor for a cell on the shape sheet
    ''' </summary>
    ''' <param name="strPath"></param>
    ''' <returns></returns>
    Public Function GetDirectCell(strPath As String, boolCreateIfNotExist As Boolean) As SwFlexVisioCell Implements ISwFlexVisioShapeSheetProvider.GetDirectCell
        Return Me.GetShapeSheet().GetDirectCell(strPath, boolCreateIfNotExist)
    End Function

#End Region

#Region "Masters"

    ''' <summary>
    ''' Load or create the masters package for this document part
    ''' </summary>
    ''' <returns></returns>
    Private Function LoadOrCreateMastersPackage() As Packaging.PackagePart
        Dim partMasters = GetPackagePart(Me.ParentFile.FilePackage, Me.DocumentPart, Me.ParentFile.Schema.VisioRelationshipMasters)

        If (partMasters Is Nothing) Then
            ' Create
            Dim newMasterRelationshipUri As New Uri("/visio/masters/masters.xml", UriKind.Relative)

            ' The name is fixed, so CreatePart throws if a part with it exists without a masters
            ' relationship from the document part.
            partMasters = Me.ParentFile.FilePackage.CreatePart(newMasterRelationshipUri,
                                                               Me.ParentFile.Schema.VisioContentTypeMasters)

            Me.DocumentPart.CreateRelationship(newMasterRelationshipUri,
                                               Packaging.TargetMode.Internal,
                                               Me.ParentFile.Schema.VisioRelationshipMasters)

            ' Create the initial XML document for Masters
            Dim xmlMastersFresh As New XDocument(
                        New XDeclaration("1.0", "utf-8", "yes"),
                        New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Masters",
                                     {
                                         New XAttribute("xmlns", Me.ParentFile.Schema.VisioSchemaMain),
                                         New XAttribute(XNamespace.Xmlns + "r", Me.ParentFile.Schema.VisioSchemaRelationships),
                                         New XAttribute(XNamespace.Xml + "space", "preserve")
                                     }
                                    )
                    )

            ' The root is Masters in the main namespace. Later XPath "/p:Masters" and Root.Add
            ' rely on this.
            SaveXDocumentToPart(partMasters, xmlMastersFresh)
        End If


        Return partMasters
    End Function

    ''' <summary>
    ''' Load masters xml
    ''' </summary>
    Private Sub LoadMastersXml()
        Me.XmlMasters = GetXMLFromPart(Me.MastersPart)

        ' Create masters for each master's records
        For Each relMaster As Packaging.PackageRelationship In
                Me.MastersPart.GetRelationshipsByType(Me.ParentFile.Schema.VisioRelationshipMaster)

            Dim mstUri As Uri = Packaging.PackUriHelper.ResolvePartUri(Me.MastersPart.Uri, relMaster.TargetUri)
            Dim mstPart As Packaging.PackagePart = Me.ParentFile.FilePackage.GetPart(mstUri)

            Dim xmlMaster As XElement = Nothing
            ' The masters.xml entry is matched to its part by the relationship id.
            SwFlexVisio.GetViewByReferenceId(Me.ParentFile.Schema, Me.XmlMasters.Root, xmlMaster, relMaster.Id)

            Dim newMaster = New SwFlexVisioMaster(Me, mstPart, xmlMaster)
            ' Keeps MasterId at the highest loaded ID so NextMasterId never reuses one already in
            ' masters.xml.
            Me.MasterId = Math.Max(Me.MasterId, newMaster.ID)
            Me.Masters.Add(newMaster)
        Next
    End Sub

    ''' <summary>
    ''' Get a master by its ID
    ''' </summary>
    Public Function GetMasterById(intId As Integer) As SwFlexVisioMaster
        ' Returns Nothing when no master has the ID. With duplicates the first in list order wins.
        Return Me.Masters.Where(Function(m) m.ID = intId).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Get a master by its NameU
    ''' </summary>
    Public Function GetMasterByNameU(strNameU As String) As SwFlexVisioMaster
        ' Case-sensitive comparison. Returns Nothing when no NameU matches.
        Return Me.Masters.Where(Function(m) m.NameU.Equals(strNameU)).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Copy masters over from another document
    ''' </summary>
    ''' <param name="doc"></param>
    Public Function CopyMastersFromDocument(doc As SwFlexVisioDocument) As Dictionary(Of Integer, Integer)
        Dim dictIdTranslation As New Dictionary(Of Integer, Integer)

        ' Every call copies all masters of the source document, including ones copied by an
        ' earlier call. Nothing is matched or de-duplicated.
        For Each mstCopy In doc.Masters
            Dim intNextId As Integer = NextMasterId()
            Debug.WriteLine(String.Format("Copy master: {0}/{1} -> {2}", mstCopy.ID, mstCopy.NameU, intNextId))
            ' The returned map is old ID → new ID. Add throws if the source document holds two
            ' masters with the same ID.
            dictIdTranslation.Add(mstCopy.ID, intNextId)

            ' Create a master part and save the appropriate XML to it
            Dim uriPage As New Uri(String.Format("/visio/masters/master{0}.xml", intNextId), UriKind.Relative)
            Dim relMaster As Packaging.PackageRelationship = Me.MastersPart.CreateRelationship(uriPage, Packaging.TargetMode.Internal, Me.ParentFile.Schema.VisioRelationshipMaster)
            Dim partMaster As Packaging.PackagePart = Me.ParentFile.FilePackage.CreatePart(uriPage, Me.ParentFile.Schema.VisioContentTypeMaster)

            ' Save rel content
            SaveXDocumentToPart(partMaster, mstCopy.Xml)

            ' The copy constructor gives a deep copy, so the source document's entry is not moved
            ' or changed. ID and relationship are then pointed at this package.
            Dim newMaster As New SwFlexVisioMaster(Me, partMaster, New XElement(mstCopy.EntryXml))
            newMaster.ID = intNextId
            newMaster.RelationshipId = relMaster.Id
            Me.XmlMasters.XPathSelectElement("/p:Masters", Me.ParentFile.Schema.NamespaceManager).Add(newMaster.EntryXml)
            Me.Masters.Add(newMaster)
        Next

        Return dictIdTranslation
    End Function

    ''' <summary>
    ''' Copy masters over from a stencil
    ''' </summary>
    ''' <param name="strStencilFullPath"></param>
    Public Sub CopyMastersFromStencil(strStencilFullPath As String)
        ' The SHA-256 of the stencil path names a folder for its masters. Different stencils never
        ' share part names. Copying the same stencil twice produces the same names, and CreatePart
        ' throws for a part that already exists.
        Dim strMasterGuid As String = Types.SwString.HashSha256(strStencilFullPath)

        ' The stencil is opened read-only and closed at the end of the block. Edits to its
        ' in-memory XML are never written back.
        Using extPkgExt = Packaging.Package.Open(strStencilFullPath, Global.System.IO.FileMode.Open, Global.System.IO.FileAccess.Read)
            Dim partDocument As Packaging.PackagePart = GetPackagePart(extPkgExt, Me.ParentFile.Schema.VisioRelationshipDocument)
            Dim partMasters As Packaging.PackagePart = GetPackagePart(extPkgExt, partDocument, Me.ParentFile.Schema.VisioRelationshipMasters)
            Dim xmlMasters As XDocument = GetXMLFromPart(partMasters)

            ' All relationships of the stencil masters part are copied, not only those of the
            ' master type.
            For Each relMaster As Packaging.PackageRelationship In partMasters.GetRelationships()
                ' The target is appended as written. A target of "master1.xml" becomes
                ' "/visio/masters/{hash}/master1.xml".
                Dim partUriMaster As New Uri(String.Format("/visio/masters/{0}/{1}", strMasterGuid, relMaster.TargetUri.ToString()), UriKind.Relative)
                Dim relNewMaster As Packaging.PackageRelationship = Me.MastersPart.CreateRelationship(partUriMaster, relMaster.TargetMode, relMaster.RelationshipType)

                Dim partExtMaster As Packaging.PackagePart = extPkgExt.GetPart(Packaging.PackUriHelper.ResolvePartUri(partMasters.Uri, relMaster.TargetUri))
                Dim xmlExtMaster As XDocument = GetXMLFromPart(partExtMaster)

                Dim partNewMaster As Packaging.PackagePart = Me.ParentFile.FilePackage.CreatePart(partUriMaster, Me.ParentFile.Schema.VisioContentTypeMaster)
                SaveXDocumentToPart(partNewMaster, xmlExtMaster)

                ' Clone entry into our masters entry list
                Dim xeMaster As XElement = Enumerable.First(Of XElement)(xmlMasters.XPathSelectElements("/p:Masters/p:Master", Me.ParentFile.Schema.NamespaceManager).Where(Function(x) x.XPathSelectElement("p:Rel", Me.ParentFile.Schema.NamespaceManager).Attribute(Me.ParentFile.Schema.VisioSchemaRelationships + "id").Value = relMaster.Id))
                ' The entry must point at the relationship just created in this package, not at
                ' the stencil's id.
                xeMaster.XPathSelectElement("p:Rel", Me.ParentFile.Schema.NamespaceManager).SetAttributeValue(Me.ParentFile.Schema.VisioSchemaRelationships + "id", relNewMaster.Id)
                Dim intNewMasterId As Integer = NextMasterId()
                xeMaster.SetAttributeValue("ID", intNewMasterId)
                ' xeMaster still belongs to the stencil document, so a clone taken after the ID
                ' and r:id edits is added to XmlMasters and wrapped.
                Dim xeMasterEntry As New XElement(xeMaster)
                Me.XmlMasters.XPathSelectElement("/p:Masters", Me.ParentFile.Schema.NamespaceManager).Add(xeMasterEntry)

                ' Create and add master
                Me.Masters.Add(New SwFlexVisioMaster(Me, partNewMaster, xeMasterEntry))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Add a new master to the document
    ''' </summary>
    ''' <returns></returns>
    Public Function AddNewMaster() As SwFlexVisioMaster
        Dim intNextId As Integer = NextMasterId()

        Dim partUriMaster As New Uri(String.Format("/visio/masters/master{0}.xml", intNextId), UriKind.RelativeOrAbsolute)

        ' Create part for content...
        Dim partMaster As Packaging.PackagePart = Me.ParentFile.FilePackage.CreatePart(partUriMaster, Me.ParentFile.Schema.VisioContentTypeMaster)

        ' The new master contents hold one empty Shape inside Shapes.
        Dim xmlMasterContents As New XDocument(
                    New XDeclaration("1.0", "utf-8", "yes"),
                    New XElement(Me.ParentFile.Schema.VisioSchemaMain + "MasterContents",
                                 {
                                     New XAttribute("xmlns", Me.ParentFile.Schema.VisioSchemaMain),
                                     New XAttribute(XNamespace.Xmlns + "r", Me.ParentFile.Schema.VisioSchemaRelationships),
                                     New XAttribute(XNamespace.Xml + "space", "preserve"),
                                     New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Shapes",
                                                  New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Shape")
                                                 )
                                 }
                                )
                )

        SaveXDocumentToPart(partMaster, xmlMasterContents)

        ' Create relationship
        Dim relMaster As Packaging.PackageRelationship = Me.MastersPart.CreateRelationship(partUriMaster, Packaging.TargetMode.Internal, Me.ParentFile.Schema.VisioRelationshipMaster)

        ' UniqueID is a new GUID wrapped in braces by the "{{{0}}}" format, e.g.
        ' "{0f8fad5b-d9cb-469f-a165-70867728950e}". The Rel element links the entry to the part
        ' created above.
        Dim xeNewMaster As New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Master",
                                        New XAttribute("ID", intNextId),
                                        New XAttribute("NameU", String.Format("Master{0}", intNextId)),
                                        New XAttribute("Name", String.Format("Master{0}", intNextId)),
                                        New XAttribute("UniqueID", String.Format("{{{0}}}", Guid.NewGuid().ToString())),
                                        New XAttribute("BaseID", "{BE7B5338-FB13-46EB-8B64-758E7BA2AAEA}"),
                                        New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Rel",
                                                     New XAttribute(Me.ParentFile.Schema.VisioSchemaRelationships + "id", relMaster.Id)
                                                    ),
                                        New XElement(Me.ParentFile.Schema.VisioSchemaMain + "PageSheet",
                                                     {
                                                         New XAttribute("LineStyle", 1),
                                                         New XAttribute("FillStyle", 1),
                                                         New XAttribute("TextStyle", 3),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "PageWidth"),
                                                                          New XAttribute("V", 1)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "PageHeight"),
                                                                          New XAttribute("V", 1)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "ShdwOffsetX"),
                                                                          New XAttribute("V", 0.125)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "ShdwOffsetY"),
                                                                          New XAttribute("V", -0.125)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "PageScale"),
                                                                          New XAttribute("V", 1)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "DrawingScale"),
                                                                          New XAttribute("V", 1)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "DrawingSizeType"),
                                                                          New XAttribute("V", 4)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "DrawingScaleType"),
                                                                          New XAttribute("V", 0)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "InhibitSnap"),
                                                                          New XAttribute("V", 0)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "PageLockReplace"),
                                                                          New XAttribute("V", 0)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "PageLockDuplicate"),
                                                                          New XAttribute("V", 0)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "UIVisibility"),
                                                                          New XAttribute("V", 0)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "ShdwType"),
                                                                          New XAttribute("V", 0)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "ShdwObliqueAngle"),
                                                                          New XAttribute("V", 0)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "ShdwScaleFactor"),
                                                                          New XAttribute("V", 1)
                                                                      }
                                                                     ),
                                                         New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Cell", {
                                                                          New XAttribute("N", "DrawingResizeType"),
                                                                          New XAttribute("V", 1)
                                                                      }
                                                                     )
                                                     }
                                                    )
                                       )

        Me.XmlMasters.Root.Add(xeNewMaster)
        Dim newMaster As New SwFlexVisioMaster(Me, partMaster, xeNewMaster)

        Me.Masters.Add(newMaster)
        Return newMaster
    End Function

#End Region

#Region "Pages"

    ''' <summary>
    ''' Load or create the visio pages package for this document part
    ''' </summary>
    ''' <returns></returns>
    Private Function LoadOrCreatePagesPackage() As Packaging.PackagePart
        Dim partPages = GetPackagePart(Me.ParentFile.FilePackage, Me.DocumentPart, ParentFile.Schema.VisioRelationshipPages)

        If partPages Is Nothing Then
            ' Create parts for Pages
            Dim newPagesRelationshipUri As New Uri("/visio/pages/pages.xml", UriKind.Relative)
            ' The name is fixed, as for the masters part.
            partPages = Me.ParentFile.FilePackage.CreatePart(newPagesRelationshipUri,
                                                             ParentFile.Schema.VisioContentTypePages)

            Me.DocumentPart.CreateRelationship(newPagesRelationshipUri,
                                               Packaging.TargetMode.Internal,
                                               ParentFile.Schema.VisioRelationshipPages)

            ' Create the initial XML document for Pages
            Dim xmlPagesFresh As New XDocument(
                        New XDeclaration("1.0", "utf-8", "yes"),
                        New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Pages",
                                     {
                                         New XAttribute("xmlns", Me.ParentFile.Schema.VisioSchemaMain),
                                         New XAttribute(XNamespace.Xmlns + "r", Me.ParentFile.Schema.VisioSchemaRelationships),
                                         New XAttribute(XNamespace.Xml + "space", "preserve")
                                     }
                                    )
                    )

            ' The root is Pages in the main namespace. Root.Add in AddNewPage relies on this.
            SaveXDocumentToPart(partPages, xmlPagesFresh)
        End If

        Return partPages
    End Function

    ''' <summary>
    ''' Load the pages xml, and the pages/shapes collections
    ''' </summary>
    Private Sub LoadPagesXml()
        Me.XmlPages = GetXMLFromPart(Me.PagesPart)

        ' Create pages for each pages's records
        For Each relPage As Packaging.PackageRelationship In
                Me.PagesPart.GetRelationshipsByType(ParentFile.Schema.VisioRelationshipPage)
            Dim pgeUri As Uri = Packaging.PackUriHelper.ResolvePartUri(Me.PagesPart.Uri, relPage.TargetUri)
            Dim pgePart As Packaging.PackagePart = Me.ParentFile.FilePackage.GetPart(pgeUri)

            Dim xmlPage As XElement = Nothing
            SwFlexVisio.GetViewByReferenceId(ParentFile.Schema,
                Me.XmlPages.Root, xmlPage, relPage.Id)

            Me.Pages.Add(New SwFlexVisioPage(Me, pgePart, xmlPage))
        Next
    End Sub

    ''' <summary>
    ''' Get a Page by its ID
    ''' </summary>
    Public Function GetPageById(intId As Integer) As SwFlexVisioPage
        Return Me.Pages.Where(Function(p) p.ID = intId).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Get a Page by its Name
    ''' </summary>
    Public Function GetPageByName(strName As String) As SwFlexVisioPage
        ' Case-sensitive comparison. Returns Nothing when no name matches.
        Return Me.Pages.Where(Function(p) p.Name.Equals(strName)).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Add a new page to the document
    ''' </summary>
    ''' <returns></returns>
    Public Function AddNewPage() As SwFlexVisioPage
        ' Only relationships of the page type are considered. A page part with no such
        ' relationship is not seen, and CreatePart would then throw for that name.
        Dim colRelationships As Packaging.PackageRelationshipCollection = Me.PagesPart.GetRelationshipsByType(ParentFile.Schema.VisioRelationshipPage)

        ' Find next free
        Dim lstNames As List(Of String) = colRelationships.Select(Function(r) r.TargetUri.OriginalString.Split(New String() {"/"}, StringSplitOptions.RemoveEmptyEntries).Last().ToLower()).ToList()

        ' Picks the lowest free number. With page1.xml and page3.xml present this gives 2, so a
        ' gap left by a removed page is filled again.
        Dim intNewPageNumber As Integer = 1
        While True
            Dim strPageFile As String = String.Format("page{0}.xml", intNewPageNumber)
            If (Not lstNames.Contains(strPageFile)) Then
                Exit While
            Else
                intNewPageNumber = intNewPageNumber + 1
            End If
        End While

        ' Create page package part
        Dim partUriPage As New Uri(String.Format("/visio/pages/page{0}.xml", intNewPageNumber), UriKind.Relative)
        Dim partPage As Packaging.PackagePart = Me.ParentFile.FilePackage.CreatePart(partUriPage, Me.ParentFile.Schema.VisioContentTypePage)

        ' Create XML document with only Visio namespace for it
        Dim xmlNewPage As New XDocument(
                    New XDeclaration("1.0", "utf-8", "yes"),
                    New XElement(Me.ParentFile.Schema.VisioSchemaMain + "PageContents",
                                 {
                                     New XAttribute("xmlns", Me.ParentFile.Schema.VisioSchemaMain),
                                     New XAttribute(XNamespace.Xmlns + "r", Me.ParentFile.Schema.VisioSchemaRelationships),
                                     New XAttribute(XNamespace.Xml + "space", "preserve")
                                 }
                                )
                )

        SaveXDocumentToPart(partPage, xmlNewPage)

        ' Create the relationship from the VisioPages to the new page
        Dim relPage = Me.PagesPart.CreateRelationship(partUriPage, Packaging.TargetMode.Internal, ParentFile.Schema.VisioRelationshipPage)

        ' Create an entry for it in the pages.xml file
        Dim xePage As New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Page",
                                   New XAttribute("ID", intNewPageNumber),
                                   New XAttribute("NameU", String.Format("Page-{0}", intNewPageNumber)),
                                   New XAttribute("Name", String.Format("Page-{0}", intNewPageNumber)),
                                   New XElement(Me.ParentFile.Schema.VisioSchemaMain + "Rel",
                                                New XAttribute(Me.ParentFile.Schema.VisioSchemaRelationships + "id", relPage.Id)
                                               )
                                  )

        Me.XmlPages.Root.Add(xePage)

        Dim nwPage As SwFlexVisioPage = New SwFlexVisioPage(Me, partPage, xePage)
        Me.Pages.Add(nwPage)

        Return nwPage
    End Function

    ''' <summary>
    ''' Add a page copied from somewhere else
    ''' </summary>
    ''' <param name="page"></param>
    Public Function AddCopyOfExternalPage(page As SwFlexVisioPage) As SwFlexVisioPage
        ' Starting from a fresh page gives a part, a relationship and an entry in this package.
        ' Their ID and relationship id are kept below.
        Dim pageNew As SwFlexVisioPage = AddNewPage()

        Using cl As New SwFlexVisioXmlEditSession(Of SwFlexVisioPage)(pageNew)
            ' Keep round trip info
            Dim intPageNewId As Integer = pageNew.ID
            Dim strRelationshipId As String = pageNew.RelationshipId
            Dim xeParent As XElement = pageNew.EntryXml.Parent

            ' Remove the entry and change the XML of the page to our copy
            pageNew.EntryXml.Remove()
            ' Deep copies, so later edits do not touch the source page.
            pageNew.Xml = New XDocument(page.Xml)
            ' Name and the other entry attributes now come from the source page. Only ID and
            ' relationship id are put back below.
            pageNew.EntryXml = New XElement(page.EntryXml)

            ' Restore round trip info
            pageNew.ID = intPageNewId
            pageNew.RelationshipId = strRelationshipId
            ' The copied entry is not attached to pages.xml until it is added here. The original
            ' new entry was removed above.
            xeParent.Add(pageNew.EntryXml)

            ' Copy masters over
            Dim dictMasterTranslation As Dictionary(Of Integer, Integer) = Me.CopyMastersFromDocument(page.ParentDocument)

            ' Update the master reference in all shapes on the following page to the newly created masters
            pageNew.ApplyMasterTranslation(dictMasterTranslation)

            ' Copy image relationships for external pages
            Me.CopyImageRelationships(page, pageNew)
        End Using

        Return pageNew
    End Function

    ''' <summary>
    ''' Copy contents of an external page into an existing page
    ''' </summary>
    ''' <param name="pageOriginal"></param>
    ''' <param name="pageToCopy"></param>
    Public Sub CopyContentsOfExternalPage(pageOriginal As SwFlexVisioPage, pageToCopy As SwFlexVisioPage)
        Using mcl As New SwFlexVisioXmlMultiEditSession(Of SwFlexVisioPage)(pageOriginal, pageToCopy)
            ' Grab a copy of the masters from the page to copy
            Dim dictMasterTranslation As Dictionary(Of Integer, Integer) = Me.CopyMastersFromDocument(pageToCopy.ParentDocument)

            ' Update the master reference in all shapes on the following page before copying
            pageToCopy.ApplyMasterTranslation(dictMasterTranslation)

            ' Copy source relationships over to originating page
            For Each intUpdatedMaster In dictMasterTranslation.Values
                ' Resolved against "/visio/pages/", "../masters/master12.xml" becomes
                ' "/visio/masters/master12.xml". That is the name CopyMastersFromDocument gives
                ' the master with new ID 12.
                pageOriginal.Part.CreateRelationship(New Uri(String.Format("../masters/master{0}.xml", intUpdatedMaster), UriKind.RelativeOrAbsolute),
                                                     Packaging.TargetMode.Internal,
                                                     ParentFile.Schema.VisioRelationshipMaster)
            Next

            ' Copy shapes over with new IDs
            Dim lstShapesToCopy As List(Of SwFlexVisioShape) = pageToCopy.GetShapes()
            For Each shpNewShape As SwFlexVisioShape In lstShapesToCopy
                ' Each top-level shape gets its own translation map. Only references within the
                ' same shape tree are rewritten, not references between separate top-level shapes.
                ReassignIdsWithFormulaReferences(AddressOf pageOriginal.NextShapeId, shpNewShape)
            Next

            ' The page's own Rel elements, read before the copies join them, keep their ids
            Dim lstOwnRels As List(Of XElement) = pageOriginal.Xml.XPathSelectElements(".//p:Rel", ParentFile.Schema.NamespaceManager).ToList()

            ' Add new shapes to original page
            For Each shp In lstShapesToCopy
                ' IDs and formulas are rewritten before the shapes are added, so the shapes enter
                ' the page with IDs from pageOriginal's generator. Image relationships are copied
                ' last, after the shape XML is on the page, so the Rel ids being rewritten are the
                ' ones the source page used.
                pageOriginal.AddShape(shp, False)
            Next

            ' Copy image relationships
            Me.CopyImageRelationships(pageToCopy, pageOriginal, lstOwnRels)
        End Using
    End Sub

    ''' <summary>
    ''' Remove an existing page from the document
    ''' </summary>
    ''' <param name="page"></param>
    Public Sub RemovePage(page As SwFlexVisioPage)
        ' Read before the entry is removed, because the relationship id is taken from it.
        Dim strRelationshipId As String = page.EntryXml.XPathSelectElement("p:Rel", Me.ParentFile.Schema.NamespaceManager).Attribute(Me.ParentFile.Schema.VisioSchemaRelationships + "id").Value

        page.EntryXml.Remove()
        Me.Pages.Remove(page)

        ' On a read-only file the page leaves only the in-memory lists. Its part and relationship
        ' stay in the package.
        If Not ParentFile.IsReadOnly Then
            Me.PagesPart.DeleteRelationship(strRelationshipId)
            Me.ParentFile.FilePackage.DeletePart(page.Part.Uri)
        End If

        ' The page object no longer refers to a part after removal.
        page.Part = Nothing
    End Sub

    ''' <summary>
    ''' Copy image relationships over to pages when we paste a shape on the page that requires the image
    ''' </summary>
    ''' <param name="pageFrom"></param>
    ''' <param name="pageTo"></param>
    Private Sub CopyImageRelationships(pageFrom As SwFlexVisioPage, pageTo As SwFlexVisioPage, Optional lstOwnRels As List(Of XElement) = Nothing)
        ' Grab relevant parts
        Dim partPageFrom As Packaging.PackagePart = pageFrom.Part
        Dim partPageTo As Packaging.PackagePart = pageTo.Part
        ' The copied Rel elements with the ids they had on pageFrom, read once, so that neither
        ' lstOwnRels nor an element already given its new id below is matched again. Every copied
        ' Rel element must have an r:id attribute, or reading Value fails.
        Dim dictCopiedRels As Dictionary(Of XElement, String) = pageTo.Xml.XPathSelectElements(".//p:Rel", ParentFile.Schema.NamespaceManager).Except(If(lstOwnRels, New List(Of XElement))).ToDictionary(Function(x) x, Function(x) x.Attribute(ParentFile.Schema.VisioSchemaRelationships + "id").Value)

        ' Copy image relationships
        For Each relImageSource In partPageFrom.GetRelationshipsByType(ParentFile.Schema.VisioRelationshipImage)
            Dim uriSourceImage As Uri = Packaging.PackUriHelper.ResolvePartUri(partPageFrom.Uri, relImageSource.TargetUri)
            Dim pkgSourceImage As Packaging.PackagePart = partPageFrom.Package.GetPart(uriSourceImage)

            ' An image from another package gets a free name, so an existing part is never
            ' overwritten. When both pages are in this package the image is already there and is
            ' not copied.
            Dim uriDestImage As Uri = uriSourceImage
            If partPageFrom.Package IsNot ParentFile.FilePackage Then
                uriDestImage = FreeImagePartUri(uriSourceImage)
            End If
            If Not ParentFile.FilePackage.PartExists(uriDestImage) Then
                Dim pkgDestImage As Packaging.PackagePart = ParentFile.FilePackage.CreatePart(uriDestImage, pkgSourceImage.ContentType)

                Dim stSource As Global.System.IO.Stream = pkgSourceImage.GetStream()
                Dim stDest As Global.System.IO.Stream = pkgDestImage.GetStream()

                stSource.CopyTo(stDest)
                stDest.Flush()
                stSource.Close()
                stDest.Close()
            End If

            ' Update relationship Ids
            Dim relNewImage As Packaging.PackageRelationship = partPageTo.CreateRelationship(uriDestImage, relImageSource.TargetMode, relImageSource.RelationshipType)
            dictCopiedRels.Keys.Where(Function(x) dictCopiedRels(x).Equals(relImageSource.Id)).ForEach(Sub(x)
                                                                                                                                                                                                                   x.SetAttributeValue(ParentFile.Schema.VisioSchemaRelationships + "id", relNewImage.Id)
                                                                                                                                                                                                               End Sub)
        Next
    End Sub

    Private Function FreeImagePartUri(uriImage As Uri) As Uri
        Dim strPath As String = uriImage.OriginalString
        Dim strExt As String = Global.System.IO.Path.GetExtension(strPath)
        Dim strStem As String = strPath.Substring(0, strPath.Length - strExt.Length)
        Dim intCounter As Integer = 1
        Dim uriFree As Uri = uriImage
        While ParentFile.FilePackage.PartExists(uriFree)
            uriFree = New Uri(String.Format("{0}_{1}{2}", strStem, intCounter, strExt), UriKind.Relative)
            intCounter += 1
        End While
        Return uriFree
    End Function

#Region "ID Handling"

    ''' <summary>
    ''' Return the next available master ID
    ''' </summary>
    ''' <returns></returns>
    Public Function NextMasterId() As Integer
        ' Increments before returning, so every ID handed out is greater than any master ID seen
        ' while loading. With masters 3 and 7 loaded the next ID is 8. With no masters it is 2,
        ' because MasterId starts at 1.
        Me.MasterId += 1
        Return Me.MasterId
    End Function

#End Region

#End Region

#Region "Shape Cloning"

    ''' <summary>
    ''' Reassign the ID for a cloned shape
    ''' Used in cloning shapes
    ''' </summary>
    ''' <param name="shp"></param>
    Private Sub ReassignIdsWithFormulaReferences(nextId As SwFlexVisio.IdGenerator, ByRef shp As SwFlexVisioShape)

        ' We need to iterate through the shape and all its sub shapes
        ' reassigning Ids as we go
        ' and updating formulas that reference the old Ids

        ' Make a record of Ids that have been swapped
        Dim dictIdTranslation As New Dictionary(Of Integer, Integer)

        ' Grab the next Id for the passed shape and any children, sub shapes etc
        Me.ReassignIds(nextId, shp, dictIdTranslation)

        ' Update formulas using the new Ids, so formula references to features on
        ' this shape are updated to reflect the most recent Id
        UpdateFormulas(shp, dictIdTranslation)

    End Sub

    ''' <summary>
    ''' Reassign the IDs for a cloned shape
    ''' Used in cloning shapes
    ''' </summary>
    ''' <param name="nextId"></param>
    ''' <param name="shp"></param>
    Private Sub ReassignIds(nextId As SwFlexVisio.IdGenerator, shp As SwFlexVisioShape, ByRef dictIdTranslation As Dictionary(Of Integer, Integer))
        ' Set the id
        ' Keep record, for updating formulas can reference it
        Dim intOldId As Integer = shp.ID
        ' Shapes are numbered parent first, then children depth-first.
        Dim intNewId As Integer = nextId.Invoke()

        ' Add throws if an old ID appears twice within the same shape tree.
        dictIdTranslation.Add(intOldId, intNewId)
        shp.ID = intNewId

        ' Handle sub shapes
        For Each shpSub As SwFlexVisioShape In shp.GetShapes()
            ReassignIds(nextId, shpSub, dictIdTranslation)
        Next
    End Sub

    ''' <summary>
    ''' Updates formulas based on the changed Ids
    ''' Used in cloning shapes
    ''' ~ And ~
    ''' Used in cloning pages
    ''' </summary>
    ''' <param name="shp"></param>
    ''' <param name="dictIdTranslation"></param>
    Private Sub UpdateFormulas(shp As SwFlexVisioShape, dictIdTranslation As Dictionary(Of Integer, Integer))
        ' Grab geometry sections from our shape and all subshapes
        Dim lstAllCellsOnShape As New List(Of SwFlexVisioLazyReadWriteCell)

        Dim intSectionCounter As Integer = 0
        While True
            ' Geometry sections are read by index from 0, and the loop stops at the first index
            ' that returns Nothing. Any section after a missing index is not visited.
            Dim secShape As SwFlexVisioSection = shp.GetShapeSheet().GetGeometrySection(intSectionCounter, False)
            If secShape Is Nothing Then
                Exit While
            End If
            intSectionCounter = intSectionCounter + 1

            ' Every cell of every row is collected, whether or not it holds a reference.
            For Each rowShape As SwFlexVisioRow In secShape.GetRows()
                ' Flatten procession of formulas into a single list
                lstAllCellsOnShape.AddRange(rowShape.GetCells().Select(Function(c) New SwFlexVisioLazyReadWriteCell(c, c)))
            Next
        End While

        ' Include cells
        lstAllCellsOnShape.AddRange(New SwFlexVisioLazyReadWriteCell() {
            shp.Width,
            shp.Height,
            shp.PinX,
            shp.PinY,
            shp.LocPinX,
            shp.LocPinY,
            shp("BeginX"),
            shp("BeginY"),
            shp("EndX"),
            shp("EndY"),
            shp("TxtWidth"),
            shp("TxtHeight"),
            shp("TxtPinX"),
            shp("TxtPinY"),
            shp("TxtLocPinX"),
            shp("TxtLocPinY"),
            shp("TxtAngle")
        })

        ' Update any occurances of "Sheet.{oldid}!" with "Sheet.{newid}!"
        For Each cellShape As SwFlexVisioLazyReadWriteCell In lstAllCellsOnShape
            Dim strFormula As String = cellShape.GetFormula("")

            ' Empty formulas are skipped. Every other formula is written back even when nothing
            ' was replaced.
            If strFormula = String.Empty Then
                Continue For
            End If

            ' Replacements are applied one old ID at a time. Each rewritten reference carries a
            ' marker until all keys are done, so it is never matched again by a later old ID and
            ' the order of the keys does not change the result.
            For Each intOldId As Integer In dictIdTranslation.Keys.Reverse()
                ' The trailing "!" stops "Sheet.1!" from matching inside "Sheet.12!", so each ID
                ' only replaces its exact sheet reference.
                Dim strSectionReference As String = String.Format("Sheet.{0}!", intOldId)
                If strFormula.Contains(strSectionReference) Then
                    strFormula = strFormula.Replace(strSectionReference, String.Format("Sheet.{0}{1}!", ChrW(0), dictIdTranslation(intOldId)))
                End If
            Next
            strFormula = strFormula.Replace(ChrW(0).ToString(), String.Empty)

            cellShape.SetFormula(strFormula, Nothing, False, False)
        Next

        ' Handle child shapes
        For Each shpSub As SwFlexVisioShape In shp.GetShapes()
            ' Children reuse the same map, so references to the parent or to siblings are
            ' rewritten too.
            UpdateFormulas(shpSub, dictIdTranslation)
        Next
    End Sub

#End Region

End Class
