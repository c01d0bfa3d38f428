' Holds one valve-sizing project and turns its schedules into stored data and printable output. A
' project runs in one of two modes picked by DalvirixGlobals.Current.Locale. In Windows mode the
' name, reference and author live on the frmValveSizer form, and schedule rows come from the
' form's schedule control and the ScheduleDataManager. In web mode those values sit in this
' object, and the schedules are a JSON string in ScheduleData, loaded from and saved to the
' Projects table by shared functions that filter every query by the logged-in account number and
' return an error string that is empty on success. The HTML, CSV and Excel reports all go through
' GetVisibleScheduleColumnHeaders and GetDataRows, so they behave the same in both modes, and they
' share GetCompanyHeaderFields for the customer block.
Imports System.Text
Imports System.Xml
Imports Newtonsoft.Json
Imports Aldenor.Web


Public Class DalvirixProject


#Region "Constructors"

   ' All properties are loaded/created from elsewhere
   Public Sub New(valveSizer As frmValveSizer, sDataManager As ScheduleDataManager)

      ' Windows-mode constructor: nothing else is set because in that mode ProjectName,
      ' ProjectReference and ProjectCreatedBy read through to ValveSizerForm, and schedules are
      ' written from DataManager.
      DataManager = sDataManager
      ValveSizerForm = valveSizer

   End Sub

   Public Sub New(ByVal dr As DataRow)

      ' Builds a web project from one Projects row as returned by GetWebProject. The Schedules
      ' column supplies the JSON that GetScheduleDataTable and GenerateBelXmlForWeb parse, and the
      ' LastSaved column maps to LastUpdated. The name, reference and author assignments go
      ' through the locale-aware setters, which use the private fields only when the locale is not
      ' Windows.
      UserAccountNumber = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "UserAccountNumber")
      ProjectId = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "ProjectId")
      ProjectCreatedBy = Aldenor.Data.SwDataRow.GetStringValue(dr, "CreatedBy")
      ProjectName = Aldenor.Data.SwDataRow.GetStringValue(dr, "ProjectName")
      ProjectReference = Aldenor.Data.SwDataRow.GetStringValue(dr, "ProjectReference")
      ScheduleData = Aldenor.Data.SwDataRow.GetStringValue(dr, "Schedules")
      CreatedDate = Aldenor.Data.SwDataRow.GetDateValue(dr, "CreatedDate")
      LastUpdated = Aldenor.Data.SwDataRow.GetDateValue(dr, "LastSaved")

   End Sub


   ' Initialise using an xml.Document from a ._bel file
   Public Sub New(ByVal xmlDoc As XmlDocument)

      Dim propertiesNode As XmlElement

      ' Reads only the Properties element under the document root, the same layout
      ' CreateBelXmlDocument writes; if it is absent the name, reference and author stay unset.
      ' Schedules are not read here, and UploadWinProjectToWeb loads them separately through
      ' ScheduleDataManager.
      propertiesNode = Aldenor.Xml.SwXml.FindChildElementByName(xmlDoc.DocumentElement, "Properties")

      If propertiesNode IsNot Nothing Then
         ProjectName = Aldenor.Xml.SwXml.GetChildNodeText(propertiesNode, "ProjectName")
         ProjectReference = Aldenor.Xml.SwXml.GetChildNodeText(propertiesNode, "ProjectReference")
         ProjectCreatedBy = Aldenor.Xml.SwXml.GetChildNodeText(propertiesNode, "CreatedBy")
      End If

   End Sub

#End Region

#Region "Properties"

   ''' <summary>
   ''' Identify the owning account and the Projects row; ProjectId stays 0 until a row is loaded,
   ''' and both update functions refuse a 0 id.
   ''' </summary>
   Public Property UserAccountNumber As Integer
   Public Property ProjectId As Integer

   ' Projects can be either Windows or Web.
   Public Property ProjectName As String
      Get
         ' In Windows mode the value is read from and written to the form, so ValveSizerForm has
         ' to be set before this property is used; in web mode the backing field below holds it.
         If DalvirixGlobals.Current.Locale = DalvirixGlobals.ApplicationLocale.Windows Then
            Return ValveSizerForm.ProjectName
         Else
            Return mvarProjectName
         End If
      End Get
      Set(value As String)
         If DalvirixGlobals.Current.Locale = DalvirixGlobals.ApplicationLocale.Windows Then
            ValveSizerForm.ProjectName = value
         Else
            mvarProjectName = value
         End If
      End Set
   End Property
   Private mvarProjectName As String

   ''' <summary>
   ''' Same locale split as ProjectName, with mvarProjectReference as the web-mode store.
   ''' </summary>
   Public Property ProjectReference As String
      Get
         If DalvirixGlobals.Current.Locale = DalvirixGlobals.ApplicationLocale.Windows Then
            Return ValveSizerForm.ProjectReference
         Else
            Return mvarProjectReference
         End If
      End Get
      Set(value As String)
         If DalvirixGlobals.Current.Locale = DalvirixGlobals.ApplicationLocale.Windows Then
            ValveSizerForm.ProjectReference = value
         Else
            mvarProjectReference = value
         End If
      End Set
   End Property
   Private mvarProjectReference As String

   ''' <summary>
   ''' Same locale split again; in web mode the value comes from the CreatedBy column or the BEL
   ''' CreatedBy element.
   ''' </summary>
   Public Property ProjectCreatedBy As String
      Get
         If DalvirixGlobals.Current.Locale = DalvirixGlobals.ApplicationLocale.Windows Then
            Return ValveSizerForm.ProjectCreatedBy
         Else
            Return mvarCreatedBy
         End If
      End Get
      Set(value As String)
         If DalvirixGlobals.Current.Locale = DalvirixGlobals.ApplicationLocale.Windows Then
            ValveSizerForm.ProjectCreatedBy = value
         Else
            mvarCreatedBy = value
         End If
      End Set
   End Property
   Private mvarCreatedBy As String

   ''' <summary>
   ''' JSON array of schedules in the shape ConvertScheduleTable writes: objects with a Name and a
   ''' Rows array of flat row objects. Every GetScheduleDataTable and GenerateBelXmlForWeb call
   ''' parses it again.
   ''' </summary>
   Public Property ScheduleData As String
   Public Property CreatedDate As Date
   Public Property LastUpdated As Date


#Region "Form and Data Manager"

   ''' <summary>
   ''' Set only by the Windows constructor; the DataRow and XmlDocument constructors leave both as
   ''' Nothing, which is why CreateBelXmlDocument checks DataManager before writing schedules.
   ''' </summary>
   Public Property ValveSizerForm As frmValveSizer
   Public Property DataManager As ScheduleDataManager

#End Region

#End Region

