' Maps one drone task row to an object and back. LoadFromDatabase copies each column of a queried
' row into a new PmDroneTask and keeps a reference to the row, including the user name and company
' that come from the join. InsertIntoDatabase writes the same fields as a new row in a table the
' caller names, then reads the generated key back into TaskID. PmDroneTask adds a readable summary
' keyed on TaskName, which labels what the integer parameter slots mean for each task name it
' knows.
Imports Aldenor.Types
Imports Aldenor.Data

Imports Aldenor.Qt.PmToBeMoved.PmConstants


' This object is populated by a call to the database and is processed by the class corresponding to the DroneCycleType.
' Therefore, this object is independent from the cycle type.

Public Class PmDroneTaskGeneratedBase

 '----------------------------------------------------------------------------------------
 Public Overridable Property PrimaryKeyValue() As Integer
  Get
   ' PrimaryKeyValue is just another name for TaskID, so reading or writing either one reads or
   ' changes the same value.
   Return TaskID
  End Get
  Set(ByVal Value As Integer)
   TaskID = Value
  End Set
 End Property
 ''' <summary>
 ''' LoadFromDatabase sets this to the row the object came from; InsertIntoDatabase neither reads
 ''' nor updates it.
 ''' </summary>
 Public Overridable Property DataRow() As System.Data.DataRow

 '----------------------------------------------------------------------------------------
 Public Overridable Property TaskID() As Integer
 ''' <summary>
 ''' These three enums are filled from integer columns through implicit conversion, so a stored
 ''' number with no matching member still loads as that bare number.
 ''' </summary>
 Public Overridable Property TaskCycleType() As DroneCycleType
 Public Overridable Property TaskName() As DroneTaskNames
 Public Overridable Property TaskStatus() As DroneTaskStatus
 Public Overridable Property DatePosted() As Date
 Public Overridable Property DateAssigned() As Date
 Public Overridable Property DateCompleted() As Date

 ''' <summary>
 ''' The numbered slots have no fixed meaning of their own; the ToString summary shows which
 ''' integers each task uses, for example TaskParamInteger1 as the order number for CompleteOrder.
 ''' </summary>
 Public Overridable Property TaskParamInteger1() As Integer
 Public Overridable Property TaskParamInteger2() As Integer
 Public Overridable Property TaskParamInteger3() As Integer

 Public Overridable Property TaskParamString1() As String
 Public Overridable Property TaskParamString2() As String
 Public Overridable Property TaskParamString3() As String

 Public Overridable Property TaskParamDouble1() As Double
 Public Overridable Property TaskParamDouble2() As Double
 Public Overridable Property TaskParamDouble3() As Double

 Public Overridable Property TaskParamDate1() As Date

 ' These properties come from the USERS table, after the join.
 Public Overridable Property TaskUserFullName() As String
 Public Overridable Property TaskCompany() As String

 '----------------------------------------------------------------------------------------
 Public Shared Function LoadFromDatabase(ByVal dr As DataRow) As PmDroneTask
  ' A method on the base class builds the derived PmDroneTask, so every task loaded here carries
  ' the ToString summary.
  Dim obj As New PmDroneTask
  obj.TaskID = SwDataRow.GetIntegerValue(dr, "TaskID", 0, 0)
  obj.TaskCycleType = SwDataRow.GetIntegerValue(dr, "TaskCycleType", 0, 0)
  obj.TaskName = SwDataRow.GetIntegerValue(dr, "TaskName", 0, 0)
  obj.TaskStatus = SwDataRow.GetIntegerValue(dr, "TaskStatus", 0, 0)
  obj.DatePosted = SwDataRow.GetDateValue(dr, "DatePosted")
  obj.DateAssigned = SwDataRow.GetDateValue(dr, "DateAssigned")
  obj.DateCompleted = SwDataRow.GetDateValue(dr, "DateCompleted")
  obj.TaskParamInteger1 = SwDataRow.GetIntegerValue(dr, "TaskParamInteger1", 0, 0)
  obj.TaskParamInteger2 = SwDataRow.GetIntegerValue(dr, "TaskParamInteger2", 0, 0)
  obj.TaskParamInteger3 = SwDataRow.GetIntegerValue(dr, "TaskParamInteger3", 0, 0)
  obj.TaskParamString1 = SwDataRow.GetStringValue(dr, "TaskParamString1", "", "")
  obj.TaskParamString2 = SwDataRow.GetStringValue(dr, "TaskParamString2", "", "")
  obj.TaskParamString3 = SwDataRow.GetStringValue(dr, "TaskParamString3", "", "")
  obj.TaskParamDouble1 = SwDataRow.GetDoubleValue(dr, "TaskParamDouble1", 0.0, 0.0)
  obj.TaskParamDouble2 = SwDataRow.GetDoubleValue(dr, "TaskParamDouble2", 0.0, 0.0)
  obj.TaskParamDouble3 = SwDataRow.GetDoubleValue(dr, "TaskParamDouble3", 0.0, 0.0)
  obj.TaskParamDate1 = SwDataRow.GetDateValue(dr, "TaskParamDate1")

  obj.TaskUserFullName = SwDataRow.GetStringValue(dr, "TaskUserFullName", "", "")
  obj.TaskCompany = SwDataRow.GetStringValue(dr, "TaskCompany", "", "")

  obj.DataRow = dr
  Return obj
 End Function

 '----------------------------------------------------------------------------------------
 Public Function InsertIntoDatabase(ByVal swCmd As SwDbCommand, ByVal strTableName As String) As String
  ' Returns an empty string on success, or the message from the first query that failed; if the
  ' insert fails, the key is not read back.
  Dim strErrorMessage As String = String.Empty
  ' TaskID is left out so that the table generates the key. The column list and the value list
  ' each hold 18 entries in the same order, so a new field must go at the same position in both.
  Dim strSql As String = "INSERT INTO " & strTableName & _
   " ([TaskCycleType], [TaskName], [TaskStatus], [DatePosted], [DateAssigned], [DateCompleted], [TaskParamInteger1], [TaskParamInteger2], [TaskParamInteger3], [TaskParamString1], [TaskParamString2], [TaskParamString3], [TaskParamDouble1], [TaskParamDouble2], [TaskParamDouble3], [TaskParamDate1], [TaskUserFullName], [TaskCompany]) VALUES (" & _
   SwString.StrSqlParam(TaskCycleType, False) & _
   SwString.StrSqlParam(TaskName, False) & _
   SwString.StrSqlParam(TaskStatus, False) & _
   SwString.StrSqlParam(DatePosted, True, False) & _
   SwString.StrSqlParam(DateAssigned, True, False) & _
   SwString.StrSqlParam(DateCompleted, True, False) & _
   SwString.StrSqlParam(TaskParamInteger1, False) & _
   SwString.StrSqlParam(TaskParamInteger2, False) & _
   SwString.StrSqlParam(TaskParamInteger3, False) & _
   SwString.StrSqlParam(TaskParamString1, False) & _
   SwString.StrSqlParam(TaskParamString2, False) & _
   SwString.StrSqlParam(TaskParamString3, False) & _
   SwString.StrSqlParam(TaskParamDouble1, False) & _
   SwString.StrSqlParam(TaskParamDouble2, False) & _
   SwString.StrSqlParam(TaskParamDouble3, False) & _
   SwString.StrSqlParam(TaskParamDate1, True, False) & _
   SwString.StrSqlParam(TaskUserFullName, False) & _
   SwString.StrSqlParam(TaskCompany, True) & _
   ")"

  swCmd.ExecuteNonQuery(strSql, strErrorMessage)
  If strErrorMessage <> "" Then
   Return strErrorMessage
  End If

  Dim intPrimaryKey As Integer
  ' The new row's key is read back as the identity this connection's insert just created.
  strSql = "SELECT @@IDENTITY AS MaxID"

  intPrimaryKey = swCmd.ExecuteScalar(strSql, strErrorMessage)
  ' The scalar result is converted to Integer; a result of 0 or less leaves TaskID at whatever
  ' value it held before the call.
  If intPrimaryKey > 0 Then
   Me.TaskID = intPrimaryKey
  End If

  Return strErrorMessage
 End Function

