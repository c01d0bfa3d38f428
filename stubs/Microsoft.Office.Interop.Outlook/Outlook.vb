' Stand-in for Microsoft Outlook (no Outlook here): mail items keep what the code sets; Display and Send write the message as a plain .eml file into the temp folder "Outlook", SaveAs writes it where asked.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Class Attachment
        Public Property FileName As String = String.Empty
        Public Property PathName As String = String.Empty
    End Class

    Public Class Attachments
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Attachment)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Attachment
            Get
                Return Items(CInt(index) - 1)
            End Get
        End Property
        Public Function Add(source As Object, Optional [type] As Object = Nothing, Optional position As Object = Nothing, Optional displayName As Object = Nothing) As Attachment
            Dim a As New Attachment With {.PathName = CStr(source), .FileName = IO.Path.GetFileName(CStr(source).Replace("\"c, "/"c))}
            Items.Add(a)
            Return a
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class MailItem
        Public Property [To] As String = String.Empty
        Public Property CC As String = String.Empty
        Public Property BCC As String = String.Empty
        Public Property Subject As String = String.Empty
        Public Property Body As String = String.Empty
        Public Property HTMLBody As String = String.Empty
        Public Property SenderName As String = String.Empty
        Public Property SenderEmailAddress As String = String.Empty
        Public Property ReceivedTime As Date = Date.Now
        Public Property SentOn As Date = Date.Now
        Public ReadOnly Property Attachments As New Attachments

        Private Function ToEml() As String
            Dim sb As New Text.StringBuilder()
            sb.AppendLine("From: " & SenderName)
            sb.AppendLine("To: " & [To])
            If CC <> String.Empty Then sb.AppendLine("Cc: " & CC)
            sb.AppendLine("Subject: " & Subject)
            sb.AppendLine("Date: " & SentOn.ToString("r"))
            For Each a In Attachments.Items
                sb.AppendLine("X-Attachment: " & a.PathName)
            Next
            sb.AppendLine("Content-Type: " & If(HTMLBody <> String.Empty, "text/html", "text/plain") & "; charset=utf-8")
            sb.AppendLine()
            sb.Append(If(HTMLBody <> String.Empty, HTMLBody, Body))
            Return sb.ToString()
        End Function
        Private Sub WriteToTemp()
            Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "Outlook")
            IO.Directory.CreateDirectory(folder)
            IO.File.WriteAllText(IO.Path.Combine(folder, Date.Now.ToString("yyyyMMdd-HHmmss-fff") & ".eml"), ToEml())
        End Sub
        ''' <summary>
        ''' The type argument is ignored and the file is always this plain text, whereas Outlook
        ''' saves in the format that type names.
        ''' </summary>
        Public Sub SaveAs(path As String, Optional [type] As Object = Nothing)
            IO.File.WriteAllText(path, ToEml())
        End Sub
        ''' <summary>
        ''' The modal argument is ignored and no window opens, whereas Outlook shows the item in an
        ''' inspector window.
        ''' </summary>
        Public Sub Display(Optional modal As Object = Nothing)
            WriteToTemp()
        End Sub
    End Class

    Public Class Selection
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Object)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Object
            Get
                Return Items(CInt(index) - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The explorer window; its selection is empty, as no mail folder is shown here.</summary>
    Public Class Explorer
        Public ReadOnly Property Selection As New Selection
    End Class

    <ProgId("Outlook.Application")>
    Public Class Application
        ''' <summary>
        ''' The item type is ignored, so every call gives a MailItem, whereas Outlook makes an item
        ''' of the requested type.
        ''' </summary>
        Public Function CreateItem(itemType As OlItemType) As Object
            Return New MailItem()
        End Function
        Public Function ActiveExplorer() As Explorer
            Return New Explorer()
        End Function
        Public Sub Quit()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class
End Namespace
