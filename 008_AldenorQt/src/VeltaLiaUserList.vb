' Loads, searches and saves the application's list of VeltaLiaUserNode users as an XML document
' with a Users root and one User element per user. LoadFromXml reads the file next to the
' application, preferring the TripleDES-encrypted Users.dat over a plain Users.xml. SaveList
' always writes the encrypted Users.dat, so after the first save that file takes precedence on
' every later load. The Find methods scan the list in order and return the first match or Nothing.
Imports System.Xml

Imports Aldenor.Xml
Imports Aldenor.IO
Imports Aldenor.Types

Public Class VeltaLiaUserList : Inherits List(Of VeltaLiaUserNode)

    Public Const SERVICEUSERID As Integer = -1

    ''' <summary>
    ''' Linear scan in list order, so with duplicate numbers the earliest entry wins; an empty list
    ''' or no match gives Nothing.
    ''' </summary>
    Public Function FindByCustomerUserNumber(ByVal intCustomerUserNumber As Integer) As VeltaLiaUserNode
        For Each user As VeltaLiaUserNode In Me
            If user.CustomerUserNumber.Value = intCustomerUserNumber Then
                Return user
            End If
        Next
        Return Nothing
    End Function

    Public Function FindByUserId(ByVal intUserId As Integer) As VeltaLiaUserNode
        For Each user As VeltaLiaUserNode In Me
            If user.UserId.Value = intUserId Then
                Return user
            End If
        Next
        Return Nothing
    End Function

    Public Function FindByDisplayName(ByVal strDisplayName As String) As VeltaLiaUserNode
        For Each user As VeltaLiaUserNode In Me
            ' Exact, case-sensitive comparison against the node's computed display name rather
            ' than a stored field.
            If user.GetDisplayName = strDisplayName Then
                Return user
            End If
        Next
        Return Nothing
    End Function

    Public Function FindByUserName(ByVal strUserName As String) As VeltaLiaUserNode
        For Each user As VeltaLiaUserNode In Me
            ' Only the stored name is lowercased before the ordinal comparison, so a mixed-case
            ' argument such as "JSmith" never matches, while "jsmith" matches a stored "JSmith".
            If user.WindowsUserName.Value.ToLower = strUserName Then
                Return user
            End If
        Next
        Return Nothing
    End Function

    Public Function LoadFromXml() As String

        Dim strError As String = String.Empty
        ' Clearing first means any early return leaves the list empty rather than holding the
        ' previous contents.
        Me.Clear()

        Dim xmlDoc As New XmlDocument
        Dim strFileNameDat As String = SwFile.ApplicationPathWithTrailingSlash & "Users.dat"
        Dim strFileNameXml As String = SwFile.ApplicationPathWithTrailingSlash & "Users.xml"
        ' The encrypted file is checked first, so when both files exist Users.xml is ignored.
        If (SwFile.FileExists(strFileNameDat)) Then
            Dim strReadFile As String = SwFile.FileReadAll(strFileNameDat, strError)
            If (strError <> String.Empty) Then
                Return strError
            End If
            ' Decrypted with the same GetSsk(663) value that SaveList encrypts with; changing one
            ' side without the other makes saved files unreadable.
            xmlDoc.LoadXml(strReadFile.DecryptTripleDes(VeltaLiaGlobals.GetSsk(663)))
        ElseIf (SwFile.FileExists(strFileNameXml)) Then
            xmlDoc = SwXml.Load(strFileNameXml, strError)
        Else
            ' With neither file present the list stays empty and the still-empty error string is
            ' returned, so callers see success.
            Return strError
        End If

        ' Only User elements directly under a Users root are read; any other elements are skipped.
        Dim listUsers As System.Xml.XmlNodeList = xmlDoc.SelectNodes("/Users/User")
        Dim xmlUserElement As System.Xml.XmlElement
        For Each xmlUserElement In listUsers
            Dim newUser As New VeltaLiaUserNode
            newUser.LoadFromXml(xmlUserElement, True)
            Me.Add(newUser)
        Next
        Return strError

    End Function

    Public Function SaveList() As String
        Dim strError As String = String.Empty
        ' Always the encrypted .dat name, never Users.xml.
        Dim strFileName As String = SwFile.ApplicationPathWithTrailingSlash & "Users.dat"
        Dim strOuterXml As String

        Dim xmlDocCurrent As New XmlDocument
        Dim xmlRootElement As XmlElement = xmlDocCurrent.CreateElement("Users")
        xmlDocCurrent.AppendChild(xmlRootElement)
        For Each userNode As VeltaLiaUserNode In Me
            ' One User child per node, in list order, which is the order LoadFromXml restores.
            Dim xmlUserElement As XmlElement = SwXml.CreateChildElementNode(xmlRootElement, "User")
            userNode.SaveToXml(xmlUserElement)
        Next
        strOuterXml = xmlDocCurrent.OuterXml

        Dim strEncryptedText As String
        strEncryptedText = strOuterXml.EncryptTripleDes(VeltaLiaGlobals.GetSsk(663))
        strError = SwFile.FileWriteAll(strFileName, strEncryptedText)

        Return strError
    End Function

End Class
