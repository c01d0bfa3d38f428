' Groups import warnings by field name and, inside each field, by offending value with a running
' count, then writes them out as a three-level message list.
Imports Aldenor.Types

Public Class ImportRecordsWarningCollection
  Inherits ImportRecordsWarningCollectionGeneratedBase

  Public Sub AddBadValueWarning(ByVal strFieldName As String, ByVal strBadValue As String)
    Dim bv As ImportRecordsBadValueWarning
    Dim fw As ImportRecordsWarning
    ' Stops in the debugger only when one is attached and the value ends in "Not in Catalog";
    ' strBadValue must not be Nothing, since EndsWith is called on it.
    If strBadValue.EndsWith("Not in Catalog") AndAlso System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
    fw = CType(Item(strFieldName), ImportRecordsWarning)
    If fw Is Nothing Then
      fw = New ImportRecordsWarning
      fw.FieldName = strFieldName
      Add(fw, strFieldName)
    End If
    ' Relies on the ImportRecordsWarning constructor having created BadValueWarnings; the value
    ' itself is the lookup key.
    bv = fw.BadValueWarnings.Item(strBadValue)
    If bv Is Nothing Then
      bv = New ImportRecordsBadValueWarning
      bv.BadValue = strBadValue
      fw.BadValueWarnings.Add(bv, strBadValue)
    End If
    ' Example: ("Color", "Blu") twice and ("Color", "Grn") once give one field with counts 2 and
    ' 1.
    bv.Count = bv.Count + 1
  End Sub

  Public Sub EmitWarningMessages(ByVal ml As SwMessageCollection)
    Dim fw As ImportRecordsWarning
    Dim bv As ImportRecordsBadValueWarning

    ' The heading is added even when no warnings were recorded; fields and values then follow in
    ' insertion order.
    ml.Add(New SwMessage("There were warnings when importing the records", SwMessageType.Warning, 0), SwMessageLevel.First)
    For Each fw In Me
      ml.Add(New SwMessage("Imported Field '" & fw.FieldName & "':", SwMessageType.Warning, 0), SwMessageLevel.Second)
      For Each bv In fw.BadValueWarnings
        ml.Add(New SwMessage("Invalid Property Value: '" & bv.BadValue & "' (" & bv.Count.ToString & " occurrences)", SwMessageType.Warning, 0), SwMessageLevel.Third)
      Next
    Next
  End Sub


End Class
