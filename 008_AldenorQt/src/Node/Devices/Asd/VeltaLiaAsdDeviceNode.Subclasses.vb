' Defines four device node variants that differ from VeltaLiaAsdDeviceNode only in the device type
' they set and, for three of them, the software file type label they report. Each constructor runs
' the base constructor with the project first and then sets AsdDeviceType.Value.
Imports Aldenor.Data
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Projects.EquipmentTree
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.UI.PropertyTabs


Namespace Node.Devices.Asd
''' <summary>
''' Lim overrides nothing beyond the constructor, so its software file type comes from the base
''' class.
''' </summary>
Public Class VeltaLiaAsdLimDeviceNode
    Inherits VeltaLiaAsdDeviceNode

    Public Sub New(ByVal qtProject As VeltaLiaProject)
        MyBase.New(qtProject)
        ' Assigned after MyBase.New, so this value replaces whatever the base constructor left in
        ' AsdDeviceType.
        AsdDeviceType.Value = VeltaLiaAsdDeviceType.Lim
    End Sub

End Class

Public Class VeltaLiaAsdMicronetDeviceNode
    Inherits VeltaLiaAsdDeviceNode

    Public Sub New(ByVal qtProject As VeltaLiaProject)
        MyBase.New(qtProject)
        AsdDeviceType.Value = VeltaLiaAsdDeviceType.Micronet
    End Sub

    ''' <summary>
    ''' Fixed label per variant; PEM and Microzone variants below return their own labels.
    ''' </summary>
    Public Overrides Function GetSoftwareFileType() As String
        Return "Micronet Application"
    End Function

End Class

Public Class VeltaLiaAsdPem1DeviceNode
    Inherits VeltaLiaAsdDeviceNode

    Public Sub New(ByVal qtProject As VeltaLiaProject)
        MyBase.New(qtProject)
        AsdDeviceType.Value = VeltaLiaAsdDeviceType.Pem
    End Sub

    Public Overrides Function GetSoftwareFileType() As String
        Return "PEM Application"
    End Function

End Class

Public Class VeltaLiaAsdZone2DeviceNode
    Inherits VeltaLiaAsdDeviceNode

    Public Sub New(ByVal qtProject As VeltaLiaProject)
        MyBase.New(qtProject)
        AsdDeviceType.Value = VeltaLiaAsdDeviceType.Zone2
    End Sub

    Public Overrides Function GetSoftwareFileType() As String
        Return "Microzone Application"
    End Function

End Class
End Namespace
