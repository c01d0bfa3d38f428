' Models one point on an ASD device: a name, a physical point name and two links that the caller
' fills in, the parent device and a GCM block mapping row. The mapping row supplies the point's
' data type and its PmGen sub-swid and property. The parent device supplies the name prefix, the
' PmGen device XML and the parent swid. LoadFromDataRow fills only the base fields and the
' physical name, so ParentDevice and StandardGcmBlockMappingDataRow must be set before the naming
' and PmGen methods return non-empty results. PmGenNiagaraSwidEx chains PmGenNiagaraSwid and
' PmGenNiagaraProperty into one dotted path.
Imports System.Data
Imports System.Xml
Imports Aldenor.Data
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Types
Imports Aldenor.Xml

Namespace PmToBeMoved
Public Class AsdPoint
    Inherits SwPhysicalNetworkDevicePoint

    ''' <summary>
    ''' Not read from the data row. AsdPointList.SetParentDevice assigns it to every point in a
    ''' list, and the naming and PmGen methods below depend on it.
    ''' </summary>
    Public ParentDevice As VeltaLiaAsdDeviceNode
    Public AsdPhysicalPointName As String = String.Empty
    ''' <summary>
    ''' Supplies the "DataType", "PmGenProperty" and "PmGenSubSwid" columns. No code in this class
    ''' sets it except Clone.
    ''' </summary>
    Public StandardGcmBlockMappingDataRow As DataRow

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strName As String)
        MyBase.New(strName)
    End Sub

    ''' <summary>
    ''' Warnings from the load pass back through the ByRef strWarning.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow, ByRef strWarning As String)
        MyBase.New()
        LoadFromDataRow(dr, strWarning)
    End Sub

    Overrides Sub LoadFromDataRow(ByVal dr As DataRow, ByRef strWarning As String)
        MyBase.LoadFromDataRow(dr, strWarning)
        ' Base fields load first, then the one column this class adds.
        AsdPhysicalPointName = SwDataRow.GetStringValue(dr, "AsdPhysicalPointName")
    End Sub

    ''' <summary>
    ''' The clone gets the same Name, the base fields through CloneFields, and then this class's own
    ''' fields. ParentDevice and the mapping row are object references, so the clone shares them
    ''' with the original.
    ''' </summary>
    Public Function Clone() As AsdPoint
        Dim pt As New AsdPoint(Name)
        CloneFields(pt)
        pt.AsdPhysicalPointName = AsdPhysicalPointName
        pt.StandardGcmBlockMappingDataRow = StandardGcmBlockMappingDataRow
        pt.ParentDevice = ParentDevice

        Return pt
    End Function

    Public Overrides Property DataType() As VeltaLiaEngineeringPointDataType
        Get
            ' The type is resolved on first read and stored in the base property. "Float" becomes
            ' Analog and "Boolean" becomes Digital. Any other text breaks into an attached debugger and
            ' leaves the type Unknown, so the lookup runs again on every read.
            If MyBase.DataType = Types.VeltaLiaEngineeringPointDataType.Unknown Then
                ' Returns without storing anything, so a mapping row assigned later still takes
                ' effect on the next read.
                If StandardGcmBlockMappingDataRow Is Nothing Then
                    Return Types.VeltaLiaEngineeringPointDataType.Unknown
                End If

                Dim strDataType As String = SwDataRow.GetStringValue(StandardGcmBlockMappingDataRow, "DataType")
                Select Case strDataType
                    Case "Float"
                        MyBase.DataType = Types.VeltaLiaEngineeringPointDataType.Analog
                    Case "Boolean"
                        MyBase.DataType = Types.VeltaLiaEngineeringPointDataType.Digital
                    Case Else
                        If Debugger.IsAttached Then
                            Debugger.Break()
                        End If
                End Select
            End If

            Return MyBase.DataType
        End Get
        Set(ByVal value As VeltaLiaEngineeringPointDataType)
            MyBase.DataType = value
        End Set
    End Property

    ''' <summary>
    ''' Example: device "ASD1", physical name "AI3" and Name "Supply" give "ASD1.AI3 (Supply)". With
    ''' no physical name the result is "ASD1.Supply". With no parent, the prefix and its dot are
    ''' dropped.
    ''' </summary>
    Public Function FullName() As String
        Dim str As String = String.Empty
        If ParentDevice IsNot Nothing Then
            str = ParentDevice.Name.Value & "."
        End If
        If AsdPhysicalPointName <> String.Empty Then
            str = str & AsdPhysicalPointName
            If Name <> String.Empty Then
                str = str & " (" & Name & ")"
            End If
        Else
            str = str & Name
        End If

        Return str
    End Function

    Public Function NiagaraCleanFullName() As String
        Return VeltaLiaNiagaraXmlFile.Node.CleanNodeName(FullName, "X_")
    End Function

    ''' <summary>
    ''' Works only when the parent device and its PmGen XML both exist. In that case it sets
    ''' strPropertyName from the mapping row and returns the child element whose "name" attribute
    ''' equals the row's PmGenSubSwid. Otherwise it returns Nothing and leaves strPropertyName as
    ''' passed.
    ''' </summary>
    Public Function PmGenUncXmlElement(ByRef strPropertyName As String) As XmlElement
        '<uncPoint name="NCIo" type="Boolean">
        '  <children nodeType="folder" baseType="uncDataPoint" baseTypeSlot="dataStatus" swid="PmGen/CCTPlus/PmGenRoot/FolderTemplateAnalogInput/uncPoint1" />
        '<uncPoint name="NCIo" type="Boolean">
        '  <children nodeType="slot" baseType="slot" baseTypeSlot="dataStatus" swid="PmGen/CCTPlus/PmGenRoot/FolderTemplateAnalogInput/uncPoint1/dataStatus">
        If ParentDevice IsNot Nothing AndAlso
            ParentDevice.PmGenUncDeviceXml IsNot Nothing Then

            strPropertyName = SwDataRow.GetStringValue(StandardGcmBlockMappingDataRow, "PmGenProperty")
            Dim strSwid As String = SwDataRow.GetStringValue(StandardGcmBlockMappingDataRow, "PmGenSubSwid")
            Return SwXml.FindChildElementByAttributeValue(ParentDevice.PmGenUncDeviceXml, "name", strSwid)
        End If

        Return Nothing
    End Function

    Public Function PmGenNiagaraSwid(ByRef strError As String) As String
        '<uncPoint name="NCIo" type="Boolean">
        '  <children nodeType="folder" baseType="uncDataPoint" baseTypeSlot="dataStatus" swid="PmGen/CCTPlus/PmGenRoot/FolderTemplateAnalogInput/uncPoint1" />
        '<uncPoint name="NCIo" type="Boolean">
        '  <children nodeType="slot" baseType="slot" baseTypeSlot="dataStatus" swid="PmGen/CCTPlus/PmGenRoot/FolderTemplateAnalogInput/uncPoint1/dataStatus">
        If ParentDevice Is Nothing Then
            strError = "Parent Device not available"
            Return String.Empty
        End If

        ' Example: parent swid "PmGen/Root", device "ASD1" and sub-swid "uncPoint1" give
        ' "PmGen/Root/ASD1/uncPoint1". Only the parent is checked here, not the mapping row.
        Return ParentDevice.PmGenUncDeviceParentSwid & "/" & ParentDevice.Name.Value & "/" & SwDataRow.GetStringValue(StandardGcmBlockMappingDataRow, "PmGenSubSwid")
    End Function

    Public Function PmGenNiagaraProperty(ByRef strError As String) As String
        '<uncPoint name="NCIo" type="Boolean">
        '  <children nodeType="folder" baseType="uncDataPoint" baseTypeSlot="dataStatus" swid="PmGen/CCTPlus/PmGenRoot/FolderTemplateAnalogInput/uncPoint1" />
        '<uncPoint name="NCIo" type="Boolean">
        '  <children nodeType="slot" baseType="slot" baseTypeSlot="dataStatus" swid="PmGen/CCTPlus/PmGenRoot/FolderTemplateAnalogInput/uncPoint1/dataStatus">
        If StandardGcmBlockMappingDataRow Is Nothing Then
            strError = "Standard Gcm Block Mapping Data Row not available"
            Return String.Empty
        End If

        Return SwDataRow.GetStringValue(StandardGcmBlockMappingDataRow, "PmGenProperty")
    End Function

    ''' <summary>
    ''' Example: swid "PmGen/Root/ASD1/uncPoint1" and property "dataStatus" give
    ''' "PmGen/Root/ASD1/uncPoint1.dataStatus". An empty property column also returns empty, but it
    ''' leaves strError as the caller passed it.
    ''' </summary>
    Public Function PmGenNiagaraSwidEx(ByRef strError As String) As String
        Dim strSwid As String = PmGenNiagaraSwid(strError)
        If strSwid = String.Empty Then
            Return String.Empty
        End If

        Dim strProperty As String = PmGenNiagaraProperty(strError)
        If strProperty = String.Empty Then
            Return String.Empty
        End If

        Return strSwid & "." & strProperty
    End Function
End Class
End Namespace
