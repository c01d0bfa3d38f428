' Wraps a Visio Document in shared helpers that turn COM failures into neutral results: Nothing,
' an empty string, -1 or an empty list. Most accessors first pass the document through
' DocumentIsOpen and return the neutral value when it fails. Save and SaveAs report failure by
' returning the exception message, and an empty string on success. Page lookups by name or index
' scan the list built by GetDocumentPages. FindShapeById resolves the page by ID and then hands
' the shape lookup to SwVisioPage.FindShapeById.
Imports Microsoft.Office.Interop.Visio
Imports Visio = Microsoft.Office.Interop.Visio

Namespace Aldenor.Office
Public Class SwVisioDocument
    ''' <summary>
    ''' Returns Nothing both when the document is not open and when reading its Application fails.
    ''' </summary>
    Public Shared Function GetApplication(visDoc As Visio.Document) As Visio.Application
        If Not DocumentIsOpen(visDoc) Then
            Return Nothing
        End If
        
        Try
            Return visDoc.Application
        Catch ex As Exception
            Return Nothing
        End Try
        
    End Function

    ''' <summary>
    ''' Only Stat values 0 and 16 count as open; Nothing, any other value, or an exception while
    ''' reading Stat gives False. Most other methods here use this as their gate.
    ''' </summary>
    Public Shared Function DocumentIsOpen(visDoc As Visio.Document) As Boolean
        If visDoc Is Nothing Then
            Return False
        End If
        
        Try
            If visDoc.Stat = 0 Then
                Return True
            End If
            If visDoc.Stat = 16 Then
                Return True
            End If
            
            Return False
        Catch ex As Exception
            
        End Try
        
        Return False
    End Function
    
    ''' <summary>
    ''' ByRef lets the caller's variable be set to Nothing in every case, including when the
    ''' document was not open or Close threw; errors from Close are swallowed.
    ''' </summary>
    Public Shared Sub Close(ByRef visDoc As Visio.Document)
        If DocumentIsOpen(visDoc) Then
            Dim appTemp As Visio.Application = Nothing
            Try
                appTemp = visDoc.Application
                ' Dialogs raised during Close are answered with this value and not shown. The
                ' value goes back to 0 after Close, whether or not Close succeeded.
                appTemp.AlertResponse = 7
                visDoc.Close()
                
            Catch ex As Exception
                
            Finally
                ' appTemp stays Nothing if reading Application threw, so no restore is attempted
                ' then.
                If appTemp IsNot Nothing Then
                    Try
                        appTemp.AlertResponse = 0
                    Catch exRestore As Exception
                        
                    End Try
                End If
            End Try
            
        End If
        visDoc = Nothing
    End Sub
    
    ''' <summary>
    ''' Has no open check, so a Nothing or closed document ends in the Catch and its message is
    ''' returned; callers test the result for an empty string to detect success.
    ''' </summary>
    Public Shared Function Save(visDoc As Visio.Document) As String
        Dim strOutput As String = String.Empty
        Try
            visDoc.Save()
        Catch ex As Exception
            strOutput = ex.Message
        End Try
        
        Return strOutput
    End Function
    
    Public Shared Function SaveAs(visDoc As Visio.Document, strFileName As String, Optional intFlags As Visio.VisOpenSaveArgs = VisOpenSaveArgs.visSavePrevNone) As String
        Dim strOutput As String = String.Empty
        Try
            ' The CShort narrowing runs inside the Try, so a flag value outside Short's range also
            ' comes back as a message.
            visDoc.SaveAsEx(strFileName, CShort(intFlags))
        Catch ex As Exception
            strOutput = ex.Message
        End Try
        
        Return strOutput
    End Function

    Public Shared Function GetDocumentName(visDoc As Visio.Document) As String
        If Not DocumentIsOpen(visDoc) Then
            Return String.Empty
        End If
        
        Try
            Return visDoc.Name
        Catch ex As Exception
            
        End Try
        
        Return String.Empty
    End Function
    
    Public Shared Function GetDocumentFullName(visDoc As Visio.Document) As String
        If Not DocumentIsOpen(visDoc) Then
            Return String.Empty
        End If
        
        Try
            Return visDoc.FullName
        Catch ex As Exception
            
        End Try
        
        Return String.Empty
    End Function
    
    Public Shared Function GetDocumentSheet(visDoc As Visio.Document) As Visio.Shape
        If Not DocumentIsOpen(visDoc) Then
            Return Nothing
        End If
        
        Try
            Return visDoc.DocumentSheet
        Catch ex As Exception
            
        End Try
        
        Return Nothing
    End Function
    
    ''' <summary>
    ''' Always returns a list, never Nothing. If enumeration fails partway, the pages added before
    ''' the failure are still returned.
    ''' </summary>
    Public Shared Function GetDocumentPages(visDoc As Visio.Document) As IEnumerable(Of Visio.Page)
        Dim listPages As New List(Of Visio.Page)
        
        If Not DocumentIsOpen(visDoc) Then
            Return listPages
        End If
        
        Try
            For Each visPage As Visio.Page In visDoc.Pages
                listPages.Add(visPage)
            Next
            Return listPages
        Catch ex As Exception
            
        End Try
        
        Return listPages
    End Function
    
    ''' <summary>
    ''' -1 means no page matched the name, case-insensitively; otherwise the page's Visio Index.
    ''' </summary>
    Public Shared Function GetPageIndexByName(visDoc As Visio.Document, strPageName As String) As Integer
        Dim visPage As Visio.Page = FindPageByName(visDoc, strPageName)
        If visPage Is Nothing Then
            Return -1
        End If
        Return visPage.Index
    End Function
    
    Public Shared Function GetActivePage(visDoc As Visio.Document) As Visio.Page
        If Not DocumentIsOpen(visDoc) Then
            Return Nothing
        End If
        
        Try
            ' The page comes from the Application rather than from visDoc, so it is whichever page
            ' the application has active.
            Return visDoc.Application.ActivePage
        Catch ex As Exception
            
        End Try
        
        Return Nothing
    End Function
    
    Public Shared Function GetLastPage(visDoc As Visio.Document) As Visio.Page
        If Not DocumentIsOpen(visDoc) Then
            Return Nothing
        End If
        
        Try
            ' Visio collections index from 1, so Count addresses the last page.
            Return visDoc.Pages(visDoc.Pages.Count)
        Catch ex As Exception
            
        End Try
        
        Return Nothing
    End Function
    
    ''' <summary>
    ''' strPageName must not be Nothing, since ToLower runs on it before any check. Both sides are
    ''' lower-cased, so "Page-1" matches "page-1", and the first match in page order wins.
    ''' </summary>
    Public Shared Function FindPageByName(visDoc As Visio.Document, strPageName As String) As Visio.Page
        strPageName = strPageName.ToLower
        
        For Each visPage As Visio.Page In GetDocumentPages(visDoc)
            If visPage.Name.ToLower = strPageName Then
                Return visPage
            End If
        Next
        
        Return Nothing
    End Function
    
    ''' <summary>
    ''' Looks up by page ID, not by Index, and has no open check; any failure, including a Nothing
    ''' document, yields Nothing.
    ''' </summary>
    Public Shared Function FindPageById(visDoc As Visio.Document, intPageId As Integer) As Visio.Page
        Try
            Return visDoc.Pages.ItemFromID(intPageId)
        Catch ex As Exception
            
        End Try
        
        Return Nothing
    End Function
    
    ''' <summary>
    ''' Linear scan comparing each page's Index; returns Nothing when nothing matches or the
    ''' document is not open.
    ''' </summary>
    Public Shared Function FindPageByIndex(visDoc As Visio.Document, intPageIndex As Integer) As Visio.Page
        For Each visPage As Visio.Page In GetDocumentPages(visDoc)
            If visPage.Index = intPageIndex Then
                Return visPage
            End If
        Next
        
        Return Nothing
    End Function
    
    ''' <summary>
    ''' Both IDs are needed: the page ID selects the page, and the shape ID is resolved only within
    ''' that page.
    ''' </summary>
    Public Shared Function FindShapeById(visDoc As Visio.Document, intPageId As Integer, intShapeId As Integer) As Visio.Shape
        Try
            Dim visPage As Visio.Page = FindPageById(visDoc, intPageId)
            If visPage Is Nothing Then
                Return Nothing
            End If

            Return SwVisioPage.FindShapeById(visPage, intShapeId)
            
        Catch ex As Exception
            Return Nothing
        End Try
        
    End Function

    ''' <summary>
    ''' Failures are swallowed, so the caller gets no signal whether the line ran.
    ''' </summary>
    Public Shared Sub ExecuteLine(visDoc As Visio.Document, strLine As String)
        If Not DocumentIsOpen(visDoc) Then
            Return
        End If
        
        Try
            visDoc.ExecuteLine(strLine)
        Catch ex As Exception
            
        End Try
        
    End Sub
    
End Class
End Namespace
