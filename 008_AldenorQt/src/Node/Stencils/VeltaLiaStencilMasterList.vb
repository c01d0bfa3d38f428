Imports System.Xml

Namespace Node.Stencils

''' <summary>
''' All masters from all stencil files, held in one shared instance. The list keeps every master,
''' duplicates included. The dictionary keeps only the first master of each name.
''' </summary>
Public Class VeltaLiaStencilMasterList
   Inherits List(Of VeltaLiaStencilMaster)

#Region "Private Storage"

   Private mvarStencilMasterDictionary As New Dictionary(Of String, VeltaLiaStencilMaster)
   Private mvarStencilCategories As New List(Of String)
   Private mvarErrorMessages As Aldenor.Types.SwMessageCollection

   Private Shared mvarGlobalStencilMasterList As VeltaLiaStencilMasterList
#End Region


#Region "Constructors"
   ''' <summary>
   ''' Private, so instances come only from GetStencilMasterList. All loading happens during
   ''' construction.
   ''' </summary>
   Private Sub New()

      ' Loading
      Dim strLoadMessages As String = String.Empty
      LoadStencils()

   End Sub
#End Region

#Region "Factories"
   ''' <summary>
   ''' Created on the first call and reused afterwards. The stencil files are read only once per
   ''' process.
   ''' </summary>
   Public Shared Function GetStencilMasterList() As VeltaLiaStencilMasterList
      If mvarGlobalStencilMasterList Is Nothing Then

         mvarGlobalStencilMasterList = New VeltaLiaStencilMasterList

      End If

      Return mvarGlobalStencilMasterList
   End Function

   Public Shared Function FindStencilMasterByName(ByVal strMasterName As String) As VeltaLiaStencilMaster
      Return GetStencilMasterList().FindMasterByName(strMasterName)
   End Function
