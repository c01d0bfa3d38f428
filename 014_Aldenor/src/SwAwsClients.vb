' Holds AWS client accounts, their hosts and host password history as JSON-serialisable objects.
' Each secret is kept twice: a private field that is serialised under a short property name and
' holds the encrypted text, and a public field marked JsonIgnore that holds the plaintext. After
' deserialisation, ProcessAllClients must run with the key to fill the plaintext fields. Saving
' goes through ReturnClientsForSaving, which encrypts into clones and leaves the live objects in
' plaintext form. Hosts hold their passwords through AWSHostPasswords, which keeps a current entry
' and a history list.
Imports Newtonsoft.Json
Imports Aldenor.Types

<JsonObject()>
Public Class SwAwsClients

  <JsonProperty(PropertyName:="clients")>
  Public Clients As New List(Of SwAwsClient)

  ''' <summary>
  ''' Decrypts every client in place, and each client's hosts, using the same key. Until this runs,
  ''' the JsonIgnore plaintext fields stay empty. strError is passed by reference to every client,
  ''' so any error written there comes from the last one that set it.
  ''' </summary>
  Public Sub ProcessAllClients(strKey As String, ByRef strError As String)

    For Each item As SwAwsClient In Me.Clients
      item.LoadClientData(strKey, strError)
    Next

  End Sub

  ''' <summary>
  ''' Builds a new container from encrypted clones so the objects being edited keep their plaintext
  ''' and are not cleared by host PrepForSave.
  ''' </summary>
  Public Function ReturnClientsForSaving(strKey As String, ByRef strError As String) As SwAwsClients

    Dim client As SwAwsClient
    Dim objReturn As New SwAwsClients

    For Each item As SwAwsClient In Me.Clients
      ' PrepForSave writes into the clone's private fields, so the original's encrypted fields
      ' stay as they were loaded.
      client = item.Clone()
      client.PrepForSave(strKey, strError)
      objReturn.Clients.Add(client)
    Next

    Return objReturn

  End Function

End Class

<JsonObject()>
<DebuggerDisplay("{AccountName}")>
Public Class SwAwsClient

  <JsonProperty(PropertyName:="acn", Required:=Required.Always)>
  Public AccountName As String = String.Empty
  <JsonProperty(PropertyName:="aid", Required:=Required.Always)>
  Public AccountID As String = String.Empty
  ''' <summary>
  ''' Because of Required.Always, deserialisation throws when "aky" is missing. The same applies to
  ''' the other Always fields.
  ''' </summary>
  <JsonProperty(PropertyName:="aky", Required:=Required.Always)>
  Private mvarAWSKey As String = String.Empty
  <JsonIgnore()>
  Public AWSKey As String = String.Empty
  <JsonProperty(PropertyName:="apk", Required:=Required.Always)>
  Private mvarAWSPrivateKey As String = String.Empty
  <JsonIgnore()>
  Public AWSPrivateKey As String = String.Empty
  <JsonProperty(PropertyName:="rgn", Required:=Required.Always)>
  Public Region As String = "us-east-2"
  <JsonProperty(PropertyName:="hosts")>
  Public Hosts As New List(Of SwAwsClientHost)
  <JsonProperty(PropertyName:="iusrac", Required:=Required.Always)>
  Private mvarIUsrAccount As String = String.Empty
  <JsonIgnore()>
  Public IUsrAccount As String = String.Empty
  <JsonProperty(PropertyName:="iusrusr", Required:=Required.Always)>
  Private mvarIUsrUsername As String = String.Empty
  <JsonIgnore()>
  Public IUsrUsername As String = String.Empty
  <JsonProperty(PropertyName:="iusrpw", Required:=Required.Always)>
  Private mvarIUsrPassword As String = String.Empty
  <JsonIgnore()>
  Public IUsrPassword As String = String.Empty
  <JsonProperty(PropertyName:="pkv", Required:=Required.Always)>
  Public KVP As String = String.Empty
  ''' <summary>
  ''' Has no JsonProperty attribute, but as a public field under JsonObject's default opt-out mode
  ''' it is still serialised, under its own name.
  ''' </summary>
  Public IsGroupAccount As Boolean = False
  <JsonProperty(PropertyName:="dbs")>
  Public Databases As New SwAwsDatabases

  ''' <summary>
  ''' The JSON round trip copies the private encrypted fields, which carry JsonProperty, and builds
  ''' new host and database objects. The JsonIgnore plaintext fields are dropped by the round trip,
  ''' so the lines below copy them by hand.
  ''' </summary>
  Public Function Clone() As SwAwsClient
    Dim objClone As SwAwsClient = JsonConvert.DeserializeObject(Of SwAwsClient)(JsonConvert.SerializeObject(Me))
    objClone.AWSKey = AWSKey
    objClone.AWSPrivateKey = AWSPrivateKey
    objClone.IUsrAccount = IUsrAccount
    objClone.IUsrUsername = IUsrUsername
    objClone.IUsrPassword = IUsrPassword
    Return objClone
  End Function

  Public Sub LoadClientData(strKey As String, ByRef strError As String)

    ' Each plaintext field comes only from its matching private field, so a wrong key affects all
    ' five values alike.
    AWSKey = SwString.DecryptTripleDes(mvarAWSKey, strKey, "")
    AWSPrivateKey = SwString.DecryptTripleDes(mvarAWSPrivateKey, strKey, "")
    IUsrAccount = SwString.DecryptTripleDes(mvarIUsrAccount, strKey, "")
    IUsrUsername = SwString.DecryptTripleDes(mvarIUsrUsername, strKey, "")
    IUsrPassword = SwString.DecryptTripleDes(mvarIUsrPassword, strKey, "")

    For Each item As SwAwsClientHost In Me.Hosts
      item.LoadClientData(strKey, strError)
    Next

  End Sub

  Protected Friend Sub PrepForSave(strKey As String, ByRef strError As String)

    mvarAWSKey = SwString.EncryptTripleDes(AWSKey, strKey)
    mvarAWSPrivateKey = SwString.EncryptTripleDes(AWSPrivateKey, strKey)
    mvarIUsrAccount = SwString.EncryptTripleDes(IUsrAccount, strKey)
    mvarIUsrUsername = SwString.EncryptTripleDes(IUsrUsername, strKey)
    mvarIUsrPassword = SwString.EncryptTripleDes(IUsrPassword, strKey)

    For Each item As SwAwsClientHost In Me.Hosts
      item.PrepForSave(strKey, strError)
    Next

  End Sub

  ''' <summary>
  ''' KVP is stored as Base64 of UTF-8 text. An empty value or invalid Base64 both return an empty
  ''' string, so a caller cannot tell them apart.
  ''' </summary>
  Public Function GetKVP() As String

    If Me.KVP = String.Empty Then Return String.Empty

    Try
      Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Me.KVP))
    Catch ex As Exception
    End Try

    Return String.Empty

  End Function

  Public Function ReturnActualRegionFromString() As Amazon.RegionEndpoint

    Try
      ' Matches Region against SystemName, for example "us-east-2". An unknown name gives Nothing
      ' from FirstOrDefault, and If then returns USEast2.
      Return If(Amazon.RegionEndpoint.EnumerableAllRegions.FirstOrDefault(Function(o) o.SystemName = Region), Amazon.RegionEndpoint.USEast2)
    Catch ex As Exception
    End Try

    Return Amazon.RegionEndpoint.USEast2

  End Function

  Public Function FindHostByInstance(instance As SwAwsInstanceInfo) As SwAwsClientHost

    ' Matches HostID against the EC2 instance ID and returns Nothing when no host matches.
    ' instance.Instance must not be Nothing.
    Return (From o As SwAwsClientHost In Hosts Where o.HostID = instance.Instance.InstanceId).FirstOrDefault

  End Function

