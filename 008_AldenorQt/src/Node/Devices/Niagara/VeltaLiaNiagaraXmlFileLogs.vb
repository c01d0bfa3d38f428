' Builds Niagara string-log nodes and reads log and notification data back out of station XML.
' LogParams carries node placement plus buffer, archive, collection, time-range and trigger
' settings. CreateStringLog creates the node and passes the settings to AddLogProperties, which
' writes only the elements whose settings are active. The lookup functions each walk a fixed chain
' of child elements and return Nothing at the first missing link.
Imports Aldenor.Types
Imports Aldenor.Xml

Namespace Node.Devices.Niagara
Partial Public Class VeltaLiaNiagaraXmlFile


#Region " Node Specialist Classes "

#Region " Actions "
#End Region

#Region " Logs "

  Partial Public Class Logs

#Region " Class Members "

    Public Class LogParams
      Inherits VeltaLiaNiagaraXmlFile.Node.NodeParams
      Public BufferSize As Integer
      Public ArchiveNearFull As Boolean = False
      Public ArchiveDaily As Boolean = False
      Public ArchivePolled As Boolean = False
      Public CollectionMode As LogCollectionMode = LogCollectionMode.None
      Public Interval As Integer = 15
      Public StopWhenFull As Boolean = False
      Public TimeRangeUse As Boolean = False
      Public TimeRangeStart As Date = Nothing
      Public TimeRangeEnd As Date = Nothing
      Public ExecuteOnTrigger As Boolean = False

      ''' <summary>
      ''' The second base argument is left empty and coreRuntime is passed through; CreateStringLog
      ''' assigns Class itself before creating the node.
      ''' </summary>
      Public Sub New(ByVal strNodeName As String, ByVal intX As Integer, ByVal intY As Integer, Optional ByVal strRelease As String = "")
        MyBase.New(strNodeName, String.Empty, intX, intY, "coreRuntime", strRelease)
      End Sub

      Public Function ArchiveAny() As Boolean
        ' True when at least one archive flag is set; AddLogProperties uses it to decide whether
        ' an archiveSetup element is written at all.
        ArchiveAny = ArchiveNearFull = True OrElse ArchiveDaily = True OrElse ArchivePolled = True
      End Function

      Public Sub SetArchiveSetup(ByVal boolArchiveNearFull As Boolean, ByVal boolArchiveDaily As Boolean, ByVal boolArchivePolled As Boolean)
        ArchiveNearFull = boolArchiveNearFull
        ArchiveDaily = boolArchiveDaily
        ArchivePolled = boolArchivePolled
      End Sub

      ' Copy log params from another logs
      Public Sub CopyLogParams(ByVal srcLogParams As LogParams)
        ' Only buffer size, archive flags, collection mode and interval are copied. StopWhenFull,
        ' the time range, ExecuteOnTrigger and the inherited node settings keep their current
        ' values.
        BufferSize = srcLogParams.BufferSize
        ArchiveNearFull = srcLogParams.ArchiveNearFull
        ArchiveDaily = srcLogParams.ArchiveDaily
        ArchivePolled = srcLogParams.ArchivePolled
        CollectionMode = srcLogParams.CollectionMode
        Interval = srcLogParams.Interval
      End Sub

    End Class

    ''' <summary>
    ''' Member names are lower case with underscores because AddLogProperties writes
    ''' CollectionMode.ToString directly, producing interval or change_of_value. None is never
    ''' written.
    ''' </summary>
    Public Enum LogCollectionMode
      None = 0
      interval
      change_of_value
    End Enum

#End Region

#Region " Methods "

    Public Shared Function CreateStringLog(ByVal xmlParent As Global.System.Xml.XmlElement, ByVal params As LogParams, ByRef xmlProperties As Global.System.Xml.XmlElement) As Global.System.Xml.XmlElement

      ' Overwrites any class already set on params, so the result is always a
      ' tridium.apps.StringLogNode.
      params.Class = "tridium.apps.StringLogNode"
      CreateStringLog = Node.CreateNode(xmlParent, params, xmlProperties)

      ' default collection mode to change of value
      If params.CollectionMode = LogCollectionMode.None Then
        ' The default is applied to the caller's params object after the node exists, so reusing
        ' the same params keeps change_of_value. A defaulted log also gets no interval element.
        params.CollectionMode = LogCollectionMode.change_of_value
      End If

      ' Add log properties
      AddLogProperties(xmlProperties, params)

    End Function


    ''' <summary>
    ''' Each block runs only under its own condition, so a LogParams left entirely at its defaults
    ''' (zero buffer size, no archive flags, None mode) adds nothing.
    ''' </summary>
    Private Shared Sub AddLogProperties(ByVal xmlLogProperties As Global.System.Xml.XmlElement, ByVal params As LogParams)
      Dim xmlArchiveSetup As Global.System.Xml.XmlElement
      Dim xmlExecutionTime As Global.System.Xml.XmlElement
      Dim xmlTimeRange As Global.System.Xml.XmlElement

      If params.BufferSize > 0 Then
        SwXml.SetChildNodeText(xmlLogProperties, "bufferSize", params.BufferSize.ToString, True)
      End If

      If params.ArchiveAny() Then
        xmlArchiveSetup = SwXml.CreateChildElementNode(xmlLogProperties, "archiveSetup")
        ' Booleans are lower-cased, so True becomes "true". All three flags are written together
        ' even when only one is set.
        SwXml.SetChildNodeText(xmlArchiveSetup, "nearFull", params.ArchiveNearFull.ToString.ToLower, True)
        SwXml.SetChildNodeText(xmlArchiveSetup, "daily", params.ArchiveDaily.ToString.ToLower, True)
        SwXml.SetChildNodeText(xmlArchiveSetup, "polled", params.ArchivePolled.ToString.ToLower, True)
      End If

      If params.CollectionMode <> LogCollectionMode.None Then
        SwXml.SetChildNodeText(xmlLogProperties, "collectionMode", params.CollectionMode.ToString, True)
      End If

      ' Interval is written only in interval mode and only when positive; with the default of 15,
      ' an interval log gets interval 15.
      If params.CollectionMode = LogCollectionMode.interval AndAlso params.Interval > 0 Then
        SwXml.SetChildNodeText(xmlLogProperties, "interval", params.Interval.ToString, True)
      End If

      If params.ExecuteOnTrigger = True Then
        xmlExecutionTime = SwXml.CreateChildElementNode(xmlLogProperties, "executionParameters")
        SwXml.SetChildNodeText(xmlExecutionTime, "frequency", "on_trigger", True)
      End If

      If params.TimeRangeUse = True Then
        xmlTimeRange = SwXml.CreateChildElementNode(xmlLogProperties, "timeRange")
        ' Start and end are formatted with the hh:mm pattern, and the range is always marked
        ' non-exclusive.
        SwXml.SetChildNodeText(xmlTimeRange, "startTime", Global.Aldenor.Types.SwDate.Format(params.TimeRangeStart, "hh:mm"), True)
        SwXml.SetChildNodeText(xmlTimeRange, "endTime", Global.Aldenor.Types.SwDate.Format(params.TimeRangeEnd, "hh:mm"), True)
        SwXml.SetChildNodeText(xmlTimeRange, "exclusive", "false", True)
      End If

      If params.StopWhenFull = True Then
        SwXml.SetChildNodeText(xmlLogProperties, "stopWhenFull", "true", True)
      End If

    End Sub


#Region " Get Notification Table Data "

    ' Prerequisite: Log has records in a table named strTableName
    ' Get reference to the first log record data node
    Public Shared Function GetNotificationTableData(ByVal xmlNiagaraDoc As Global.System.Xml.XmlDocument, ByVal strTableName As String) As Global.System.Xml.XmlElement
      Dim xmlStation As Global.System.Xml.XmlElement
      Dim xmlServicesContainer As Global.System.Xml.XmlElement
      Dim xmlNotificationService As Global.System.Xml.XmlElement
      Dim xmlNotificationServiceProperties As Global.System.Xml.XmlElement
      Dim xmlNotificationTable As Global.System.Xml.XmlElement
      Dim xmlDxSet As Global.System.Xml.XmlElement
      Dim xmlRowData As Global.System.Xml.XmlElement

      ' The path runs from the station to the child named services, then NotificationService, its
      ' properties, the element named strTableName, its dxset and finally rows. The rows element
      ' itself is returned, or Nothing as soon as a step is missing.
      xmlStation = Document.GetStationNode(xmlNiagaraDoc)
      If xmlStation Is Nothing Then Return Nothing

      ' services and NotificationService are matched by their name attribute, while the later
      ' steps match element names.
      xmlServicesContainer = SwXml.FindChildElementByAttributeValue(xmlStation, "name", "services")
      If xmlServicesContainer Is Nothing Then Return Nothing

      xmlNotificationService = SwXml.FindChildElementByAttributeValue(xmlServicesContainer, "name", "NotificationService")
      If xmlNotificationService Is Nothing Then Return Nothing

      xmlNotificationServiceProperties = SwXml.FindChildElementByName(xmlNotificationService, "properties", False)
      If xmlNotificationServiceProperties Is Nothing Then Return Nothing

      xmlNotificationTable = SwXml.FindChildElementByName(xmlNotificationServiceProperties, strTableName, False)
      If xmlNotificationTable Is Nothing Then Return Nothing

      xmlDxSet = SwXml.FindChildElementByName(xmlNotificationTable, "dxset", False)
      ' This is the data, which is in the table if the log record has been created
      If xmlDxSet Is Nothing Then Return Nothing

      xmlRowData = SwXml.FindChildElementByName(xmlDxSet, "rows", False)
      ' There should be only one "rows" element, child of DxSet, child of the Log Record
      If xmlRowData Is Nothing Then Return Nothing

      Return xmlRowData

    End Function

    ' Return timestamp of a log record
    Public Shared Function GetTimestampFromLogRecord(ByVal xmlLogRecord As Global.System.Xml.XmlElement) As Date
      ' Reads the tstamp child's text as a Date through SwXml.
      Return SwXml.GetChildNodeTextAsDate(xmlLogRecord, "tstamp")
    End Function

    ' Return reference to the logRecords node of a log or alarm buffer 
    Public Shared Function GetDataNodeFromLog(ByVal xmlLogNode As Global.System.Xml.XmlElement) As Global.System.Xml.XmlElement
      Dim xmlProperties As Global.System.Xml.XmlElement
      Dim xmlBuffer As Global.System.Xml.XmlElement
      Dim xmlLogRecords As Global.System.Xml.XmlElement

      ' Follows properties, buffer and logRecords by element name. A missing logRecords also
      ' yields Nothing, the same as a missing intermediate element.
      xmlProperties = SwXml.FindChildElementByName(xmlLogNode, "properties", False)
      If xmlProperties Is Nothing Then Return Nothing

      xmlBuffer = SwXml.FindChildElementByName(xmlProperties, "buffer", False)
      If xmlBuffer Is Nothing Then Return Nothing

      xmlLogRecords = SwXml.FindChildElementByName(xmlBuffer, "logRecords", False)

      Return xmlLogRecords

    End Function

#End Region ' Get Notification Table Data

#End Region

  End Class

#End Region

#End Region


End Class

End Namespace