#Region "WebProject Database Functions"


   ''' <summary>
   ''' Inserts a Projects row for the logged-in account and returns it reloaded through
   ''' GetWebProject, so the returned object carries the new ProjectId. With no account logged in
   ''' (account number 0) it returns Nothing and sets strError without touching the database.
   ''' </summary>
   Public Shared Function CreateNewWebProject(ByVal strProjectName As String, ByVal strProjectRef As String, ByVal strCreatedBy As String, ByRef strError As String) As DalvirixProject

      Dim sql As String = String.Empty
      Dim projectId As Integer

      If DalvirixGlobals.Current.UserAcctNumber = 0 Then
         strError = "You are not logged in."
         Return Nothing
      End If

      ' The INSERT and SELECT @@IDENTITY run as one batch, so the scalar result is the identity
      ' value that this insert generated.
      sql = "INSERT INTO Projects (" & _
                         "UserAccountNumber," & _
                         "ProjectName, " & _
                         "ProjectReference," & _
                         "CreatedBy, " & _
                         "CreatedDate" & _
                      ") VALUES (" & _
                         Types.SwString.StrSqlParam(DalvirixGlobals.Current.UserAcctNumber) & _
                         Types.SwString.StrSqlParam(strProjectName) & _
                         Types.SwString.StrSqlParam(strProjectRef) & _
                         Types.SwString.StrSqlParam(strCreatedBy) & _
                         Types.SwString.StrSqlParam(Now, False, True) & _
                      "); SELECT @@IDENTITY"

      projectId = DalvirixGlobals.Current.DalvirixUsersConnection.ExecuteScalarInteger(sql, strError)

      ' Load the project, including ProjectId
      Return GetWebProject(projectId, strError)

   End Function

   ''' <summary>
   ''' Deletes a project only when it belongs to the logged-in account; an id owned by another
   ''' account matches no row. Returns the connection's error text, empty on success.
   ''' </summary>
   Public Shared Function DeleteWebProject(ByVal intProjectId As Integer) As String

      Dim sql As String
      Dim strError As String

      sql = "DELETE FROM Projects WHERE ProjectId = " & intProjectId & _
            " AND UserAccountNumber = " & DalvirixGlobals.Current.UserAcctNumber

      strError = String.Empty
      DalvirixGlobals.Current.DalvirixUsersConnection.ExecuteNonQuery(sql, strError)

      Return strError

   End Function

   ''' <summary>
   ''' Loads one project by id, restricted to the logged-in account, and builds it through the
   ''' DataRow constructor. Nothing plus a non-empty strError means failure.
   ''' </summary>
   Public Shared Function GetWebProject(ByVal intProjectId As Integer, ByRef strError As String) As DalvirixProject

      Dim sql As String = "SELECT * FROM Projects WHERE ProjectId = " & intProjectId & _
                          " AND UserAccountNumber = " & DalvirixGlobals.Current.UserAcctNumber
      Dim dr As DataRow

      dr = DalvirixGlobals.Current.DalvirixUsersConnection.ExecuteDataRow(sql, "Project", strError)

      ' Success is judged only by strError, so whatever row ExecuteDataRow returned is used when
      ' no error text comes back.
      If strError = String.Empty Then
         Return New DalvirixProject(dr)
      Else
         Return Nothing
      End If

   End Function

   ''' <summary>
   ''' Update the project details, not the schedule data
   ''' </summary>
   Public Shared Function UpdateWebProjectHeader(ByVal intProjectId As Integer, _
                                                 ByVal strProjectReference As String, _
                                                 ByVal strProjectName As String,
                                                 ByVal strCreatedBy As String) As String

      Dim sql As String = String.Empty
      Dim strError As String = String.Empty

      ' Without a logged-in account or a current project id the function returns a message and
      ' sends no SQL. The Schedules column is left as it is.
      If DalvirixGlobals.Current.UserAcctNumber = 0 Then
         Return "You are not logged in."
      End If
      If intProjectId = 0 Then
         Return "There is no current project."
      End If
      ' The WHERE clause filters by both ProjectId and account number, so an id from another
      ' account updates nothing; SavedDate is stamped with the current time on every header save.
      sql = "UPDATE Projects SET " & _
            "ProjectReference = " & Types.SwString.StrSqlParam(strProjectReference) & _
            "ProjectName = " & Types.SwString.StrSqlParam(strProjectName) & _
            "CreatedBy = " & Types.SwString.StrSqlParam(strCreatedBy) & _
            "SavedDate = " & Types.SwString.StrSqlParam(Now, False, True) & _
            " WHERE ProjectId = " & intProjectId.ToString & _
            " AND UserAccountNumber = " & DalvirixGlobals.Current.UserAcctNumber
      DalvirixGlobals.Current.DalvirixUsersConnection.ExecuteNonQuery(sql, strError)

      Return strError

   End Function

   ''' <summary>
   ''' Replaces the whole Schedules JSON for a project, so callers pass the complete array, as
   ''' UploadWinProjectToWeb does after building it with ConvertScheduleTable. Same guards and
   ''' account filter as UpdateWebProjectHeader.
   ''' </summary>
   Public Shared Function UpdateWebProjectSchedules(ByVal intProjectId As Integer, ByVal strSchedules As String) As String

      Dim sql As String = String.Empty
      Dim strError As String = String.Empty

      If DalvirixGlobals.Current.UserAcctNumber = 0 Then
         Return "You are not logged in."
      End If
      If intProjectId = 0 Then
         Return "There is no current project."
      End If
      sql = "UPDATE Projects SET " & _
            "Schedules = " & Types.SwString.StrSqlParam(strSchedules) & _
            "SavedDate = " & Types.SwString.StrSqlParam(Now, False, True) & _
            " WHERE ProjectId = " & intProjectId.ToString & _
            " AND UserAccountNumber = " & DalvirixGlobals.Current.UserAcctNumber
      DalvirixGlobals.Current.DalvirixUsersConnection.ExecuteNonQuery(sql, strError)

      Return strError

   End Function


   ''' <summary>
   ''' Get a list of all projects for the logged-in user account
   ''' </summary>
   ''' <param name="strSearchText"></param>
   ''' <param name="strError"></param>
   ''' <returns></returns>
   Public Shared Function GetWebProjects(ByVal strSearchText As String, ByRef strError As String) As DataTable

      Dim sql As String

      ' With empty search text this returns every project of the logged-in account.
      sql = "SELECT * FROM Projects WHERE UserAccountNumber = " & DalvirixGlobals.Current.UserAcctNumber
      If strSearchText <> String.Empty Then
         ' The text is wrapped in % on both sides before StrSql turns it into a literal, so it
         ' matches anywhere in a field; e.g. search text 12 becomes the pattern %12% and matches a
         ' reference such as A-123.
         strSearchText = Types.SwString.StrSql("%" & strSearchText & "%")
         ' wildcard search
         strSearchText = String.Format("(ProjectId LIKE {0} OR ProjectName LIKE {0} OR ProjectReference LIKE {0} OR CreatedBy LIKE {0})", strSearchText)
         ' The OR group is in parentheses so the account filter still applies to every
         ' alternative.
         sql &= " AND " & strSearchText
      End If
      Return DalvirixGlobals.Current.DalvirixUsersConnection.ExecuteDataTable(sql, "Projects", strError)

   End Function

#End Region


   ''' <summary>
   ''' Return a DataTable of schedule records from properties of this project
   ''' </summary>
   Public Function GetScheduleDataTable(ByVal intScheduleTableName As ScheduleTableName) As DataTable

      Dim obj As Object
      Dim jsArrayProjects As Newtonsoft.Json.Linq.JArray
      Dim jsArrayRows As Newtonsoft.Json.Linq.JArray
      Dim jsObjProjectRows As Newtonsoft.Json.Linq.JObject = Nothing
      Dim jsObjProjectRow As Newtonsoft.Json.Linq.JObject
      Dim jsStr As String
      Dim dr As DataRow
      Dim jsObjRow As Newtonsoft.Json.Linq.JObject
      Dim dt As DataTable
      Dim col As DataColumn

      ' The result is cast to JArray, so ScheduleData is expected to hold a JSON array whose
      ' elements each have Name and Rows.
      jsArrayProjects = JsonConvert.DeserializeObject(ScheduleData)

      ' Find the JObject for this schedule
      For Each obj In jsArrayProjects
         jsObjProjectRow = obj
         ' Schedules are matched by Name against the enum name, e.g. ScheduleTableName.Water
         ' matches Name 'Water'; only the first match is used.
         If jsObjProjectRow("Name").ToString = intScheduleTableName.ToString Then
            ' Found this schedule
            jsObjProjectRows = jsObjProjectRow
            Exit For
         End If
      Next

      ' A schedule missing from the JSON gives an empty table with no columns, so callers see zero
      ' rows rather than an error; projects created by UploadWinProjectToWeb carry only Water,
      ' Steam and PressureIndependent.
      If jsObjProjectRows Is Nothing Then
         Return New DataTable
      End If

      ' Create the table
      dt = New DataTable
      jsArrayRows = jsObjProjectRows("Rows")
      ' Column names come only from the first row's keys, so every row is taken to share that key
      ' set; an empty Rows array gives a table with no columns and no rows.
      If jsArrayRows.Count > 0 Then
         ' use the first row to create the columns
         For Each jsStr In CType(jsArrayRows(0), IDictionary(Of String, Newtonsoft.Json.Linq.JToken)).Keys
            ' Columns are added with the default String type, so values are stored as text.
            dt.Columns.Add(jsStr)
         Next
      End If

      ' Add the data rows
      For Each jsObjRow In jsArrayRows
         dr = dt.NewRow
         For Each col In dt.Columns
            ' Each value is looked up under the column names taken from the first row.
            dr(col.ColumnName) = jsObjRow(col.ColumnName)
         Next
         dt.Rows.Add(dr)
      Next

      Return dt

   End Function



   ''' <summary>
   ''' Produce XML .BEL format without column header information
   ''' </summary>
   Public Function CreateBelXmlDocument() As XmlDocument

      Dim xmlDoc As XmlDocument
      Dim rootElement As XmlElement
      Dim propertiesElement As XmlElement

      ' Builds the BEL layout that the XmlDocument constructor reads back. It has a DalvirixPsFile
      ' root stamped with the application version, a Properties child with name, reference, author
      ' and the two discount multipliers, and, when DataManager is set, the schedules it writes.
      xmlDoc = New XmlDocument
      rootElement = xmlDoc.CreateElement("DalvirixPsFile")
      xmlDoc.AppendChild(rootElement)
      Aldenor.Xml.SwXml.SetAttributeValue(rootElement, "version", DalvirixGlobals.Current.VersionNumber)

      ' Properties
      propertiesElement = Aldenor.Xml.SwXml.CreateChildElementNode(rootElement, "Properties")
      Aldenor.Xml.SwXml.SetChildNodeText(propertiesElement, "ProjectName", ProjectName, True)
      Aldenor.Xml.SwXml.SetChildNodeText(propertiesElement, "ProjectReference", ProjectReference, True)
      Aldenor.Xml.SwXml.SetChildNodeText(propertiesElement, "CreatedBy", ProjectCreatedBy, True)
      ' The multipliers come from DalvirixGlobals, not from this project, so the file records the
      ' settings in effect when it is produced.
      Aldenor.Xml.SwXml.SetChildNodeText(propertiesElement, "WaterDiscountMultiplier", DalvirixGlobals.Current.WaterDiscountMultiplier.ToString, True)
      Aldenor.Xml.SwXml.SetChildNodeText(propertiesElement, "AirDiscountMultiplier", DalvirixGlobals.Current.AirDiscountMultiplier.ToString, True)

      ' Schedules
      If DataManager IsNot Nothing Then
         ' DataManager is Nothing for projects built from a database row or XML, so those get no
         ' schedules here; GenerateBelXmlForWeb adds them from the JSON instead.
         DataManager.SaveSchedulesToXml(rootElement)
      End If

      Return xmlDoc

   End Function

   ''' <summary>
   ''' Create an XmlDocument (BEL file) from the current web project (which is a JSON string)
   ''' </summary>
   Public Function GenerateBelXmlForWeb() As XmlDocument

      Dim xmlDoc As XmlDocument
      Dim xmlRootNode As XmlElement
      Dim xmlSchedulesNode As XmlElement
      Dim jsArrayProjects As Newtonsoft.Json.Linq.JArray
      Dim jsObjProjectRow As Newtonsoft.Json.Linq.JObject
      Dim jsObjScheduleRow As Newtonsoft.Json.Linq.JObject
      Dim jsArrayRows As Newtonsoft.Json.Linq.JArray
      Dim xmlSchedule As XmlElement
      Dim xmlScheduleRows As XmlElement
      Dim xmlScheduleRow As XmlElement
      Dim propertyName As String

      ' Starts from the header-only document; for a project built from a database row DataManager
      ' is Nothing, so the Schedules element added below is the only one.
      xmlDoc = CreateBelXmlDocument()
      ' The XPath finds the root element that CreateBelXmlDocument just created.
      xmlRootNode = CType(xmlDoc.SelectSingleNode("//DalvirixPsFile"), XmlElement)

      ' Add the Schedules element
      xmlSchedulesNode = Aldenor.Xml.SwXml.CreateChildElementNode(xmlRootNode, "Schedules")

      ' Add each Schedule element
      jsArrayProjects = JsonConvert.DeserializeObject(ScheduleData)

      ' Produces Schedules/Schedule[@name]/ScheduleRows/ScheduleRow for each schedule in stored
      ' JSON order, with one child element per row property, named after its JSON key.
      For Each jsObjProjectRow In jsArrayProjects

         xmlSchedule = Aldenor.Xml.SwXml.CreateChildElementNode(xmlSchedulesNode, "Schedule")
         Aldenor.Xml.SwXml.SetAttributeValue(xmlSchedule, "name", jsObjProjectRow("Name").ToString)
         xmlScheduleRows = Aldenor.Xml.SwXml.CreateChildElementNode(xmlSchedule, "ScheduleRows")

         jsArrayRows = jsObjProjectRow("Rows")

         For Each jsObjScheduleRow In jsArrayRows
            xmlScheduleRow = Aldenor.Xml.SwXml.CreateChildElementNode(xmlScheduleRows, "ScheduleRow")

            For Each propertyName In CType(jsObjScheduleRow, IDictionary(Of String, Newtonsoft.Json.Linq.JToken)).Keys
               ' Empty values are left out, so e.g. a row {Tag: 'V1', Notes: ''} yields only a Tag
               ' element.
               If jsObjScheduleRow(propertyName).ToString <> String.Empty Then
                  ' skip nested objects
                  If Not TypeOf jsObjScheduleRow(propertyName) Is Newtonsoft.Json.Linq.JObject Then
                     ' Nested objects are excluded above because ToString on a JObject returns its
                     ' JSON text, which is never empty and would otherwise be written as element
                     ' text.
                     Aldenor.Xml.SwXml.SetChildNodeText(xmlScheduleRow, propertyName, jsObjScheduleRow(propertyName).ToString)
                  End If
               End If
            Next
         Next
      Next

      Return xmlDoc

   End Function


