' Loads a console script from an XML file, validates it against a schema and runs its actions in
' order, gathering progress and errors into a message collection. ExecuteScript finds the files
' through a path list and hands the document to ParseXml, which fills the action and parameter
' collections. It then calls ConsoleScriptExecuteAction for each action, which creates the named
' class from its assembly and runs it through ISwConsoleScriptAction. The caller's parameter
' objects are passed to every action, and errors travel as strings, with empty meaning success.
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Xml

Namespace Aldenor.Applications.Console
Public Class SwConsoleScript
   Private mvarScriptFileName As String
   Private mvarActions As SwConsoleScriptActionCollection
   Private mvarParameters As SwParameterCollection
   Private mvarParameterObjects As Collection

   Public Sub New()
      mvarActions = New SwConsoleScriptActionCollection
      mvarParameters = New SwParameterCollection
   End Sub
   Public Property ScriptFileName As String
      Get
         Return (mvarScriptFileName)
      End Get
      Set(value As String)
         mvarScriptFileName = value
      End Set
   End Property
   Public Property Actions As SwConsoleScriptActionCollection
      Get
         Return (mvarActions)
      End Get
      Set(value As SwConsoleScriptActionCollection)
         mvarActions = value
      End Set
   End Property
   Public Property Parameters As SwParameterCollection
      Get
         Return (mvarParameters)
      End Get
      Set(value As SwParameterCollection)
         mvarParameters = value
      End Set
   End Property
   Public Property ParameterObjects As Collection
      Get
         Return (mvarParameterObjects)
      End Get
      Set(value As Collection)
         mvarParameterObjects = value
      End Set
   End Property

   Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As SwConsoleScript
      Dim conScript As New SwConsoleScript
      Dim xmlChild As System.Xml.XmlElement

      For Each xmlChild In xmlParent.ChildNodes
         ' Element names compare case-insensitively; unrecognized children are skipped, and a
         ' repeated section replaces the earlier one.
         Select Case LCase(xmlChild.Name)
            Case "actions"
               conScript.Actions = SwConsoleScriptActionCollection.ParseXml(xmlChild, strError)
               If strError <> "" Then Return Nothing
            Case "parameters"
               conScript.Parameters = SwParameterCollection.ParseXml(xmlChild, strError, "parameter")
               If strError <> "" Then Return Nothing
         End Select
      Next
      ' Resets strError so a success never carries a stale message back to the caller.
      strError = ""
      Return conScript
   End Function

   ''' <summary>
   ''' Always returns a message list, even when nothing could be loaded. When parsing succeeds, the
   ''' optional ByRef conScript hands the parsed script back to the caller.
   ''' </summary>
   Public Shared Function ExecuteScript(ByVal strConsoleScriptFileName As String, ByVal strPathList As String, ByVal collParameterObjects As Collection, ByVal boolInteractive As Boolean, Optional ByRef conScript As SwConsoleScript = Nothing) As SwMessageCollection
      Dim strError As String = String.Empty
      Dim mlMessageList As SwMessageCollection = Nothing
      ' The first path in the list is treated as the root, and its System folder is added so
      ' scripts kept there can be found.
      Dim strRoot As String = SwFile.PathListGetPath(strPathList, 1)
      strPathList = SwFile.PathListAddPath(strPathList, strRoot & "\System", False)
      Dim strScriptPathname As String = SwFile.PathListFindFile(strConsoleScriptFileName, strPathList, False)
      If strScriptPathname = "" Then
         strError = "Unable to find console script file '" & strConsoleScriptFileName & "'"
      Else
         ' The script's own folder is added before the schema search, so a schema placed beside
         ' the script is also found.
         strPathList = SwFile.PathListAddPath(strPathList, System.IO.Path.GetDirectoryName(strScriptPathname), False)
         Dim strSchemaPathname As String = SwFile.PathListFindFile("SwConsoleScript.xsd", strPathList, False)
         If strSchemaPathname = "" Then
            strError = "Unable to find schema file 'SwConsoleScript.xsd'"
         Else
            Dim srcSwXmlReader As New SwXmlReader
            Dim xmlDoc As System.Xml.XmlDocument
            xmlDoc = srcSwXmlReader.LoadAndValidate(strScriptPathname, strSchemaPathname, strError)
            If xmlDoc Is Nothing Then
               strError = "Unable to load console script file '" & strScriptPathname & "': " & strError
            Else
               conScript = ParseXml(xmlDoc.DocumentElement, strError)
               If conScript Is Nothing Then
                  strError = "There was an error loading console script file '" & strScriptPathname & "': " & strError
               Else
                  conScript.ScriptFileName = strScriptPathname
                  conScript.ParameterObjects = collParameterObjects
                  mlMessageList = New SwMessageCollection
                  mlMessageList.Add(New SwMessage("Running Console Script '" & conScript.ScriptFileName & "'", SwMessageType.Message, 0))
                  mlMessageList.IndentLevel += 1
                  If Not conScript.Actions Is Nothing Then
                     For intCtr As Integer = 1 To conScript.Actions.Count
                        Dim conAction As SwConsoleScriptAction = conScript.Actions(intCtr)
                        conAction.ParameterObjects = conScript.ParameterObjects
                        mlMessageList.Add(Nothing)
                        mlMessageList.Add(New SwMessage("Executing console script action '" & conAction.Tag & "': " & conAction.Message, SwMessageType.Message, 0))
                        mlMessageList.IndentLevel += 1
                        ' Only "end" and "action" are known. "end" leaves the loop before the
                        ' per-action error line and indent decrement, so its text is reported
                        ' once, below, as a script error.
                        Select Case conAction.Action.ToLower
                           Case "end"
                              strError = "Script ended by <end> action"
                              Exit For
                           Case "action"
                              strError = ConsoleScriptExecuteAction(conAction, mlMessageList)
                              ' An action can stop the rest of the script by setting the
                              ' AbortScript flag on the shared message list; the loop then exits
                              ' before its own error line for that action.
                              If (mlMessageList.Flags And SwMessageCollectionFlags.AbortScript) > 0 Then Exit For
                           Case Else
                              strError = "Unknown action '" & conAction.Action & "'"
                        End Select
                        ' strError is overwritten by each action, so after the loop it holds only
                        ' the outcome of the last action run. Errors from earlier actions are
                        ' reported here, inside the loop.
                        If strError <> "" Then
                           strError = "Error running action '" & conAction.Tag & "': " & strError
                           mlMessageList.Add(New SwMessage(strError, SwMessageType.Error, 0))
                        End If
                        mlMessageList.IndentLevel -= 1
                     Next
                  End If
               End If
            End If
         End If
      End If
      If mlMessageList Is Nothing Then mlMessageList = New SwMessageCollection
      If Not strError = "" Then mlMessageList.Add(New SwMessage("Error running console script: " & strError, SwMessageType.Error, 0))
      ' Closes the indent opened when the script started running; after an early load failure no
      ' indent was opened.
      mlMessageList.IndentLevel -= 1
      mlMessageList.Add(New SwMessage("Console Script Completed", SwMessageType.Message, 0))
      Return mlMessageList
   End Function


   ''' <summary>
   ''' Creates a fresh action object on each call with Activator.CreateInstance(assembly, class),
   ''' whose handle is unwrapped and cast to ISwConsoleScriptAction; a load failure or a failed cast
   ''' both land in the first Catch. The action's own messages are appended one level deeper. The
   ''' error is both added to the list and returned, so the caller may show it again with its own
   ''' prefix.
   ''' </summary>
   Private Shared Function ConsoleScriptExecuteAction(ByVal conAction As SwConsoleScriptAction, ByVal mlMessageList As SwMessageCollection) As String
      Dim strError As String = String.Empty
      Dim conScriptAction As ISwConsoleScriptAction = Nothing
      Try
         conScriptAction = CType(Activator.CreateInstance(conAction.AssemblyName, conAction.ClassName).Unwrap, ISwConsoleScriptAction)
      Catch ex As Exception
         strError = "Unable to create Action Class Object [" & conAction.AssemblyName & "][" & conAction.ClassName & "]: " & ex.Message
      End Try
      If strError = "" Then
         Try
            Dim mlSubMessageList As SwMessageCollection = conScriptAction.ExecuteAction(conAction)
            mlMessageList.AddList(mlSubMessageList, SwAddIndent.Yes)
         Catch ex As Exception
            strError = "Error running Action Class Object [" & conAction.AssemblyName & "][" & conAction.ClassName & "]: " & ex.Message
         End Try
      End If
      If strError <> "" Then mlMessageList.Add(New SwMessage(strError, SwMessageType.Error, 0))
      Return strError
   End Function
End Class
End Namespace
