''' <summary>
''' Central catalogue of Visio cell names for the designer suite, grouped by shape family in nested
''' classes and added to the names inherited from Aldenor.Office.SwVisioCellNames. Names starting
''' with "Prop." address Shape Data rows and names starting with "User." address User-defined cells,
''' so the section in the string decides where a value is read or written. Fixed cells are
''' constants. Repeating cells come from shared functions that append an index to a common stem,
''' often after adding a fixed offset. Several constants in different groups resolve to the same
''' cell string, so writing through one name changes what another name reads.
''' </summary>
Public Class DsCellNames
  Inherits Aldenor.Office.SwVisioCellNames

  ''' <summary>
  ''' Two parallel sets of user cells, one per controller family. Each set has a position, the
  ''' module's own name, a from-module name and a to-module name. DsUcSxwShape reads SxwPosition and
  ''' SxwModuleName from the Struxureware set and sorts shapes by the position.
  ''' </summary>
  Public Class Controllers
    Public Class Struxureware
      Public Const SxwPosition As String = "User.SxwPosition"
      Public Const SxwModuleName As String = "User.SxwModuleName"
      Public Const SxwFromModuleName As String = "User.SxwFromModuleName"
      Public Const SxwToModuleName As String = "User.SxwToModuleName"
    End Class
    ''' <summary>
    ''' The same four roles as Struxureware under a Cio stem; these are separate cells, so values
    ''' stored under one family are not seen through the other.
    ''' </summary>
    Public Class Continuum
      Public Const CioPosition As String = "User.CioPosition"
      Public Const CioModuleName As String = "User.CioModuleName"
      Public Const CioFromModuleName As String = "User.CioFromModuleName"
      Public Const CioToModuleName As String = "User.CioToModuleName"
    End Class
  End Class

  ''' <summary>
  ''' Cells that configure the shape itself: its class name, action, version and tab visibility.
  ''' DsUcSxwShape takes the last dot-separated segment of ShapeClassName to look up its controller.
  ''' </summary>
  Public Class Admin
    Public Const ShapeClassName As String = "Prop.DsShapeClassName"
    Public Const ShapeAction As String = "Prop.DsAction"
    Public Const ShapeVersion As String = "Prop.DsShapeVersion"
    Public Const HideAccessoriesTab As String = "Prop.DsHideAccessoriesTab"
    ''' <summary>
    ''' The only User cell in this group; every other Admin name is a Shape Data row.
    ''' </summary>
    Public Const ShapeDrawnPartNumber As String = "User.DsShapeDrawnPartNumber"
    ''' <summary>
    ''' Shape Data rows that together describe a part lookup filter: a filter type, a database name,
    ''' a manufacturer id and part number, a filter code, a bitmap value and a query string.
    ''' </summary>
    Public Class PartNumberFilter
      Public Const FilterType As String = "Prop.DsPartFilterType"
      Public Const DatabaseName As String = "Prop.DsPartFilterDatabaseName"
      Public Const MfgID As String = "Prop.DsPartFilterMfgId"
      Public Const MfgPartNumber As String = "Prop.DsPartFilterMfgPartNumber"
      Public Const PartFilterCode As String = "Prop.DsPartFilterPartFilterCode"
      Public Const SoccBitmap As String = "Prop.DsPartFilterSoccBitmap"
      Public Const FilterQuery As String = "Prop.DsPartFilterQuery"
    End Class
    Public Class TerminalsTab
      Public Const ShowTerminalsTab As String = "Prop.DsTerminalTabShow"
      Public Const TerminalCount As String = "Prop.DsTerminalCount"
      ''' <summary>
      ''' Unlike every other constant here, these two prefixes carry no "Prop." or "User." section.
      ''' CellArray.CellArrayRef builds the full reference for one terminal from the prefix and the
      ''' index, so the section and the index format come from there.
      ''' </summary>
      Public Const TerminalLabelArrayPrefix As String = "DsTerminalLabel"
      Public Const TerminalShowArrayPrefix As String = "DsTerminalShow"
      Public Const TerminalTabName As String = "Prop.DsTerminalTabName"
      Public Const LoadTerminalTextFromDb As String = "Prop.DsTerminalLoadTextFromDb"
      Public Const LoadTerminalCountFromDb As String = "Prop.DsTerminalLoadCountFromDb"
      ''' <summary>
      ''' Returns the reference of the label cell for terminal intTerminal. Calling TerminalShow
      ''' with the same index addresses that terminal's visibility cell.
      ''' </summary>
      Public Shared Function TerminalLabel(ByVal intTerminal As Integer) As String
        Return CellArray.CellArrayRef(TerminalLabelArrayPrefix, intTerminal)
      End Function
      Public Shared Function TerminalShow(ByVal intTerminal As Integer) As String
        Return CellArray.CellArrayRef(TerminalShowArrayPrefix, intTerminal)
      End Function
    End Class
  End Class

  ''' <summary>
  ''' Shape Data rows for component shapes, all prefixed DsCp. The text-value rows and the show/hide
  ''' rows share a calculated, type and parameter triple. Placeholder, show-what, alignment and
  ''' bounding-rect rows exist only on the text side, and a selector row exists only on the
  ''' show/hide side.
  ''' </summary>
  Public Class Component
    Public Const ShowControlHandles As String = "Prop.DsCpShowControlHandles"
    Public Const TextValueCalculated As String = "Prop.DsCpTextValueCalculated"
    Public Const TextValuePlaceholder As String = "Prop.DsCpTextValuePlaceholder"
    Public Const TextValueShowWhat As String = "Prop.DsCpTextValueShowWhat"
    Public Const TextValueType As String = "Prop.DsCpTextValueType"
    Public Const TextValueParameter As String = "Prop.DsCpTextValueParameter"
    Public Const TextAlign As String = "Prop.DsCpTextAlign"
    Public Const TextShowBoundingRect As String = "Prop.DsCpTextShowBoundingRect"
    Public Const ShowHideCalculated As String = "Prop.DsCpShowHideCalculated"
    Public Const ShowHideSelector As String = "Prop.DsCpShowHideSelector"
    Public Const ShowHideType As String = "Prop.DsCpShowHideType"
    Public Const ShowHideParameter As String = "Prop.DsCpShowHideParameter"
  End Class

  ''' <summary>
  ''' Cell names for part shapes. Most Shape Data names are numbered P rows between P10 and P67, so
  ''' the constant name is the only hint to a row's meaning. Hide flags are User cells paired with
  ''' visible rows, for example Panel P66 with HidePanel U66 and Location P67 with HideLocation U67.
  ''' </summary>
  Public Class Part
    Public Const BomTag As String = "Prop.P11"
    Public Const PartNumber As String = "Prop.P12"
    Public Const Description As String = "Prop.P10"
    Public Const Quantity As String = "Prop.P13"
    ''' <summary>
    ''' Named IsNotTypical, but it addresses the User.Unique cell.
    ''' </summary>
    Public Const IsNotTypical As String = "User.Unique"
    Public Const Mfg As String = "Prop.P46"
    Public Const Vendor As String = "Prop.P36"
    Public Const System As String = "Prop.P14"
    Public Const Trade As String = "Prop.P20"
    Public Const Note As String = "Prop.P35"
    Public Const Range As String = "Prop.P37"
    Public Const Pdf As String = "User.PDF"
    Public Const ShowOnBom As String = "User.U55"
    Public Const HidePartNumber As String = "User.U51"
    Public Const HideDescription As String = "User.U52"
    Public Const HideRange As String = "User.U54"
    ''' <summary>
    ''' User.U60 is also Actuator.HideGroundGearTrain, so both names read and write one cell.
    ''' </summary>
    Public Const HideNote As String = "User.U60"
    Public Const Footage As String = "Prop.P21"
    Public Const CableType As String = "Prop.P38"
    Public Const ErrorLineColor As String = "User.U63"
    Public Const Panel As String = "Prop.P66"
    Public Const HidePanel As String = "User.U66"
    Public Const Location As String = "Prop.P67"
    Public Const HideLocation As String = "User.U67"
    Public Const MfgID As String = "User.MfgID"
    Public Const AccessoryClass As String = "User.AccessoryClass"
    Public Const InFormPartNumber As String = "Prop.InFormPartNumber"
    Public Const TermAmt As String = "User.TermAmt"
    ''' <summary>
    ''' These indexed user cells append the number without padding. TermField(3) gives "User.Term3",
    ''' DField(12) gives "User.D12" and ShapeTermText(3) gives "User.ShapeTermText3". TermAmt is a
    ''' separate fixed cell.
    ''' </summary>
    Public Shared Function TermField(ByVal intTermField As Integer) As String
      Return "User.Term" & intTermField.ToString()
    End Function
    Public Shared Function DField(ByVal intDField As Integer) As String
      Return "User.D" & intDField.ToString()
    End Function
    Public Shared Function ShapeTermText(ByVal intTermField As Integer) As String
      Return "User.ShapeTermText" & intTermField.ToString()
    End Function
  End Class

  ''' <summary>
  ''' Each accessory field sits at a fixed offset from the accessory number within the shared P row
  ''' space. For accessory 1, quantity is P2, part number P6, description P47, vendor P51 and
  ''' manufacturer P55, and the BOM flag is User.U56. Changing one offset moves that field for every
  ''' accessory.
  ''' </summary>
  Public Class Accessory
    Public Shared Function PartNumber(ByVal intAccessory As Integer) As String
      ' Offset 5: accessory 3 gives "Prop.P8".
      Return "Prop.P" & (intAccessory + 5).ToString()
    End Function
    Public Shared Function Description(ByVal intAccessory As Integer) As String
      Return "Prop.P" & (intAccessory + 46).ToString()
    End Function
    Public Shared Function Mfg(ByVal intAccessory As Integer) As String
      Return "Prop.P" & (intAccessory + 54).ToString()
    End Function
    Public Shared Function Vendor(ByVal intAccessory As Integer) As String
      Return "Prop.P" & (intAccessory + 50).ToString()
    End Function
    Public Shared Function Quantity(ByVal intAccessory As Integer) As String
      Return "Prop.P" & (intAccessory + 1).ToString()
    End Function
    Public Shared Function ShowOnBom(ByVal intAccessory As Integer) As String
      ' Uses the User section with offset 55, so accessory 1 gives "User.U56", one past
      ' Part.ShowOnBom at U55.
      Return "User.U" & (intAccessory + 55).ToString()
    End Function
  End Class

  ''' <summary>
  ''' Several names here are aliases. Controller and Device both map to P15, Connection1 and PointP1
  ''' to P17, and Connection2 and PointP2 to P18, so the choice between them changes nothing in the
  ''' drawing. P15 is also ControllerBomTag in PanelDevice and AutomationOverview.
  ''' </summary>
  Public Class PartPoint
    Public Const IoType As String = "Prop.P19"
    Public Const Controller As String = "Prop.P15"
    Public Const Device As String = "Prop.P15"
    Public Const TypeCode As String = "User.PointType"
    Public Const Connection1 As String = "Prop.P17"
    Public Const PointP1 As String = "Prop.P17"
    Public Const Connection2 As String = "Prop.P18"
    Public Const PointP2 As String = "Prop.P18"
    Public Const SoftwareTag As String = "Prop.P16"
    ''' <summary>
    ''' Built by appending Freeze to the IoType row name P19.
    ''' </summary>
    Public Const IoTypeFreeze As String = "Prop.P19Freeze"
    Public Const PointTypeShowOnly As String = "Prop.PointTypeShowOnly"
  End Class

  ''' <summary>
  ''' DeviceFlag and BusType both name row P99.
  ''' </summary>
  Public Class PartDevice
    Public Const NetworkAddress As String = "Prop.P1A"
    Public Const SoftwareFile As String = "User.SName"
    Public Const DeviceFlag As String = "Prop.P99"
    Public Const BusType As String = "Prop.P99"
    Public Const MasterDevice As String = "Prop.MasterDevice"
    ''' <summary>
    ''' Index 0 holds an empty stem, so FromDevice(0) and ToDevice(0) give the plain
    ''' "User.FromDevice" and "User.ToDevice". Valid indices are 0 to 6; any other value makes the
    ''' array access throw IndexOutOfRangeException.
    ''' </summary>
    Public Shared ConnectionBusTypes As String() = {"", "UBus", "Lon", "Lcm", "Asd", "Lan", "Nim"}
    Public Shared Function FromDevice(ByVal intBusType As Integer) As String
      ' Example: FromDevice(2) gives "User.LonFromDevice", and ToDevice(5) gives
      ' "User.LanToDevice".
      Return "User." & ConnectionBusTypes(intBusType) & "FromDevice"
    End Function
    Public Shared Function ToDevice(ByVal intBusType As Integer) As String
      Return "User." & ConnectionBusTypes(intBusType) & "ToDevice"
    End Function
    ''' <summary>
    ''' Holds a bus type name together with a from-device and a to-device cell name, in the form
    ''' FromDevice and ToDevice produce for one bus index.
    ''' </summary>
    Public Structure ConnectionCellInfo
      Public BusType As String
      Public FromDeviceCellName As String
      Public ToDeviceCellName As String
    End Structure
  End Class

  ''' <summary>
  ''' ComponentCount is a fixed user cell, while ComponentPart(n) appends n to "User.Component"; for
  ''' example, ComponentPart(2) gives "User.Component2".
  ''' </summary>
  Public Class PartComponent
    Public Const ComponentPartCount As String = "User.ComponentCount"
    Public Shared Function ComponentPart(ByVal intComponent As Integer) As String
      Return "User.Component" & intComponent.ToString()
    End Function
  End Class

  ''' <summary>
  ''' Software cells use the S row series. Option fields are indexed with separate offsets, so
  ''' option 1 uses S10 for the part number, S110 for the description and S141 for the quantity.
  ''' </summary>
  Public Class Software
    Public Const Mfg As String = "Prop.S6"
    Public Const Vendor As String = "Prop.S7"
    Public Const System As String = "Prop.S99"
    Public Const Trade As String = "Prop.S100"
    Public Const BasePackagePartNumber As String = "Prop.S1"
    Public Const BasePackageDescription As String = "Prop.S76"
    Public Const BasePackageQuantity As String = "Prop.S2"
    Public Const BasePackageTotalPrice As String = "Prop.S8"
    Public Const ExtPackagePartNumber As String = "Prop.S4"
    Public Const ExtPackageDescription As String = "Prop.S77"
    Public Const ExtPackageQuantity As String = "Prop.S5"
    Public Shared Function OptionsPartNumber(ByVal intOption As Integer) As String
      Return "Prop.S" & (intOption + 9).ToString()
    End Function
    Public Shared Function OptionsDescription(ByVal intOption As Integer) As String
      Return "Prop.S" & (intOption + 109).ToString()
    End Function
    Public Shared Function OptionsQuantity(ByVal intOption As Integer) As String
      Return "Prop.S" & (intOption + 140).ToString()
    End Function
    ''' <summary>
    ''' Builds the system cell by appending System to the option's part-number row name, so option 1
    ''' gives "Prop.S10System". It repeats the offset 9 from OptionsPartNumber, and the two stay
    ''' paired only if both are changed together.
    ''' </summary>
    Public Shared Function OptionsSystem(ByVal intOption As Integer) As String
      Return "Prop.S" & (intOption + 9).ToString() & "System"
    End Function
  End Class

  Public Class PanelDevice
    Public Const MountedOn As String = "User.MountedOn"
    Public Const MountedIn As String = "User.MountedIn"
    Public Const ControllerBomTag As String = "Prop.P15"
    ''' <summary>
    ''' Bracketed because Type is a reserved word in Visual Basic.
    ''' </summary>
    Public Const [Type] As String = "User.Type"
    Public Const PartNumberDisplay As String = "User.PartNumberDisplay"
  End Class

  ''' <summary>
  ''' Title block cells use the B row series.
  ''' </summary>
  Public Class TitleBlock
    Public Const Flag As String = "Prop.B99"
    Public Const PageNumber As String = "Prop.B1"
    Public Const PageCount As String = "Prop.B2"
    Public Const PageSystem As String = "Prop.B22"
    Public Const ProjectName As String = "Prop.B9"
    Public Const ProjectNumber As String = "Prop.B10"
    Public Const Architect As String = "Prop.B24"
    Public Const Engineer As String = "Prop.B25"
    Public Const Contractor As String = "Prop.B26"
    Public Const Address1 As String = "Prop.B21"
    Public Const Address2 As String = "Prop.B23"
    Public Const DesignedBy As String = "Prop.B5"
    Public Const SoftwareBy As String = "Prop.B4"
    Public Const CheckedBy As String = "Prop.B7"
    Public Const DesignedDate As String = "Prop.B6"
    Public Const SoftwareDate As String = "Prop.B27"
    Public Const CheckedDate As String = "Prop.B8"
    Public Const FileName As String = "Prop.B3"
    ''' <summary>
    ''' The date and note of revision n sit in adjacent rows, B(9+2n) and B(10+2n). Revision 1 gives
    ''' B11 and B12. Revision 5 gives B19 and B20, the last pair below Address1 at B21.
    ''' </summary>
    Public Shared Function RevisionDate(ByVal intRevision As Integer) As String
      Return "Prop.B" & CStr(9 + 2 * intRevision)
    End Function
    Public Shared Function RevisionNote(ByVal intRevision As Integer) As String
      Return "Prop.B" & CStr(10 + 2 * intRevision)
    End Function
  End Class

  ''' <summary>
  ''' These use descriptive Shape Data names. The project fields mirror those in TitleBlock but are
  ''' different strings and therefore different cells.
  ''' </summary>
  Public Class TableOfContents
    Public Const ProjectName As String = "Prop.ProjectName"
    Public Const ProjectNumber As String = "Prop.ProjectNumber"
    Public Const Address1 As String = "Prop.Address"
    Public Const Address2 As String = "Prop.Address2"
    Public Const Architect As String = "Prop.Architect"
    Public Const Engineer As String = "Prop.Engineer"
    Public Const Contractor As String = "Prop.Contractor"
    Public Const Mechanical As String = "Prop.Mechanical"
    Public Const Toc As String = "Prop.TOC"
    Public Const FormatString As String = "Prop.FormatString"
    Public Const NumberOfColumns As String = "Prop.NumberOfColumns"
    Public Const CustomItem As String = "Prop.CustomItem"
  End Class

  ''' <summary>
  ''' Two parameter rows, one per BOM parameter format, named BOM1 and Bom3.
  ''' </summary>
  Public Class BillOfMaterials
    Public Const BomParametersVersion1 As String = "Prop.BOM1"
    Public Const BomParametersVersion3 As String = "Prop.Bom3"
  End Class

  ''' <summary>
  ''' PartNumberDisplay and ControllerBomTag resolve to the same cells as their namesakes in
  ''' PanelDevice.
  ''' </summary>
  Public Class AutomationOverview
    Public Const ItemCodeFilters As String = "User.ItemCodeFilters"
    Public Const PartNumberFormat As String = "User.PartNumberFormat"
    Public Const PartNumberDisplay As String = "User.PartNumberDisplay"
    Public Const ControllerBomTag As String = "Prop.P15"
  End Class

  ''' <summary>
  ''' Fixed cells plus indexed families. Each function appends the index without padding, so
  ''' CText(2) gives "User.CText2" and IncludeSection(1) gives "User.IncludeSection1".
  ''' </summary>
  Public Class Actuator
    Public Const HideGround As String = "User.Gnd"
    Public Const HideGroundGearTrain As String = "User.U60"
    Public Const PneumaticPort1 As String = "User.PneuPort1"
    Public Const PneumaticPort2 As String = "User.PneuPort2"
    Public Const PneumaticPositioner As String = "User.ActuatorType"
    Public Const IsValidPart As String = "User.IsValidPart"
    Public Const SConnect As String = "User.SConnect"
    Public Shared Function IncludeSection(ByVal intSection As Integer) As String
      Return "User.IncludeSection" & intSection.ToString()
    End Function
    Public Shared Function CText(ByVal intIx As Integer) As String
      Return "User.CText" & intIx.ToString()
    End Function
    Public Shared Function CLabel(ByVal intIx As Integer) As String
      Return "User.CLabel" & intIx.ToString()
    End Function
    Public Shared Function CGround(ByVal intIx As Integer) As String
      Return "User.CGround" & intIx.ToString()
    End Function
    Public Shared Function SLabel(ByVal intIx As Integer) As String
      Return "User.SLabel" & intIx.ToString()
    End Function
    Public Shared Function SNoShow(ByVal intIx As Integer) As String
      Return "User.SNoShow" & intIx.ToString()
    End Function
    Public Shared Function SText(ByVal intIx As Integer) As String
      Return "User.SText" & intIx.ToString()
    End Function
    Public Shared Function VLabel(ByVal intIx As Integer) As String
      Return "User.VLabel" & intIx.ToString()
    End Function
    Public Shared Function VText(ByVal intIx As Integer) As String
      Return "User.VText" & intIx.ToString()
    End Function
    Public Shared Function RLabel(ByVal intIx As Integer) As String
      Return "User.RLabel" & intIx.ToString()
    End Function
    Public Shared Function RShow(ByVal intIx As Integer) As String
      Return "User.RShow" & intIx.ToString()
    End Function
  End Class

  Public Class WireTag
    Public Const WireTagShapeCode As String = "User.WireTagShape"
    Public Const WireTagController As String = "User.Controller"
    ''' <summary>
    ''' Appends the number to "User.ComponentWT", so WireTagComponent(1) gives "User.ComponentWT1".
    ''' That keeps these names apart from PartComponent's "User.Component1".
    ''' </summary>
    Public Shared Function WireTagComponent(ByVal intComponent As Integer) As String
      Return "User.ComponentWT" & intComponent.ToString()
    End Function
  End Class

  ''' <summary>
  ''' Two sets of power terminal cells, the second marked by a 2 after Power. The suffixes 11, 12,
  ''' 21, 22 and 31 match upper-left, upper-right, lower-left, lower-right and extra.
  ''' </summary>
  Public Class PowerConnections
    Public Const Power1UpperLeft As String = "User.Power_11"
    Public Const Power1UpperRight As String = "User.Power_12"
    Public Const Power1LowerLeft As String = "User.Power_21"
    Public Const Power1LowerRight As String = "User.Power_22"
    Public Const Power1Extra As String = "User.Power_31"
    Public Const Power1Hide As String = "User.Power_Hide"
    Public Const Power2UpperLeft As String = "User.Power2_11"
    Public Const Power2UpperRight As String = "User.Power2_12"
    Public Const Power2LowerLeft As String = "User.Power2_21"
    Public Const Power2LowerRight As String = "User.Power2_22"
    Public Const Power2Extra As String = "User.Power2_31"
    Public Const Power2Hide As String = "User.Power2_Hide"
    ''' <summary>
    ''' Builds the name for either set. An intPower of 2 inserts "2", giving "User.Power2_11"
    ''' (Power2UpperLeft). Any other value, including 1 and 0, gives "User.Power_11"
    ''' (Power1UpperLeft). The five functions below follow the same rule with their own suffix.
    ''' </summary>
    Public Shared Function PowerUpperLeft(ByVal intPower As Integer) As String
      Dim strPower As String = Aldenor.Types.SwString.IIf(intPower = 2, "2", "")
      Return "User.Power" & strPower & "_11"
    End Function
    Public Shared Function PowerUpperRight(ByVal intPower As Integer) As String
      Dim strPower As String = Aldenor.Types.SwString.IIf(intPower = 2, "2", "")
      Return "User.Power" & strPower & "_12"
    End Function
    Public Shared Function PowerLowerLeft(ByVal intPower As Integer) As String
      Dim strPower As String = Aldenor.Types.SwString.IIf(intPower = 2, "2", "")
      Return "User.Power" & strPower & "_21"
    End Function
    Public Shared Function PowerLowerRight(ByVal intPower As Integer) As String
      Dim strPower As String = Aldenor.Types.SwString.IIf(intPower = 2, "2", "")
      Return "User.Power" & strPower & "_22"
    End Function
    Public Shared Function PowerExtra(ByVal intPower As Integer) As String
      Dim strPower As String = Aldenor.Types.SwString.IIf(intPower = 2, "2", "")
      Return "User.Power" & strPower & "_31"
    End Function
    Public Shared Function PowerHide(ByVal intPower As Integer) As String
      Dim strPower As String = Aldenor.Types.SwString.IIf(intPower = 2, "2", "")
      Return "User.Power" & strPower & "_Hide"
    End Function
  End Class

  ''' <summary>
  ''' Fixed user cells for counts, configuration and capability flags, plus indexed cells. For
  ''' example, IoType(1) gives "User.IoType1" and RelayConfiguration(2) gives
  ''' "User.RelayConfiguration2".
  ''' </summary>
  Public Class Sensor
    Public Const NumberOfTerminals As String = "User.NumberOfTerminals"
    Public Const NumberOfIoPoints As String = "User.NumberOfIoPoints"
    Public Const Configuration As String = "User.Configuration"
    Public Const NumberOfRelays As String = "User.NumberOfRelays"
    Public Const ShowOnlyTerminals As String = "User.ShowOnlyTerminals"
    Public Const MountingLocation As String = "User.MountingLocation"
    Public Const ShowCommunicationTerminals As String = "User.ShowCommunicationTerminals"
    Public Const ShowDifferentialTerminals As String = "User.ShowDifferentialTerminals"
    Public Const HasTempSensor As String = "User.HasTempSensor"
    Public Const HasTempTransmitter As String = "User.HasTempTransmitter"
    Public Const HasRhTransmitter As String = "User.HasRhTransmitter"
    Public Const HasOtherSensor As String = "User.HasOtherSensor"
    Public Const TempSensorIoType As String = "User.TempSensorIoType"
    Public Const TempTransmitterSignalTypeFlags As String = "User.TempTransmitterSignalTypeFlags"
    Public Const RhTransmitterSignalTypeFlags As String = "User.RhTransmitterSignalTypeFlags"
    Public Const OtherSensorSignalTypeFlags As String = "User.OtherSensorSignalTypeFlags"
    Public Const SecondaryPointTypeList As String = "User.SecondaryPointTypeList"
    Public Const ShowLoopPowered As String = "User.ShowLoopPowered"
    Public Const SensorIoPointNumber As String = "User.SensorIoPointNumber"
    Public Shared Function IoType(ByVal intIoNumber As Integer) As String
      Return "User.IoType" & intIoNumber.ToString()
    End Function
    Public Shared Function IoContacts(ByVal intIoNumber As Integer) As String
      Return "User.IoContacts" & intIoNumber.ToString()
    End Function
    Public Shared Function ShowResistor(ByVal intResistor As Integer) As String
      Return "User.ShowResistor" & intResistor.ToString()
    End Function
    Public Shared Function DifferentialTerminalText(ByVal intTerminal As Integer) As String
      Return "User.DifferentialTerminalText" & intTerminal.ToString()
    End Function
    Public Shared Function RelayConfiguration(ByVal intRelayIndex As Integer) As String
      Return "User.RelayConfiguration" & intRelayIndex.ToString()
    End Function
  End Class

  Public Class DeviceList
    Public Const DeviceListRowCount As String = "Prop.DeviceTableRowCount"
    ''' <summary>
    ''' The row number is converted with CStr, so DeviceListRow(4) gives "Prop.DeviceTableRow4".
    ''' DeviceTableRowCount is a separate fixed row.
    ''' </summary>
    Public Shared Function DeviceListRow(ByVal intRowNumber As Integer) As String
      Return "Prop.DeviceTableRow" & CStr(intRowNumber)
    End Function
  End Class

  ''' <summary>
  ''' Three fixed module rows, rows for parent, position and in-use state, and user cells for the
  ''' module's own name and its from and to module names.
  ''' </summary>
  Public Class IoModules
    Public Const DsIoModule1 As String = "Prop.DsIoModule1"
    Public Const DsIoModule2 As String = "Prop.DsIoModule2"
    Public Const DsIoModule3 As String = "Prop.DsIoModule3"
    Public Const DsIoModuleParent As String = "Prop.DsIoModuleParent"
    Public Const DsIoModulePosition As String = "Prop.DsIoModulePosition"
    Public Const DsIoModuleInUse As String = "Prop.DsIoModuleInUse"
    Public Const DsIoModuleInUseShapeId As String = "Prop.DsIoModuleInUseShapeId"
    Public Const FromIoModuleName As String = "User.FromIoModuleName"
    Public Const ToIoModuleName As String = "User.ToIoModuleName"
    Public Const IoModuleName As String = "User.IoModuleName"
  End Class
End Class
