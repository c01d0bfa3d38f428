' Collects identifiers of elements of one class from every LMU??.xml file in a fixed folder and
' pairs each with an ".anaValue" URL and a ".writeValue" URL. It then loads a separate XML file
' and walks its link elements. Each external subscription link whose URL equals a collected
' ".anaValue" URL is rewritten to the paired ".writeValue" URL. The edited document is saved to a
' temporary file and cleaned into a new file. Any load or save error jumps straight to a single
' message box call at the end.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml
Imports Aldenor.Xml.SwXml
Imports Aldenor.IO
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile
Imports Aldenor.Qt.UI.Application

Public Class frmDevEldefen
    Public Const FindClassName As String = "tridiumx.ibsLcm.blocks.LcmAnalogCmd"
    Public Const RootPath As String = "K:\Temp\Eldefen\"
    Public Const EsXmlFullPath As String = "K:\Temp\Eldefen\LMES01.xml"

    Private Sub btnGo_Click(sender As Object, e As EventArgs) Handles btnGo.Click
        Dim Error_ As String = String.Empty
        Dim List As New List(Of Swid)

        For Each FileName As String In SwDirectory.DirectoryGetFiles_DEPRECATED(RootPath, "LMU??.xml")
            Dim Swx As XmlDocument = Aldenor.Xml.SwXml.Load(FileName, Error_)
            ' A load failure in any one file abandons the whole run, skipping the remaining files
            ' and all link updates.
            If (Swx Is Nothing) Then GoTo ShowResult
            Dim XmlElementList As List(Of XmlElement) = Node.FindChildNodesByClass(Swx.DocumentElement, FindClassName, True, Nothing)
            For Each XmlElement As XmlElement In XmlElementList
                Dim F As New Swid
                F.Swid = Node.GetSwid(XmlElement)
                ' For an identifier "12", Url becomes "/db12.anaValue" and UrlReplacement becomes
                ' "/db12.writeValue".
                F.Url = ("/db" & F.Swid & ".anaValue")
                F.UrlReplacement = ("/db" & F.Swid & ".writeValue")
                List.Add(F)
            Next
        Next


        Dim SwxEs As XmlDocument = Aldenor.Xml.SwXml.Load(EsXmlFullPath, Error_)
        If (SwxEs Is Nothing) Then GoTo ShowResult

        Dim LinksRoot As XmlElement = Links.GetLinksRoot(SwxEs.DocumentElement)
        Dim LinkElementList As List(Of XmlElement) = GetChildElementList(LinksRoot, "link", False, Nothing)

        SwProgressBar.Reset(pbStatus, LinkElementList.Count)
        Dim n As Integer = 0

        For Each XmlElement As XmlElement In LinkElementList
            SwProgressBar.IncrementValue(pbStatus, 1)
            Dim SwLink As New VeltaLiaNiagaraXmlFileLink(XmlElement, True)
            If (SwLink.IsExternalSubscriptionLink = False) Then Continue For

            For Each Pair As Swid In List
                ' Only the first entry with an exactly equal URL is applied, so any later
                ' duplicates are ignored.
                If (SwLink.SubscriptionUrl <> Pair.Url) Then Continue For
                SwLink.UpdateSubscriptionUrl(Pair.UrlReplacement)
                n = (n + 1)
                Exit For
            Next
        Next

        Dim FileTemp As String = (RootPath & "LMES01-Temp.xml")
        Dim FileNew As String = (RootPath & "LMES01-New.xml")
        Error_ = Save(SwxEs, FileTemp)
        ' An empty or null result from Save counts as success and lets the cleanup step run.
        If (Not String.IsNullOrEmpty(Error_)) Then GoTo ShowResult
        File.CleanXmlFile(FileTemp, FileNew)

ShowResult:
        ' Reached on success as well as on failure, with Error_ holding whatever the last load or
        ' save left in it.
        VeltaLiaMessageBox.ShowError(Error_, "", False, "")
    End Sub

    Public Class Swid
        Public Property Swid As String = String.Empty
        Public Property Url As String = String.Empty
        Public Property UrlReplacement As String = String.Empty
    End Class
End Class