End Class

'============================================================================================
Public Class PmDroneTask
 Inherits PmDroneTaskGeneratedBase

 ''' <summary>
 ''' Shadows hides the inherited ToString rather than overriding it, so only calls made through a
 ''' PmDroneTask-typed reference reach this version; calls through Object or the base type do not.
 ''' </summary>
 Public Shadows Function ToString() As String
  Dim sb As New Text.StringBuilder
  sb.Append("Task ID: " & Me.TaskID & " ")
  ' With an empty user name and company this still writes "[ @ ] ".
  sb.Append("[" & Me.TaskUserFullName & " @ " & Me.TaskCompany & "] ")
  ' With TaskName AnalyzeSourceFile, TaskParamInteger1 = 7 and TaskParamInteger2 = 42, this
  ' appends "102:Analyze Source File(FileNumber=7, OrderNumber=42); ".
  Select Case Me.TaskName
   Case DroneTaskNames.Unknown
    sb.Append("0: Unknown; ")
   Case DroneTaskNames.NewCustomerAccountAck
    sb.Append("101:New Customer Account Ack(CustAcctNumber=" & Me.TaskParamInteger1.ToString() & "); ")
   Case DroneTaskNames.AnalyzeSourceFile
    With Me
     sb.Append("102:Analyze Source File(FileNumber=" & .TaskParamInteger1.ToString() & ", OrderNumber=" & .TaskParamInteger2.ToString() & "); ")
    End With
   Case DroneTaskNames.CompleteOrder
    With Me
     sb.Append("103:Complete Order(OrderNumber=" & .TaskParamInteger1.ToString() & "); ")
    End With
   ' Any task name with no case here adds nothing after the bracketed user part.
   Case DroneTaskNames.ProcessSourceFile
    With Me
     ' Only the Process Source File summary shows TaskParamInteger3, labelled P3.
     sb.Append("201:Process Source File(FileNumber=" & .TaskParamInteger1.ToString() & ", OrderNumber=" & .TaskParamInteger2.ToString() & ", P3=" & .TaskParamInteger3.ToString() & "); ")
    End With
  End Select
  ' Every task entry ends in "; ", so the returned string ends with a trailing space.
  Return sb.ToString()
 End Function

End Class
