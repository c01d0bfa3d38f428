' Defines the Mn device node, which sets its device type and narrows the inherited
' AsdDipSwitchAddress property to integers 0 to 7. Its property definitions are built once, on
' first read, into a Shared list used by every Mn instance: the base definitions are added first,
' then the range is changed on the definition found by name.
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Projects


Namespace Node.Devices.Asd
Public Class VeltaLiaAsdMnDeviceNode
    Inherits VeltaLiaAsdDeviceNode

    ' Private variable to hold the property definitions for this node
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

    Public Sub New(ByVal qtProject As VeltaLiaProject)
        MyBase.New(qtProject)
        AsdDeviceType.Value = VeltaLiaAsdDeviceType.Mn
    End Sub

    ' Return the property definitions for this node
    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
        Get
            ' The Shared field belongs to this class, so Mn keeps its own cached list apart from
            ' other node types.
            If mvarNodePropertyDefinitions Is Nothing Then
                mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList()
                InitializePropertyDefinitions(mvarNodePropertyDefinitions)
            End If

            Return mvarNodePropertyDefinitions
        End Get
    End Property

    ' Initialize the property definitions for this node
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
        MyBase.InitializePropertyDefinitions(listDefinitions)

        ' Relies on the base call having added AsdDipSwitchAddress; the result is used with no
        ' Nothing check.
        Dim propdfn As VeltaLiaNodePropertyDefinition = listDefinitions.FindByPropertyName("AsdDipSwitchAddress")
        propdfn.FormatInfo.SetIntegerRange(0, 7)
    End Sub

End Class
End Namespace