#Region "Upload a BEL file to the Web"


   ''' <summary>
   ''' Create a project row in the db, and JSON data for the schedules
   ''' </summary>
   Public Shared Function UploadWinProjectToWeb(ByVal xmlDoc As XmlDocument) As String

      Dim strError As String = String.Empty
      Dim winProject As DalvirixProject
      Dim webProject As DalvirixProject
      Dim scheduleManager As ScheduleDataManager
      Dim scheduleTable As ValveTable
      Dim strData As String
      Dim strb As StringBuilder

      ' Only the Properties header is taken from the document here; the schedules are parsed from
      ' the same document below.
      winProject = New DalvirixProject(xmlDoc)
      scheduleManager = New ScheduleDataManager

      ' Create the valve table
      scheduleTable = New ValveTable(strError)
      ' LoadSchedulesFromXml needs this valve table, and any error ends the upload before anything
      ' is written to the database.
      If strError <> String.Empty Then
         Return strError
      End If
      ' Load schedules
      strError = scheduleManager.LoadSchedulesFromXml(scheduleTable, xmlDoc, DalvirixGlobals.Current.Region)
      ' Schedules are loaded for the region set in globals, not one read from the file.
      If strError <> String.Empty Then
         Return strError
      End If


      ' The JSON array text is built by hand. ConvertScheduleTable writes a leading comma for
      ' every table except Water, so Water must stay first. DamperActuator and Retrofit schedules
      ' are not included.
      strb = New StringBuilder
      strb.Append("[")

      ConvertScheduleTable(strb, "Water", ValveApplicationMode.Water, scheduleManager.WaterSchedule)
      ConvertScheduleTable(strb, "Steam", ValveApplicationMode.Steam, scheduleManager.SteamSchedule)
      ConvertScheduleTable(strb, "PressureIndependent", ValveApplicationMode.PressureIndependent, scheduleManager.PressureIndependentSchedule)

      strb.Append("]")
      strData = strb.ToString

      ' Create a webproject
      webProject = CreateNewWebProject(winProject.ProjectName, winProject.ProjectReference, winProject.ProjectCreatedBy, strError)
      ' The project row is created before the schedules are stored because
      ' UpdateWebProjectSchedules needs the new ProjectId; on a creation error the method returns
      ' before webProject is used.
      If strError <> String.Empty Then
         Return strError
      End If

      ' If this update returns an error, the project row created above stays with no schedules,
      ' and that error text is returned.
      strError = UpdateWebProjectSchedules(webProject.ProjectId, strData)

      Return strError

   End Function

   ''' <summary>
   ''' Appends one schedule object, e.g. {Name: 'Water', Rows: [{Tag: 'V1',Size: '15'}]}, to the
   ''' array being built. The text uses unquoted property names and single-quoted strings, which
   ''' Json.NET's parser accepts, and every cell becomes a string value whatever its column type.
   ''' </summary>
   Private Shared Sub ConvertScheduleTable(strBuilder As System.Text.StringBuilder, strTableName As String, intApplication As ValveApplicationMode, dt As DataTable)

      Dim dr As DataRow
      Dim col As DataColumn
      Dim rowCount As Integer
      Dim colCount As Integer

      ' Every table but Water is preceded by a separating comma, which relies on the Water-first
      ' call order in UploadWinProjectToWeb.
      If Not intApplication = ValveApplicationMode.Water Then
         strBuilder.Append(",")
      End If
      strBuilder.Append("{Name: '" & strTableName & "', ")
      strBuilder.Append("Rows: [")

      rowCount = 0
      For Each dr In dt.Rows
         ' rowCount, and colCount below, only decide whether a separating comma is needed, so
         ' neither list ends with a trailing comma.
         If rowCount > 0 Then
            strBuilder.Append(",")
         End If
         strBuilder.Append("{")
         colCount = 0
         For Each col In dt.Columns
            If colCount > 0 Then
               strBuilder.Append(",")
            End If
            ' Backslashes are doubled before quotes are escaped, so the backslash added for a
            ' quote is not doubled again; e.g. the value 3'\4 becomes 3'\\4 and then 3\'\\4.
            strBuilder.Append(col.ColumnName & ": '" & dr(col.ColumnName).ToString.Replace("\", "\\").Replace("'", "\'") & "'")
            colCount += 1
         Next
         strBuilder.Append("}")

         rowCount += 1
      Next

      strBuilder.Append("]}")

   End Sub

#End Region

#Region "Schedule Column Headers for Reports"


   ''' <summary>
   ''' Returns the columns a report prints for one schedule. Windows mode asks the form's schedule
   ''' control and ignores intColumnSet. Web mode takes the named column set from
   ''' ScheduleDataManager, or, for Custom, keeps the manager's headers whose ColumnId is in the
   ''' account's saved custom list.
   ''' </summary>
   Public Function GetVisibleScheduleColumnHeaders(ByVal intApplication As ScheduleTableName, Optional ByVal intColumnSet As ScheduleColumnSets = ScheduleColumnSets.None) As ScheduleColumnHeaderList

      Dim scheduleManager As ScheduleDataManager
      Dim customColumns() As String
      Dim scheduleHeaderList As ScheduleColumnHeaderList
      Dim col As ScheduleColumnHeader

      If DalvirixGlobals.Current.Locale = DalvirixGlobals.ApplicationLocale.Windows Then
         Return ValveSizerForm.uctDalvirixSchedule.GetVisibleScheduleColumnHeaders(intApplication)
      End If

      scheduleManager = New ScheduleDataManager
      If intColumnSet <> ScheduleColumnSets.Custom Then
         Return scheduleManager.GetColumns(intApplication, intColumnSet)
      End If

      ' Custom column set
      customColumns = DalvirixWebUsers.GetCustomColumns(intApplication)
      scheduleHeaderList = New ScheduleColumnHeaderList
      ' The result follows the manager's column order, not the order of the saved list, and saved
      ' ids that match no header are ignored.
      For Each col In scheduleManager.ColumnHeaders
         If Array.IndexOf(customColumns, col.ColumnId) > -1 Then
            scheduleHeaderList.Add(col)
         End If
      Next

      Return scheduleHeaderList

   End Function


#End Region

#Region "Schedule Data Rows for Reports"

   ''' <summary>
   ''' Get a list of DataRows for a schedule from the project data
   ''' </summary>
   Public Function GetDataRows(ByVal intScheduleTableName As ScheduleTableName) As List(Of DataRow)

      Dim dt As DataTable
      Dim dr As DataRow
      Dim listRows As List(Of DataRow)

      ' Windows mode reads rows from the form's schedule control; web mode parses ScheduleData
      ' again on every call, so code that calls this once per page repeats the parse.
      If DalvirixGlobals.Current.Locale = DalvirixGlobals.ApplicationLocale.Windows Then
         Return ValveSizerForm.uctDalvirixSchedule.GetDataRows(intScheduleTableName)
      End If

      dt = GetScheduleDataTable(intScheduleTableName)
      listRows = New List(Of DataRow)
      For Each dr In dt.Rows
         listRows.Add(dr)
      Next
      Return listRows

   End Function

#End Region

#Region "Create HTML Report"


   ''' <summary>
   ''' Generate the entire report as HTML to be printed
   ''' </summary>
   Public Function GenerateHtmlReport(ByRef strError As String, Optional ByVal intColumnSet As ScheduleColumnSets = ScheduleColumnSets.Technical) As String

      Dim listPages As List(Of HtmlReportPage)
      Dim html As StringBuilder
      Dim pg As HtmlReportPage
      Dim strPage As String

      ' Schedules are paginated in this fixed order, and page numbers run across all of them, so
      ' the customer block and the shorter first page apply only to the report's very first page.
      listPages = New List(Of HtmlReportPage)
      AddReportPages(listPages, ValveApplicationMode.Water, ScheduleTableName.Water, intColumnSet)
      AddReportPages(listPages, ValveApplicationMode.Steam, ScheduleTableName.Steam, intColumnSet)
      AddReportPages(listPages, ValveApplicationMode.PressureIndependent, ScheduleTableName.PressureIndependent, intColumnSet)

      ' Actuator and Retrofit tables have no application
      AddReportPages(listPages, ValveApplicationMode.Unknown, ScheduleTableName.DamperActuator, intColumnSet)
      AddReportPages(listPages, ValveApplicationMode.Unknown, ScheduleTableName.Retrofit, intColumnSet)

      html = New StringBuilder

      ' Each page gets the final page count for its page x/y header, so all pagination finishes
      ' before any HTML is produced.
      For Each pg In listPages
         html.Append(GenerateHtmlReportPage(pg, listPages.Count, strError))
      Next

      ' append to template, only for windows
      If DalvirixGlobals.Current.Locale = DalvirixGlobals.ApplicationLocale.Windows Then
         ' Windows output is a complete page: the Print Layout 1.htm template from the resources
         ' folder with its {Body} placeholder replaced. Web output is the bare page markup.
         strPage = Aldenor.IO.SwFile.FileReadAll(DalvirixGlobals.Current.ResourcesFolder(True) & "Print Layout 1.htm", strError)
         ' An empty template counts as a load failure, and the file read's error text is prefixed
         ' with an explanation.
         If strPage = String.Empty Then
            strError = "Unable to load report template: " & strError
            Return String.Empty
         End If
         strPage = strPage.Replace("{Body}", html.ToString)
         Return strPage
      Else
         Return html.ToString
      End If

   End Function

   ''' <summary>
   ''' Each page holds a range of valves from a certain schedule
   ''' </summary>
   Private Sub AddReportPages(ByVal listPages As List(Of HtmlReportPage), _
                              ByVal intApplication As ValveApplicationMode, _
                              ByVal intScheduleTableName As ScheduleTableName, _
                              ByVal intColumnSet As ScheduleColumnSets)

      Dim dt As DataTable
      Dim i As Integer
      Dim intLastRow As Integer
      Dim pg As HtmlReportPage
      Dim cols As ScheduleColumnHeaderList

      ' Windows mode reads from DataManager and web mode from the JSON; a schedule with no rows
      ' adds no pages.
      If DalvirixGlobals.Current.Locale = DalvirixGlobals.ApplicationLocale.Windows Then
         dt = DataManager.GetDataTable(intScheduleTableName)
      Else
         dt = GetScheduleDataTable(intScheduleTableName)
      End If

      If dt.Rows.Count = 0 Then
         Return
      End If

      i = 0
      Do While i < dt.Rows.Count
         ' First page has fewer rows
         intLastRow = (Math.Min(i + Types.SwInteger.IIf(listPages.Count = 0, 12, 22), dt.Rows.Count) - 1)
         pg = New HtmlReportPage
         pg.Application = intApplication
         pg.ScheduleName = intScheduleTableName
         pg.FirstRow = i
         pg.LastRow = intLastRow
         pg.ColumnSet = intColumnSet
         listPages.Add(pg)
         ' Set after Add so PageNumber equals the page's 1-based position in the whole report.
         pg.PageNumber = listPages.Count
         i = intLastRow + 1
         ' Only a schedule's last page can get totals, and only when its visible columns include
         ' ExtendedPrice; the grand total is printed only after the PressureIndependent schedule.
         If i >= dt.Rows.Count Then
            ' last page
            cols = GetVisibleScheduleColumnHeaders(intScheduleTableName, intColumnSet)
            If Not cols.FindByDataPropertyName("ExtendedPrice") Is Nothing Then
               pg.DisplaySubTotal = True
               pg.DisplayGrandTotal = (intScheduleTableName = ScheduleTableName.PressureIndependent)
            End If
         End If
      Loop

   End Sub

   ''' <summary>
   ''' Lays out one printed page as a single-column table: logo, page header, customer information
   ''' on page 1 only, and this page's slice of the schedule. A paragraph with class pagebreakbefore
   ''' comes before every page after the first.
   ''' </summary>
   Private Function GenerateHtmlReportPage(ByVal pg As HtmlReportPage, intTotalPages As Integer, ByRef strError As String) As String

      Dim html As StringBuilder
      Dim strLogoSrc As String

      html = New StringBuilder

      If pg.PageNumber > 1 Then
         html.Append("<p class=""pagebreakbefore"">&nbsp;</p>")
      End If
      html.Append("<table width=""100%"">")

      ' Logo
      html.Append("<tr align=""right""><td style=""vertical-align:top"">")
      ' Windows reports load the logo from the local resources folder; web reports use a
      ' site-relative path.
      If DalvirixGlobals.Current.Locale = DalvirixGlobals.ApplicationLocale.Windows Then
         strLogoSrc = DalvirixGlobals.Current.ResourcesFolder(True) & "logo.png"
      Else
         strLogoSrc = "Resources/Images/logo.png"
      End If
      html.Append("<img src=""" & strLogoSrc & """ />")
      html.Append("</td></tr>")

      ' Page header
      html.Append("<tr><td align=""center"" style=""vertical-align:top"">")
      html.Append(GenerateHtmlPageHeader(pg.PageNumber, intTotalPages))
      html.Append("</td></tr>")

      ' blank
      html.Append("<tr><td class=""blankrow"" style=""vertical-align:top"">&nbsp;</td></tr>")

      ' Customer info
      If pg.PageNumber = 1 Then
         html.Append("<tr><td align=""center"" style=""vertical-align:top"">")
         html.Append(GenerateHtmlCustomerInformationTable)
         html.Append("</td></tr>")
      End If

      ' blank
      html.Append("<tr><td class=""blankrow"" style=""vertical-align:top"">&nbsp;</td></tr>")

      ' Schedule
      html.Append("<tr><td align=""center"" style=""vertical-align:top"">")
      html.Append(GenerateHtmlSchedule(pg))
      html.Append("</td></tr>")

      html.Append("</table>")

      Return html.ToString

   End Function

   ''' <summary>
   ''' Builds the bordered heading row. The project name, reference and date are HTML-encoded when
   ''' put in, while the translated labels are inserted as they are. The date uses the current
   ''' culture's short date format.
   ''' </summary>
   Private Function GenerateHtmlPageHeader(ByVal intPageNumber As Integer, intTotalPages As Integer) As String
      Dim strHtml As String

      strHtml = "<table border=""1"" class=""pageheading"" cellpadding=""5"" width=""95%"">" & _
                "     <tr>" & _
                "        <td><b>" & DalvirixTextTranslations.GetText("lblProjectReference") & ":</b>&nbsp;{ProjectReference}</td>" & _
                "        <td><b>" & DalvirixTextTranslations.GetText("lblProjectName") & ":</b>&nbsp;{ProjectName}</td>" & _
                "        <td><b>" & DalvirixTextTranslations.GetText("lblDate") & ":</b>&nbsp;{Date}</td>" & _
                "        <td align=""right""><b>" & DalvirixTextTranslations.GetText("lblPage") & " {Page}/{TotalPages}</b></td>" & _
                "    </tr></table>"

      strHtml = strHtml.Replace("{ProjectName}", Types.SwString.StrHtmlEncode(ProjectName))
      strHtml = strHtml.Replace("{ProjectReference}", Types.SwString.StrHtmlEncode(ProjectReference))
      strHtml = strHtml.Replace("{Date}", Types.SwString.StrHtmlEncode(Format(Now, "d")))
      strHtml = strHtml.Replace("{Page}", intPageNumber.ToString)
      strHtml = strHtml.Replace("{TotalPages}", intTotalPages.ToString)

      Return strHtml

   End Function

   ''' <summary>
   ''' Generate the customer fields in a grid/table
   ''' </summary>
   ''' <remarks></remarks>
   Private Function GenerateHtmlCustomerInformationTable() As String

      Dim arry(,,) As String
      Dim txt As String
      Dim fld As String
      Dim val As String
      Dim html As StringBuilder
      Dim columnCount As Integer

      ' Each entry is [row, pair, slot]: slot 0 is a translation key or literal label, slot 1 a
      ' customer field name, and two label/value pairs are printed per row.
      arry = GetCompanyHeaderFields()
      columnCount = 2

      html = New StringBuilder
      html.Append("<table class=""customerdata"" cellpadding=""2"" >")
      For j = 0 To arry.GetUpperBound(0)
         html.Append("<tr>")
         For i = 0 To (columnCount - 1)
            txt = DalvirixTextTranslations.GetText(arry(j, i, 0))
            ' A key with no translation prints as the key itself, and an empty key gives an empty
            ' label with no colon, which is how the extra address lines appear.
            If txt = String.Empty Then txt = arry(j, i, 0)
            fld = arry(j, i, 1)
            ' Slots never filled in the array are Nothing, and the field name becomes empty before
            ' the lookup.
            If fld Is Nothing Then fld = String.Empty
            If txt <> String.Empty Then
               txt &= ":"
            End If

            val = DalvirixGlobals.Current.CustomerInformationField(fld)
            val = Types.SwString.StrPadLeft(val, 60, " ")
            val = Types.SwString.StrHtmlEncode(val)

            html.Append("<td><b>" & txt & "</b></td>")
            ' underline the value
            html.Append("<td style=""border-bottom-width:1; border-bottom-style:solid; border-bottom-color:Black"">" & val & "</td>")

            ' A spacer cell separates the first label/value pair from the second; none follows the
            ' last pair.
            If i < (columnCount - 1) Then
               html.Append("<td>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</td>")
            End If
         Next
         html.Append("</tr>")
      Next
      html.Append("</table>")

      Return html.ToString

   End Function

   ''' <summary>
   ''' Renders the title, column headings and rows FirstRow to LastRow of one page, plus any totals
   ''' flagged on the page. Columns and rows are fetched again for every page.
   ''' </summary>
   Private Function GenerateHtmlSchedule(ByVal pg As HtmlReportPage) As String

      Dim printColumns As ScheduleColumnHeaderList
      Dim dataRows As List(Of DataRow)
      Dim col As ScheduleColumnHeader
      Dim strCellText As String
      Dim html As StringBuilder
      Dim cellAlignment As String
      Dim cellText As String
      Dim dr As DataRow
      Dim dblNumber As Double
      Dim strTitle As String
      Dim defaultStyle As String

      defaultStyle = "style=""border-collapse:collapse; border-style:solid; border-width:1; border-color:Black"""

      ' Only visible columns
      printColumns = GetVisibleScheduleColumnHeaders(pg.ScheduleName, pg.ColumnSet)
      ' The AccessoryMfgPartNumber column is dropped from the visible set in every report format.
      printColumns.RemoveByDataPropertyName("AccessoryMfgPartNumber")
      dataRows = GetDataRows(pg.ScheduleName)
      html = New StringBuilder

      ' The title key combines ValveApplicationMode with the page's application; DamperActuator
      ' and Retrofit pages carry Unknown, so both use that same title key.
      strTitle = DalvirixTextTranslations.GetText("ValveApplicationMode." & pg.Application.ToString)

      ' Needs to be a div so it repeats on each page
      html.Append("<p class=""scheduletitle"" align=""left"">" & strTitle & Types.SwString.IIf(pg.FirstRow > 0, " (Continued)", "") & "</p>")
      html.Append("<div><table class=""scheduledata"" cellpadding=""1"" " & defaultStyle & " >")

      ' Heading
      html.Append("<tr>")
      For Each col In printColumns
         strCellText = col.GetHeaderText
         strCellText = Types.SwString.StrHtmlEncode(strCellText)
         html.Append("<td align=""center"" " & defaultStyle & "><b>" & strCellText & "</b></td>")
      Next
      html.Append("</tr>")

      ' Schedule Data
      For j = pg.FirstRow To Math.Min(pg.LastRow, dataRows.Count - 1)

         ' The loop end is clamped to the last existing row, so a page range longer than the
         ' current data prints only the rows that exist.
         html.Append("<tr>")
         dr = dataRows(j)

         For Each col In printColumns

            cellAlignment = "center"
            cellText = String.Empty

            ' Get the cell text
            Select Case col.Datasource

               ' Prices use the culture's currency format with two decimals and are right-aligned;
               ' every other cell is centred.
               Case "ListPrice", _
                    "NetPrice", _
                    "ExtendedPrice"
                  dblNumber = Aldenor.Data.SwDataRow.GetDoubleValue(dr, col.Datasource)
                  cellText = Format(dblNumber, "C2")
                  cellAlignment = "right"

               Case "DifferentialPressure", _
                    "InletPressure", _
                    "OutletPressure"

                  dblNumber = Aldenor.Data.SwDataRow.GetDoubleValue(dr, col.Datasource)
                  ' Pressures and flows are converted for display before being formatted to two
                  ' decimals, and the flow conversion depends on the page's application.
                  dblNumber = DalvirixCalculations.ConvertPressureForDisplay(dblNumber)
                  cellText = dblNumber.ToString("F2")

               Case "Flow"
                  dblNumber = Aldenor.Data.SwDataRow.GetDoubleValue(dr, col.Datasource)
                  dblNumber = DalvirixCalculations.ConvertFlowForDisplay(dblNumber, pg.Application)
                  cellText = dblNumber.ToString("F2")

               Case "RowMfgPartNumber"
                  cellText = Aldenor.Data.SwDataRow.GetStringValue(dr, col.Datasource)
                  ' Values that start with these prompt texts print as blank cells; the SetupCode
                  ' and PCode case below does the same for the Select prefix.
                  If cellText.StartsWith("Configure ") Then
                     cellText = String.Empty
                  End If

               Case "SetupCode", _
                    "PCode"
                  cellText = Aldenor.Data.SwDataRow.GetStringValue(dr, col.Datasource)
                  If cellText.StartsWith("Select") Then
                     cellText = String.Empty
                  End If

               Case Else
                  cellText = Aldenor.Data.SwDataRow.GetStringValue(dr, col.Datasource)

            End Select

            ' Every cell is HTML-encoded, including the formatted numbers.
            cellText = Types.SwString.StrHtmlEncode(cellText, True, True)
            html.Append("<td align=""" & cellAlignment & """ " & defaultStyle & ">" & cellText & "</td>")

         Next

         html.Append("</tr>")
      Next

      html.Append("</table>")

      ' The subtotal sums ExtendedPrice over every row of the schedule, not just this page, and is
      ' flagged only on the schedule's last page. E.g. rows priced 10, 20 and 5 spread over two
      ' pages show 35.00 under the second page.
      If pg.DisplaySubTotal Then
         ' display total price
         Dim total As Double
         total = 0.0
         For Each dr In dataRows
            total += Aldenor.Data.SwDataRow.GetDoubleValue(dr, "ExtendedPrice")
         Next
         html.Append("<p style='text-align:right; margin-right:30px'><b>" & DalvirixTextTranslations.GetText("lblTotal") & ":</b> " & total.ToString("c2") & "</p>")
      End If

      ' The grand total reads all five schedules again and sums ExtendedPrice, including the
      ' DamperActuator and Retrofit schedules whose pages come later in the report.
      If pg.DisplayGrandTotal Then
         ' display the final total price
         Dim total As Double
         total = 0.0
         For Each tblName As ScheduleTableName In New ScheduleTableName() {ScheduleTableName.Water, ScheduleTableName.Steam, ScheduleTableName.PressureIndependent, ScheduleTableName.DamperActuator, ScheduleTableName.Retrofit}
            dataRows = GetDataRows(tblName)
            For Each dr In dataRows
               total += Aldenor.Data.SwDataRow.GetDoubleValue(dr, "ExtendedPrice")
            Next
         Next
         html.Append("<p style='text-align:right; margin-right:30px'><b>" & DalvirixTextTranslations.GetText("lblGrandTotal") & ":</b> " & total.ToString("c2") & "</p>")
      End If

      html.Append("</div>")

      strTitle = html.ToString

      Return html.ToString

   End Function

   ''' <summary>
   ''' Describes one printed page: schedule and application, the inclusive row range FirstRow to
   ''' LastRow, its 1-based number, and whether a subtotal and grand total print under it.
   ''' </summary>
   Private Class HtmlReportPage
      Public PageNumber As Integer
      Public Application As ValveApplicationMode
      Public ScheduleName As ScheduleTableName
      Public ColumnSet As ScheduleColumnSets
      Public FirstRow As Integer
      Public LastRow As Integer
      Public DisplaySubTotal As Boolean
      Public DisplayGrandTotal As Boolean
   End Class

#End Region

#Region "Create Comma-delimited-file (CSV) Report"

   ''' <summary>
   ''' Writes the customer header, then each schedule that has rows, in the same order as the HTML
   ''' report.
   ''' </summary>
   Public Function GenerateCsvReport(ByRef strError As String, Optional ByVal intColumnSet As ScheduleColumnSets = ScheduleColumnSets.None) As String

      Dim strCsv As StringBuilder

      strCsv = New StringBuilder

      GenerateCsvCompanyHeader(strCsv)
      ' Tables
      GenerateCsvReportAddSchedule(strCsv, ScheduleTableName.Water, intColumnSet)
      GenerateCsvReportAddSchedule(strCsv, ScheduleTableName.Steam, intColumnSet)
      GenerateCsvReportAddSchedule(strCsv, ScheduleTableName.PressureIndependent, intColumnSet)
      GenerateCsvReportAddSchedule(strCsv, ScheduleTableName.DamperActuator, intColumnSet)
      GenerateCsvReportAddSchedule(strCsv, ScheduleTableName.Retrofit, intColumnSet)

      Return strCsv.ToString

   End Function

   ''' <summary>
   ''' Writes one CSV line per header row. Each label/value pair is written as ',label,value,', so
   ''' two pairs give ',A:,x,,B:,y,' with empty columns at the start, between the pairs and at the
   ''' end.
   ''' </summary>
   Private Sub GenerateCsvCompanyHeader(ByVal strCsv As StringBuilder)

      Dim arry(,,) As String
      Dim txt As String
      Dim fld As String
      Dim val As String
      Dim columnCount As Integer

      arry = GetCompanyHeaderFields()
      columnCount = 2

      For j = 0 To arry.GetUpperBound(0)
         For i = 0 To (columnCount - 1)
            txt = DalvirixTextTranslations.GetText(arry(j, i, 0))
            If txt = String.Empty Then txt = arry(j, i, 0)
            fld = arry(j, i, 1)
            If fld Is Nothing Then fld = String.Empty
            If txt <> String.Empty Then
               txt &= ":"
            End If

            ' Unlike the HTML version, the value is written without padding.
            val = DalvirixGlobals.Current.CustomerInformationField(fld)

            strCsv.Append("," & Types.SwString.StrCsv(txt) & "," & Types.SwString.StrCsv(val) & ",")

         Next
         strCsv.AppendLine()
      Next

   End Sub

   ''' <summary>
   ''' Skips schedules with no rows entirely; otherwise two AppendLine calls leave blank lines
   ''' before the block. Because the company header is always written first, the first schedule is
   ''' separated from it as well.
   ''' </summary>
   Private Sub GenerateCsvReportAddSchedule(ByVal strCsv As StringBuilder, ByVal intScheduleTableName As ScheduleTableName, ByVal intColumnSet As ScheduleColumnSets)
      Dim strSchedule As String

      strSchedule = GenerateCsvReportSchedule(intScheduleTableName, intColumnSet)
      If strSchedule = String.Empty Then
         Return
      End If

      ' Add empty line between tables
      If strCsv.Length > 0 Then
         strCsv.AppendLine()
         strCsv.AppendLine()
      End If

      strCsv.Append(strSchedule)

   End Sub

   Private Function GenerateCsvReportSchedule(ByVal intScheduleTableName As ScheduleTableName, ByVal intColumnSet As ScheduleColumnSets) As String

      Dim printColumns As ScheduleColumnHeaderList
      Dim dataRows As List(Of DataRow)
      Dim csv As StringBuilder
      Dim col As ScheduleColumnHeader
      Dim dr As DataRow
      Dim strCellText As String
      Dim dblNumber As Double
      Dim strTitle As String
      Dim blnFirstRow As Boolean

      ' Only visible columns
      printColumns = GetVisibleScheduleColumnHeaders(intScheduleTableName, intColumnSet)
      ' don't need bulb part number on this report
      printColumns.RemoveByDataPropertyName("AccessoryMfgPartNumber")

      ' The title uses the table name as the ValveApplicationMode key, e.g.
      ' ValveApplicationMode.DamperActuator, and fills the Application column of every row.
      strTitle = DalvirixTextTranslations.GetText("ValveApplicationMode." & intScheduleTableName.ToString)
      dataRows = GetDataRows(intScheduleTableName)
      ' An empty schedule returns an empty string, which GenerateCsvReportAddSchedule treats as a
      ' signal to skip it.
      If dataRows.Count = 0 Then
         Return String.Empty
      End If

      csv = New StringBuilder
      csv.Append("Application")
      For Each col In printColumns
         csv.Append(",")
         csv.Append(Types.SwString.StrCsv(col.GetHeaderText))
      Next

      csv.AppendLine()

      For Each dr In dataRows

         blnFirstRow = True
         csv.Append(strTitle)

         For Each col In printColumns

            csv.Append(",")
            strCellText = String.Empty

            ' Get the cell text
            Select Case col.Datasource

               ' Pressures and flows fall through to Case Else and are written as stored, without
               ' the display conversion the HTML report applies; prices still use the two-decimal
               ' currency format.
               Case "ListPrice", _
                    "NetPrice", _
                    "ExtendedPrice"
                  dblNumber = Aldenor.Data.SwDataRow.GetDoubleValue(dr, col.Datasource)
                  strCellText = Format(dblNumber, "C2")

               Case "RowMfgPartNumber"
                  strCellText = Aldenor.Data.SwDataRow.GetStringValue(dr, col.Datasource)
                  If strCellText.StartsWith("Configure ") Then
                     strCellText = String.Empty
                  End If

               Case "SetupCode", _
                    "PCode"
                  strCellText = Aldenor.Data.SwDataRow.GetStringValue(dr, col.Datasource)
                  If strCellText.StartsWith("Select") Then
                     strCellText = String.Empty
                  End If

               Case Else
                  strCellText = Aldenor.Data.SwDataRow.GetStringValue(dr, col.Datasource)

            End Select

            csv.Append(Types.SwString.StrCsv(strCellText))

         Next

         csv.AppendLine()
      Next

      Return csv.ToString

   End Function

#End Region

#Region "Create Excel Workbook"


   ''' <summary>
   ''' Generate the entire report as excel workbook
   ''' </summary>
   Public Function GenerateExcelWorkbook(ByVal strSaveAsFileName As String) As String

      Dim xlBook As Microsoft.Office.Interop.Excel.Workbook
      Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet
      Dim xlApp As Microsoft.Office.Interop.Excel.Application = Nothing
      Dim intLastUsedRow As Integer
      Dim intSheetIndex As Integer

      Dim strError As String = String.Empty

      ' KillAllDeadInstances runs here before starting and again on every return path below.
      Aldenor.Office.SwExcel.Application.KillAllDeadInstances()

      ' NewWorkbook returns a worksheet, or Nothing with strError set; the workbook is reached
      ' through that sheet's parent.
      xlSheet = Aldenor.Office.SwExcel.Application.NewWorkbook(strError, xlApp)
      If xlSheet Is Nothing Then
         Return strError
      End If
      xlBook = Aldenor.Office.SwExcel.Worksheet.GetWorksheetParent(xlSheet)
      intSheetIndex = 1

      ' Company Header
      intLastUsedRow = 1
      ' The company header goes on sheet 1 and leaves intLastUsedRow one past its last row. E.g.
      ' the AM region's 11 header rows leave it at 12, so the first schedule's headings go on row
      ' 13 after one blank row.
      GenereateExcelCompanyHeader(xlSheet, intLastUsedRow)

      For Each iTable As ScheduleTableName In New ScheduleTableName() {ScheduleTableName.Water, ScheduleTableName.Steam, ScheduleTableName.PressureIndependent, ScheduleTableName.DamperActuator, ScheduleTableName.Retrofit}
         ' A schedule that writes rows moves on to the next sheet index and resets the start row
         ' to 0, so later sheets have headings on row 1. An empty schedule returns False with no
         ' error and the same sheet is reused, so the first schedule with rows lands under the
         ' company header. False with an error aborts the workbook.
         If GenerateExcelWorkbookSchedule(xlBook, intSheetIndex, intLastUsedRow, iTable, strError) Then
            intSheetIndex += 1
            intLastUsedRow = 0
         Else
            If strError <> String.Empty Then
               Aldenor.Office.SwExcel.Application.KillAllDeadInstances()
               Return strError
            End If
         End If
      Next

      ' No schedule wrote any rows, so a message is returned and nothing is saved.
      If intSheetIndex = 1 Then
         Aldenor.Office.SwExcel.Application.KillAllDeadInstances()
         Return "There are no valves in the schedules."
      End If

      ' Remove extra worksheets
      For i As Integer = xlBook.Worksheets.Count To intSheetIndex Step -1
         ' Deletes from the last worksheet down to the first unused index so deletions don't
         ' renumber sheets still to be removed. E.g. with 3 sheets and 2 schedules written,
         ' intSheetIndex is 3 and only sheet 3 is deleted.
         Aldenor.Office.SwExcel.Workbook.DeleteWorksheet(xlBook, i)
      Next i

      ' Save as
      strError = Aldenor.Office.SwExcel.Workbook.SaveAs(xlBook, strSaveAsFileName, True, Microsoft.Office.Interop.Excel.XlFileFormat.xlWorkbookNormal)
      ' The save uses the xlWorkbookNormal format, and a save error is returned after cleanup.
      If strError <> String.Empty Then
         Aldenor.Office.SwExcel.Application.KillAllDeadInstances()
         Return strError
      End If

      ' The saved workbook is shown by making its Excel application visible.
      xlBook.Application.Visible = True

      Aldenor.Office.SwExcel.Application.KillAllDeadInstances()

      Return strError

   End Function

   ''' <summary>
   ''' Fills one worksheet with a schedule: page header and setup, a heading row at intHeadingRow+1,
   ''' then one row per data row with the translated schedule name in column 1. Returns True when
   ''' rows were written, False with strError empty when the schedule has no rows, and False with
   ''' the exception message when an Excel call throws.
   ''' </summary>
   Private Function GenerateExcelWorkbookSchedule(ByVal xlBook As Microsoft.Office.Interop.Excel.Workbook, _
                                                  ByRef intSheetIndex As Integer, _
                                                  ByRef intHeadingRow As Integer, _
                                                  ByVal intScheduleTableName As ScheduleTableName, _
                                                  ByRef strError As String) As Boolean


      Dim printColumns As ScheduleColumnHeaderList
      Dim dataRows As List(Of DataRow)
      Dim col As ScheduleColumnHeader
      Dim strCellText As String
      Dim dr As DataRow
      Dim arryHeaders() As String
      Dim arryData() As String
      Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet
      Dim i As Integer
      Dim scheduleRow As ScheduleRow
      Dim intExcelRowCount As Integer
      Dim dblNumber As Double
      Dim blnNewSheet As Boolean
      Dim xlRange As Microsoft.Office.Interop.Excel.Range
      Dim objXlBordersIndexes As Microsoft.Office.Interop.Excel.XlBordersIndex()
      Dim objXlBordersIndex As Microsoft.Office.Interop.Excel.XlBordersIndex
      Dim sv As String

      Try

         ' Only visible columns
         printColumns = GetVisibleScheduleColumnHeaders(intScheduleTableName, ScheduleColumnSets.None)
         ' The None column set is used above, whatever set the other reports were given, and the
         ' accessory part number column is dropped as in the HTML and CSV reports.
         printColumns.RemoveByDataPropertyName("AccessoryMfgPartNumber")
         dataRows = GetDataRows(intScheduleTableName)

         If dataRows.Count = 0 Then
            ' No valves, don't do a workbook
            Return False
         End If

         blnNewSheet = False
         ' A new workbook can have fewer sheets than the schedules need, so a sheet is appended
         ' after the last one when the index runs past the count.
         If intSheetIndex > xlBook.Worksheets.Count Then
            xlBook.Worksheets.Add(After:=xlBook.Worksheets(xlBook.Worksheets.Count))
            blnNewSheet = True
         End If

         xlSheet = xlBook.Worksheets(intSheetIndex)

         ' Page header
         xlSheet.PageSetup.LeftHeader = DalvirixTextTranslations.GetText("lblProjectReference") & ":" & ProjectReference
         xlSheet.PageSetup.CenterHeader = DalvirixTextTranslations.GetText("lblProjectName") & ":" & ProjectName
         xlSheet.PageSetup.RightHeaderPicture.Filename = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\logo.png"
         ' &G places the header picture set above, and &D, &P and &N are Excel header codes for
         ' the date, page number and page count.
         xlSheet.PageSetup.RightHeader = "&G" & vbLf & "Date: &D" & vbLf & "Page &P/&N"

         ' Change top margin to fit image
         xlSheet.PageSetup.TopMargin = xlBook.Application.InchesToPoints(1.5)

         ' Worksheet name is application name
         sv = DalvirixTextTranslations.GetText("ValveApplicationMode." & intScheduleTableName.ToString)
         ' The same translated name is written into column 1 of every data row.
         Aldenor.Office.SwExcel.Worksheet.SetWorksheetName(xlSheet, sv)

         ' ReDim with upper bound Count gives Count+1 slots: slot 0 for the Application column and
         ' slots 1 to Count for the schedule columns.
         ReDim arryHeaders(printColumns.Count)
         arryHeaders(0) = "Application"
         For i = 0 To printColumns.Count - 1
            arryHeaders(i + 1) = printColumns.Item(i).GetHeaderText
         Next

         ' The heading row is one below the incoming value, and the new value is passed back to
         ' the caller through ByRef.
         intHeadingRow += 1
         Aldenor.Office.SwExcel.ManualReports.SetHeadings(xlSheet, intHeadingRow, 1, arryHeaders, True)

         intExcelRowCount = intHeadingRow + 1

         ' arryData is reused for every row, and each slot is overwritten on each pass, so no
         ' value carries over from the previous row.
         ReDim arryData(printColumns.Count)

         For Each dr In dataRows

            arryData(0) = sv
            ' ScheduleRow supplies IsAccessory, which leaves pressure and flow cells blank for
            ' accessory rows.
            scheduleRow = New ScheduleRow(dr)

            For intColumnNumber As Integer = 0 To printColumns.Count - 1

               col = printColumns.Item(intColumnNumber)
               strCellText = String.Empty

               ' Get the cell text
               Select Case col.Datasource

                  Case "DifferentialPressure", _
                       "InletPressure", _
                       "OutletPressure"
                     If Not scheduleRow.IsAccessory Then
                        dblNumber = DalvirixCalculations.ConvertPressureForDisplay(Aldenor.Data.SwDataRow.GetDoubleValue(dr, col.Datasource))
                        strCellText = dblNumber.ToString("F2")
                     End If

                  Case "Flow"
                     ' Don't write flows for water accessories (Flow is Kvs)
                     If Not scheduleRow.IsAccessory Then
                        Dim dt As DataTable
                        dt = dr.Table
                        ' Only rows whose DataTable is named Water get the flow conversion; rows
                        ' from other tables keep the stored flow text.
                        If Not dt.TableName = "Water" Then
                           strCellText = Aldenor.Data.SwDataRow.GetStringValue(dr, col.Datasource)
                        Else
                           dblNumber = DalvirixCalculations.ConvertFlowForDisplay(Aldenor.Data.SwDataRow.GetDoubleValue(dr, col.Datasource), ValveApplicationMode.Water)
                           strCellText = dblNumber.ToString("F2")
                        End If
                     End If

                  Case "ListPrice", _
                       "NetPrice", _
                       "ExtendedPrice"
                     dblNumber = Aldenor.Data.SwDataRow.GetDoubleValue(dr, col.Datasource)
                     strCellText = Format(dblNumber, "C2")

                  Case "RowMfgPartNumber"
                     strCellText = Aldenor.Data.SwDataRow.GetStringValue(dr, col.Datasource)
                     If strCellText.StartsWith("Configure ") Then
                        strCellText = String.Empty
                     End If

                  ' PCodeDescription is also blanked on the Select prefix here, which the HTML and
                  ' CSV reports don't do.
                  Case "SetupCode", _
                       "PCode", _
                       "PCodeDescription"
                     strCellText = Aldenor.Data.SwDataRow.GetStringValue(dr, col.Datasource)
                     If strCellText.StartsWith("Select") Then
                        strCellText = String.Empty
                     End If

                  Case Else
                     strCellText = Aldenor.Data.SwDataRow.GetStringValue(dr, col.Datasource)
               End Select

               arryData(intColumnNumber + 1) = strCellText

            Next

            ' Writes the row starting at column 1, the Application column.
            Aldenor.Office.SwExcel.Cell.SetCellRowValues(xlSheet, intExcelRowCount, 1, arryData)
            intExcelRowCount += 1

         Next

         ' Page setup
         Aldenor.Office.SwExcel.ManualReports.SetPageSetup(xlSheet, Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape)
         xlSheet.PageSetup.PrintGridlines = False

         ' Autofit columns
         Aldenor.Office.SwExcel.Range.AutoFitColumns(xlSheet, 1, arryHeaders.Length, -1, False)

         ' The centred, bordered range runs from the heading row to the last written data row and
         ' across Count+1 columns, including Application.
         xlRange = Aldenor.Office.SwExcel.Range.GetRange(xlSheet, intHeadingRow, 1, intExcelRowCount - 1, printColumns.Count + 1)
         xlRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
         objXlBordersIndexes = New Microsoft.Office.Interop.Excel.XlBordersIndex() {Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom, _
                                                                                    Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft, _
                                                                                    Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight, _
                                                                                    Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop, _
                                                                                    Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal, _
                                                                                    Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical}
         For Each objXlBordersIndex In objXlBordersIndexes
            xlRange.Borders(objXlBordersIndex).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
         Next

         Return True

      Catch ex As Exception
         ' Any exception ends this sheet and passes its message back, and GenerateExcelWorkbook
         ' then stops and returns it.
         strError = ex.Message
         Return False
      End Try

   End Function

   ''' <summary>
   ''' Returns the customer header layout as [row, pair, slot]: pair 0 is the customer and pair 1
   ''' the partner, slot 0 a translation key or literal label, slot 1 a name for
   ''' CustomerInformationField. Ten fixed rows are followed by discount rows whose number depends
   ''' on the region.
   ''' </summary>
   Private Function GetCompanyHeaderFields() As String(,,)

      Dim fld(,,) As String
      Dim final(,,) As String
      Dim lastIndex As Integer
      Dim totalRows As Integer

      ' Upper bounds 9, 1, 1 give ten rows of two pairs with two slots each; empty label keys mark
      ' the extra address lines.
      ReDim fld(9, 1, 1)
      fld(0, 0, 0) = "lblCustomerCompany"
      fld(0, 0, 1) = "CustomerCompany"
      fld(0, 1, 0) = "grpDalvirixPartner"
      fld(0, 1, 1) = "DalvirixCompany"
      fld(1, 0, 0) = "lblCustomerContact"
      fld(1, 0, 1) = "CustomerContact"
      fld(1, 1, 0) = "lblDalvirixContact"
      fld(1, 1, 1) = "DalvirixContact"
      fld(2, 0, 0) = "lblCustomerAddress"
      fld(2, 0, 1) = "CustomerAddress1"
      fld(2, 1, 0) = "lblDalvirixAddress"
      fld(2, 1, 1) = "DalvirixAddress1"
      fld(3, 0, 0) = ""
      fld(3, 0, 1) = "CustomerAddress2"
      fld(3, 1, 0) = ""
      fld(3, 1, 1) = "DalvirixAddress2"
      fld(4, 0, 0) = ""
      fld(4, 0, 1) = "CustomerAddress3"
      fld(4, 1, 0) = ""
      fld(4, 1, 1) = "DalvirixAddress3"
      fld(5, 0, 0) = ""
      fld(5, 0, 1) = "CustomerAddress4"
      fld(5, 1, 0) = ""
      fld(5, 1, 1) = "DalvirixAddress4"
      fld(6, 0, 0) = "lblCustomerPhone"
      fld(6, 0, 1) = "CustomerPhone"
      fld(6, 1, 0) = "lblDalvirixPhone"
      fld(6, 1, 1) = "DalvirixPhone"
      fld(7, 0, 0) = "lblCustomerFax"
      fld(7, 0, 1) = "CustomerFax"
      fld(7, 1, 0) = "lblDalvirixFax"
      fld(7, 1, 1) = "DalvirixFax"
      fld(8, 0, 0) = "lblCustomerEmail"
      fld(8, 0, 1) = "CustomerEmail"
      fld(8, 1, 0) = "lblDalvirixEmail"
      fld(8, 1, 1) = "DalvirixEmail"
      fld(9, 0, 0) = "lblCustomerNumber"
      fld(9, 0, 1) = "CustomerNumber"
      fld(9, 1, 0) = ""
      fld(9, 1, 1) = ""

      lastIndex = fld.GetUpperBound(0)

      ' default
      totalRows = lastIndex
      If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
         totalRows += 1
      Else
         totalRows += 2
      End If
      ReDim final(totalRows, 2, 2)

      ' copy fields from fld to final
      For j As Integer = 0 To lastIndex
         For i As Integer = 0 To 1
            final(j, i, 0) = fld(j, i, 0)
            final(j, i, 1) = fld(j, i, 1)
         Next
      Next

      ' The discount rows fill only pair 0, so pair 1 stays Nothing and callers turn its field
      ' name into an empty string. The AM row uses the literal label Multiplier, which prints as
      ' is when it has no translation.
      If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
         final(lastIndex + 1, 0, 0) = "Multiplier"
         final(lastIndex + 1, 0, 1) = "DiscountWater"
      Else
         ' Asia Pacific
         final(lastIndex + 1, 0, 0) = "lblDiscountWater"
         final(lastIndex + 1, 0, 1) = "DiscountWater"
         final(lastIndex + 2, 0, 0) = "lblDiscountAir"
         final(lastIndex + 2, 0, 1) = "DiscountAir"
      End If

      Return final

   End Function

   ''' <summary>
   ''' Set the company header financial (top right) to the values in Globals
   ''' </summary>
   Private Sub GenereateExcelCompanyHeader(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet, ByRef intLastUsedRow As Integer)

      Dim arry(,,) As String
      Dim txt As String
      Dim fld As String
      Dim val As String
      Dim strbFin As StringBuilder
      Dim columnCount As Integer
      Dim lblColumn As Integer
      Dim valColumn As Integer
      Dim xlRange As Microsoft.Office.Interop.Excel.Range
      Dim outputRow As Integer

      ' Writes the same layout as the HTML customer table into cells: the pair 0 label in column 2
      ' with its value in column 3, the pair 1 label in column 6 with its value in column 7, one
      ' sheet row per header row starting at row 1.
      arry = GetCompanyHeaderFields()

      columnCount = 2

      strbFin = New StringBuilder

      lblColumn = 2
      valColumn = 6
      outputRow = 1

      ' Generate the fields
      For j = 0 To arry.GetUpperBound(0)

         For i = 0 To (columnCount - 1)

            Dim xlColumn As Integer = 0
            If i = 0 Then
               xlColumn = lblColumn
            Else
               xlColumn = valColumn
            End If

            txt = DalvirixTextTranslations.GetText(arry(j, i, 0))
            If txt = String.Empty Then txt = arry(j, i, 0)
            fld = arry(j, i, 1)
            If fld Is Nothing Then fld = String.Empty
            If txt <> String.Empty Then
               txt &= ":"
            End If

            val = DalvirixGlobals.Current.CustomerInformationField(fld)

            Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, outputRow, xlColumn, txt)
            xlRange = Aldenor.Office.SwExcel.Range.GetRange(xlSheet, outputRow, xlColumn, outputRow, xlColumn)
            ' Labels are bold, and labels and values both get a bottom border so the header reads
            ' as an underlined form.
            xlRange.Font.Bold = True
            xlRange.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous

            Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, outputRow, xlColumn + 1, val)

            xlRange = Aldenor.Office.SwExcel.Range.GetRange(xlSheet, outputRow, xlColumn + 1, outputRow, xlColumn + 1)
            xlRange.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous

         Next

         outputRow += 1

      Next

      ' Passed back as the row after the last header row; GenerateExcelWorkbookSchedule adds one
      ' more before writing headings.
      intLastUsedRow = outputRow

   End Sub

   Private Sub SetCompanyHeaderRow()

   End Sub

#End Region

End Class