End Class

<JsonObject()>
<DebuggerDisplay("{HostID}")>
Public Class SwAwsClientHost

  <JsonProperty(PropertyName:="hid", Required:=Required.Always)>
  Public HostID As String = String.Empty
  <JsonProperty(PropertyName:="hnm", Required:=Required.Default)>
  Public Hostname As String = String.Empty
  <JsonProperty(PropertyName:="usr", Required:=Required.Always)>
  Public Username As String = String.Empty
  <JsonProperty(PropertyName:="passw", Required:=Required.Default)>
  Public Password As String = String.Empty
  <JsonProperty(PropertyName:="astp", Required:=Required.Always)>
  Public AllowStop As Boolean = False
  <JsonProperty(PropertyName:="dom", Required:=Required.Default)>
  Public IsOnDomain As Boolean = False
  <JsonProperty(PropertyName:="ovrrdom", Required:=Required.Default)>
  Public OverrideDomainCredentials As Boolean = False
  <JsonProperty(PropertyName:="pwd", Required:=Required.Default)>
  Private mvarPassword As String = String.Empty
  ''' <summary>
  ''' Carries no JsonProperty, so under opt-out mode it serialises as "Passwords".
  ''' </summary>
  Public Passwords As New AWSHostPasswords

  ''' <summary>
  ''' Decrypts the single stored password. It seeds the history from that password when no current
  ''' one exists, then decrypts the history entries. Example: with no current password and an empty
  ''' history, a current entry is built from Password and becomes the only history item. The loop
  ''' then skips it, because its plaintext is already set.
  ''' </summary>
  Public Sub LoadClientData(strKey As String, ByRef strError As String)

    Password = SwString.DecryptTripleDes(mvarPassword, strKey, "")

    If Passwords.CurrentPassword Is Nothing OrElse Passwords.CurrentPassword.Password = String.Empty Then
      Passwords.CurrentPassword = New AWSHostPassword With {.Password = Password, .IsCurrent = True}
      If Passwords.PasswordHistory.Count = 0 Then Passwords.PasswordHistory.Add(Passwords.CurrentPassword)
    End If

    For Each Item As AWSHostPassword In Passwords.PasswordHistory
      ' Compares by reference. A matching entry that is a different object is still decrypted.
      If Item Is Passwords.CurrentPassword Then Continue For
      Item.LoadClientData(strKey, strError)
    Next

  End Sub

  Protected Friend Sub PrepForSave(strKey As String, ByRef strError As String)

    ' Clears the plaintext on the object being saved, which is why ReturnClientsForSaving works on
    ' clones.
    Password = String.Empty

    If Passwords Is Nothing Then Exit Sub
    ' The current entry is also in the history when LoadClientData seeded it, so it can be
    ' encrypted twice with the same key.
    If Passwords.CurrentPassword IsNot Nothing Then Passwords.CurrentPassword.PrepForSave(strKey, strError)

    If Passwords.PasswordHistory Is Nothing OrElse Passwords.PasswordHistory.Count = 0 Then Exit Sub
    For Each Item As AWSHostPassword In Passwords.PasswordHistory
      Item.PrepForSave(strKey, strError)
    Next

  End Sub

End Class

<JsonObject()>
Public Class AWSHostPasswords

  <JsonProperty(PropertyName:="cpwd", Required:=Required.Default)>
  Public CurrentPassword As AWSHostPassword = Nothing
  <JsonProperty(PropertyName:="pwdlist", Required:=Required.Default)>
  Public PasswordHistory As New List(Of AWSHostPassword)

  ''' <summary>
  ''' Sorts non-current entries before current ones, since False sorts before True in ascending
  ''' order. Within each group, the newest LastChangedOn comes first.
  ''' </summary>
  Public Sub ReorderList()

    PasswordHistory = (From s As AWSHostPassword In PasswordHistory Order By s.IsCurrent, s.LastChangedOn Descending).ToList

  End Sub

  Public Sub ChangeCurrentPassword(ByVal strNewPassword As String)

    Dim dateChange As DateTime = DateTime.Now
    Dim item As New AWSHostPassword With {.IsCurrent = True, .LastChangedOn = dateChange, .Password = strNewPassword}

    If CurrentPassword IsNot Nothing Then

      ' Finds the current entry in the history, either as the same object or as an entry with the
      ' same password and timestamp. If none is found, a copy is added so the outgoing password is
      ' kept.
      Dim current As AWSHostPassword = (From o As AWSHostPassword In PasswordHistory Where o Is CurrentPassword OrElse (o.Password = CurrentPassword.Password AndAlso o.LastChangedOn = CurrentPassword.LastChangedOn)).FirstOrDefault
      If current Is Nothing Then
        current = CurrentPassword.Clone
        PasswordHistory.Add(current)
      End If

      current.IsCurrent = False
      ' Dates the outgoing entry two seconds before the change, so a change at time T leaves it at
      ' T minus 2s. This makes it sort just after entries dated T under ReorderList's descending
      ' order.
      current.LastChangedOn = dateChange.AddSeconds(-2)

    End If

    CurrentPassword = item

  End Sub

End Class

<JsonObject()>
Public Class AWSHostPassword

  <JsonProperty(PropertyName:="pwd", Required:=Required.Always)>
  Private mvarPassword As String = String.Empty
  Public Property Password As String = String.Empty
  <JsonProperty(PropertyName:="lchg", Required:=Required.Always)>
  Public Property LastChangedOn As DateTime = Nothing
  <JsonProperty(PropertyName:="cur", Required:=Required.Always)>
  Public Property IsCurrent As Boolean = False

  Protected Friend Sub PrepForSave(strKey As String, ByRef strError As String)
    mvarPassword = SwString.EncryptTripleDes(Password, strKey)
  End Sub

  Public Sub LoadClientData(strKey As String, ByRef strError As String)
    Password = SwString.DecryptTripleDes(mvarPassword, strKey, strError)
  End Sub

  ''' <summary>
  ''' Copies only the plaintext and metadata. The encrypted field stays empty until PrepForSave
  ''' runs.
  ''' </summary>
  Protected Friend Function Clone() As AWSHostPassword
    Return New AWSHostPassword With {.Password = Password, .LastChangedOn = LastChangedOn, .IsCurrent = IsCurrent}
  End Function

End Class