#End Region

   '---------------------------------------------------------------------------------------
   ' Method : LoadStencils
   ' Date   : 11/18/2007
   ' Purpose: Loads this list from the stencil files in Stencils folder in the application's path.
   '          It compiles all of the master stencils in to a list, then builds a dictionary to provide
   '          more efficient access and sorts the list.
   '          If any duplicate named masters are encountered, an error is logged.
   '---------------------------------------------------------------------------------------
   Private Sub LoadStencils()
      Dim strError As String = String.Empty

      ErrorMessages = New Aldenor.Types.SwMessageCollection()

      ' Get an array of all of the *.sss files in the Stencils folder
      Dim strStencilPath As String = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Stencils"
      ' Only *.sss files in the Stencils folder under the application path are loaded.
      Dim strStencilFileNames() As String = Aldenor.IO.SwDirectory.DirectoryGetFiles(strStencilPath, "*.sss")

      If strStencilFileNames Is Nothing Then
         ErrorMessages.AddMessage("There were no stencil files found in '" & strStencilPath & "'", Global.Aldenor.Types.SwMessageType.Fatal, 0, 0)
      Else
         ' Sort array so files are loaded in alphabetical order
         Array.Sort(strStencilFileNames)

         ' Load each stencil file
         For Each strStencilFileName As String In strStencilFileNames

            ' Load the stencil file 
            Dim xmlDoc As XmlDocument = Aldenor.Xml.SwXml.Load(strStencilFileName, strError)

            ' If the load was unsuccessful
            If xmlDoc Is Nothing Then
               ' Log the error and continue
               ErrorMessages.AddMessage("Unable to load '" & strStencilFileName & "': " & strError, Global.Aldenor.Types.SwMessageType.Fatal, 0, 0)
            Else
               ' The load was successful, add the master stencils from the file to the list.  We will add duplicate names, so the caller should do a check
               LoadStencilFile(xmlDoc, strStencilFileName)
            End If
         Next
      End If
   End Sub

   '---------------------------------------------------------------------------------------
   ' Method : LoadStencilFile
   ' Date   : 11/18/2007
   ' Purpose: Loads all of the master stencils from a specific stencil file
   '---------------------------------------------------------------------------------------
   Private Sub LoadStencilFile(ByVal xmlDoc As XmlDocument, _
                               ByVal strStencilFileName As String)
      Dim xmlStencilMaster As XmlNode
      ' The "//" path finds master elements at any depth in the file.
      For Each xmlStencilMaster In xmlDoc.SelectNodes("//QtStencilMasters/QtStencilMaster")
         LoadStencilMaster(xmlStencilMaster, strStencilFileName)
      Next

      Dim strCategory As String
      ' Load the stencil categories
      Dim xmlCategory As XmlNode
      ' Categories are merged across files in first-seen order, and repeats are dropped. Because
      ' the files are sorted by name first, this order is the same on every run.
      For Each xmlCategory In xmlDoc.SelectNodes("//QtStencilCategories/Category")
         strCategory = xmlCategory.InnerText
         If Not StencilCategories.Contains(strCategory) Then
            StencilCategories.Add(strCategory)
         End If
      Next
   End Sub

   '---------------------------------------------------------------------------------------
   ' Method : LoadStencilMaster
   ' Date   : 11/18/2007
   ' Purpose: Loads all of the attributes from an xml stencil into the caller's target stencil
   '---------------------------------------------------------------------------------------
   Private Sub LoadStencilMaster(ByVal xmlStencilMaster As XmlNode, _
                                 ByVal strStencilFileName As String)
      ' A master whose MasterInfo is missing is still added, but its ErrorMessage is not copied
      ' into ErrorMessages.
      Dim qtsmNew As New VeltaLiaStencilMaster(xmlStencilMaster)

      ' Add the new master to the list
      Add(qtsmNew)

      ' Add the new master into the dictionary
      If StencilMasterDictionary.ContainsKey(qtsmNew.StencilMasterName) Then
         ' If this is a duplicate master name
         ' Log
         ErrorMessages.AddMessage("Duplicate Stencil Master Name '" & qtsmNew.StencilMasterName & "' in '" & strStencilFileName & "'", Global.Aldenor.Types.SwMessageType.Fatal, 0, 0)
      Else
         ' The first master with a given name wins lookups. Later duplicates stay in the list only
         ' and are logged as fatal.
         StencilMasterDictionary.Add(qtsmNew.StencilMasterName, qtsmNew)
      End If

   End Sub

   Private Sub BuildTree()
      Dim qtsmList As New VeltaLiaStencilMasterList()
      qtsmList.AddRange(Me)
      qtsmList.Sort(New VeltaLiaStencilMaster.StencilMasterNameComparer())
   End Sub

   Public Function FindMasterByPartNumber(ByVal strPartNumber As String) As VeltaLiaStencilMaster
      Dim qtsmResult As VeltaLiaStencilMaster
      ' Assign a generic device node as the default
      qtsmResult = StencilMasterDictionary("Device")
      ' The first master that matches is returned, in dictionary enumeration order. Non-device
      ' masters never match.
      For Each qtsmDevice As VeltaLiaStencilMaster In StencilMasterDictionary.Values
         If qtsmDevice.ContainsPartNumber(strPartNumber) Then
            Return qtsmDevice
         End If
      Next
      Return qtsmResult
   End Function

   ''' <summary>
   ''' Unknown names give Nothing. Names are matched with the dictionary's default case-sensitive
   ''' comparer.
   ''' </summary>
   Public Function FindMasterByName(ByVal strMasterName As String) As VeltaLiaStencilMaster
      If Not StencilMasterDictionary.ContainsKey(strMasterName) Then
         Return Nothing
      Else
         Return StencilMasterDictionary(strMasterName)
      End If

   End Function

#Region "Public Properties"
   Public Property StencilMasterDictionary() As Dictionary(Of String, VeltaLiaStencilMaster)
      Get
         Return mvarStencilMasterDictionary
      End Get
      Set(ByVal Value As Dictionary(Of String, VeltaLiaStencilMaster))
         mvarStencilMasterDictionary = Value
      End Set
   End Property

   Public Property StencilCategories() As List(Of String)
      Get
         Return mvarStencilCategories
      End Get
      Set(ByVal Value As List(Of String))
         mvarStencilCategories = Value
      End Set
   End Property


   Public Property ErrorMessages() As Aldenor.Types.SwMessageCollection
      Get
         Return mvarErrorMessages
      End Get
      Set(ByVal Value As Aldenor.Types.SwMessageCollection)
         mvarErrorMessages = Value
      End Set
   End Property

#End Region


End Class

End Namespace
