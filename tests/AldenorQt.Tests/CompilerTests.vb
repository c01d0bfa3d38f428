' Integration tests for the compiler and the device code behind it. The first test loads the
' Standard template's station file, adds a GCM serial device to it, saves and cleans the XML and
' then reads the result back with XPath. The rest check smaller pieces: link listing with a
' comment between links, culture-independent setpoint writing, station renames in swids, signal
' block parsing from raw bytes, an empty LON profile file and ASD part number matching.
Imports System.Xml
Imports Aldenor.IO
Imports Aldenor.Xml
Imports Aldenor.Qt
Imports Aldenor.Qt.Compiler
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Xunit

Public Class CompilerTests
  <Fact>
  Public Sub ConvertsGcmIntoUncStationConfig()
    ' The application path is set to the test output folder so the template and its files are
    ' looked up there.
    SwFile.ApplicationPathSet(AppDomain.CurrentDomain.BaseDirectory)
    ' The globals object is created only when none exists, so an instance set up earlier is
    ' reused.
    If VeltaLiaGlobals.Current Is Nothing Then VeltaLiaGlobals.Current = New VeltaLiaGlobals()
    Dim template As New VeltaLiaFormCompilerNw8k.ConvertProjectTemplate
    template.LoadFromIniFile("Standard")

    Dim unc As New VeltaLiaNiagaraDeviceNode(Nothing)
    unc.StationManager = New VeltaLiaNiagaraStationManager(Nothing)
    ' The station file is found in the template's local folder, whose path already ends in a
    ' separator.
    Assert.Equal("", unc.StationManager.LoadStation(template.TemplateLocalFilePathWithTrailingSlash & template.UncTemplateXmlFileName))
    unc.StationManager.PmGenReset()
    Assert.Equal("", unc.StationManager.RenameStation("TowerUnc"))

    Dim gcm As New VeltaLiaGcmDeviceNode
    gcm.Name.Value = "Gcm3"
    gcm.NetworkNumber.Value = 2
    gcm.GcmNumber.Value = 3
    Dim params As New VeltaLiaCompilerParameters(Nothing)
    params.Gcms.Add(gcm)
    ' A GCM without a destination UNC is refused.
    Assert.StartsWith("Unable to generate Gcm Serial Device in UNC for GCM 'Gcm3'", VeltaLiaCompilerAsdGcmToUnc.GcmSerial.GenerateGcmSerialDevicesInUncs(params))
    gcm.PmGenDestinationUncs.Add(unc)
    ' With the UNC in PmGenDestinationUncs, generation succeeds and writes the device into that
    ' UNC's station XML.
    Assert.Equal("", VeltaLiaCompilerAsdGcmToUnc.GcmSerial.GenerateGcmSerialDevicesInUncs(params))

    Dim strConfig As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "qt-compiler-config.xml")
    ' The station XML is saved to a temp file and cleaned there before it is loaded back for
    ' checking.
    Assert.Equal("", SwXml.Save(unc.StationManager.XmlDocument, strConfig))
    Assert.Equal("", VeltaLiaNiagaraXmlFile.File.CleanXmlFile(strConfig, ""))
    Dim xmlDoc As New XmlDocument
    xmlDoc.Load(strConfig)
    Dim station As XmlElement = CType(xmlDoc.DocumentElement.FirstChild, XmlElement)
    Assert.Equal("TowerUnc", station.GetAttribute("name"))
    ' The communication service under services is expected to have serviceId 0.
    Assert.Equal("0", station.SelectSingleNode("node[@name='services']/node[@class='tridiumx.gcm.GcmCommService']/properties/serviceId").InnerText)
    Dim device As XmlNode = station.SelectSingleNode("node[@name='GcmSerialNetwork']/node[@class='tridiumx.gcm.devices.GcmDevice']")
    Assert.Equal("Gcm3", device.Attributes("name").Value)
    ' The network and panel properties carry the GCM's NetworkNumber 2 and GcmNumber 3.
    Assert.Equal("2", device.SelectSingleNode("properties/network").InnerText)
    Assert.Equal("3", device.SelectSingleNode("properties/panel").InnerText)
    Assert.NotNull(device.SelectSingleNode("node[@name='PollOnDemand']"))
  End Sub

  <Fact>
  Public Sub StationLinksAreAllListedWhenACommentSitsBetweenThem()
    Dim strConfig As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "qt-links-comment-config.xml")
    ' The XML comment between the two links must be skipped when links are listed, not end the
    ' listing.
    System.IO.File.WriteAllText(strConfig,
      "<niagara><station name=""S1""/>" &
      "<link><type>normal</type><node1>/S1/A</node1><property1>out</property1><node2>/S1/B</node2><property2>in</property2></link>" &
      "<!-- added by hand -->" &
      "<link><type>normal</type><node1>/S1/B</node1><property1>out</property1><node2>/S1/C</node2><property2>in</property2></link>" &
      "</niagara>")
    Dim manager As New VeltaLiaNiagaraStationManager(Nothing)
    Assert.Equal("", manager.LoadStation(strConfig))
    Dim links As VeltaLiaNiagaraXmlFileLinkList = manager.GetAllLinks()
    Assert.Equal(2, links.Count)
    Assert.Equal("/S1/C", links(1).Node2)
    ' The shared GetAllLinks on the raw document must find the same two links as the manager's
    ' method.
    Assert.Equal(2, VeltaLiaNiagaraXmlFileLinkList.GetAllLinks(manager.XmlDocument).Count)
  End Sub

  <Fact>
  Public Sub AnalogOutputSetpointsAreWrittenWithAPointAndEmergencyAtEmergencyLevel()
    Dim oldCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
    ' Under a culture that writes 21.5 as 21,5 the setpoints must still be written with a point;
    ' the thread culture is restored in Finally.
    System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("de-DE")
    Try
      Dim xmlDoc As New XmlDocument
      Dim xmlParent As XmlElement = xmlDoc.CreateElement("node")
      xmlDoc.AppendChild(xmlParent)
      Dim params As New VeltaLiaNiagaraXmlFile.Io.AnalogOutputParams("AO1", 0, 0)
      params.SetManualSetpoint(21.5)
      params.SetEmergencySetpoint(12.5)
      Dim xmlProperties As XmlElement = Nothing
      VeltaLiaNiagaraXmlFile.Io.CreateAnalogOutputNode(xmlParent, params, xmlProperties)
      Assert.Equal("21.5", xmlProperties.SelectSingleNode("manualSetpoint/value").InnerText)
      Assert.Equal("12.5", xmlProperties.SelectSingleNode("emergencySetpoint/value").InnerText)
      ' The emergency setpoint is expected at priority level_1.
      Assert.Equal("level_1", xmlProperties.SelectSingleNode("emergencySetpoint/priority").InnerText)
    Finally
      System.Threading.Thread.CurrentThread.CurrentCulture = oldCulture
    End Try
  End Sub

  <Fact>
  Public Sub RenamingAStationLeavesASwidOfAnotherStationAsGiven()
    ' The flag starts True so the next check proves the method sets it to False when nothing
    ' changes.
    Dim boolUpdated As Boolean = True
    ' The swid belongs to S2, not the renamed S1, so it comes back unchanged.
    Assert.Equal("S2/A/B", VeltaLiaNiagaraXmlFile.Swid.UpdateForRenamedStation("S2/A/B", "S1", "New", boolUpdated))
    Assert.False(boolUpdated)
    ' A swid that starts with the old station name gets the new name in its place.
    Assert.Equal("New/A/B", VeltaLiaNiagaraXmlFile.Swid.UpdateForRenamedStation("S1/A/B", "S1", "New", boolUpdated))
  End Sub

  <Fact>
  Public Sub SignalBlocks_CircleAwayFromTheOriginIsValid_AndNegativeSetPointsAreRead()
    Dim bytes(335) As Byte
    ' A circle at (100, 50): words are low byte first.
    bytes(0) = 100 : bytes(2) = 50 : bytes(4) = 25
    Dim circle As New Aldenor.Qt.Node.Devices.Signal.VeltaLiaSignalSsfBlock(bytes, 0, Nothing)
    ' A 336-byte block passes the size check, and a circle away from (0, 0) must count as valid.
    Assert.False(circle.BlockHasBadSize())
    Assert.True(circle.BlockIsValid())

    ' A standard text point whose low set point is -5.
    Dim point(335) As Byte
    point(4) = 115
    ' The eight bytes of the Double -5 are copied in at byte 283, and LowSPValue must read them
    ' back as -5, sign included.
    Array.Copy(BitConverter.GetBytes(-5.0R), 0, point, 283, 8)
    Dim block As New Aldenor.Qt.Node.Devices.Signal.VeltaLiaSignalSsfBlock(point, 0, Nothing)
    Assert.Equal(-5.0R, block.LowSPValue)
  End Sub

  <Fact>
  Public Sub LonProfile_EmptyCsvFileReportsTheMissingHeader()
    Dim strFile As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "qt-empty-profile-" & Guid.NewGuid.ToString & ".csv")
    System.IO.File.WriteAllText(strFile, "")
    Dim profile As New Aldenor.Qt.Node.Devices.Lon.Snvt.VeltaLiaLonProfile
    ' The CSV loader reports problems in the returned collection rather than by throwing.
    Dim messages As Aldenor.Types.SwMessageCollection = profile.LoadFromCsvFile(strFile)
    Assert.Equal(1, messages.ErrorCount())
    ' An empty file is expected to give exactly one error, saying the header row cannot be found.
    Assert.Contains("Cannot find header row", messages.GetMessageLog(False))
  End Sub

  <Fact>
  Public Sub AsdPartNumber_IntegratorIsRecognisedWithOrWithoutItsDash()
    Assert.Equal(Aldenor.Qt.Node.Devices.Asd.VeltaLiaAsdDeviceType.Mn, Aldenor.Qt.Node.Devices.Asd.VeltaLiaAsdDeviceNode.PartNumberToAsdDeviceType("MN-ASDI"))
    ' The part number is matched without its dash and without regard to case.
    Assert.Equal(Aldenor.Qt.Node.Devices.Asd.VeltaLiaAsdDeviceType.Mn, Aldenor.Qt.Node.Devices.Asd.VeltaLiaAsdDeviceNode.PartNumberToAsdDeviceType("mnasdi"))
  End Sub
End Class
