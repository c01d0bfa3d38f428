' Orders ASD device elements for sorting. Each element gets a key built from a fixed rank for its
' Niagara class plus its deviceAddress property, and the comparer compares those keys. The address
' comes from the element's properties, so the sort follows the addresses stored there when it
' runs.
Imports System.Collections.Generic
Imports Aldenor.Math
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Types
Imports Aldenor.Xml


Namespace Node.Devices.Niagara
Partial Public Class VeltaLiaNiagaraXmlFile


  Public Class [Asd]

#Region " Sub-Classes "


    ' Use class name to order by type
    Public Class AsdDeviceNodeComparer
      Implements IComparer(Of Global.System.Xml.XmlElement)

      ''' <summary>
      ''' Negates the result of SwInteger.CompareBad on the two keys, so the sort runs in the
      ''' opposite direction to whatever order that call gives.
      ''' </summary>
      Public Function Compare(ByVal x As Global.System.Xml.XmlElement, ByVal y As Global.System.Xml.XmlElement) As Integer Implements IComparer(Of System.Xml.XmlElement).Compare
        Compare = -SwInteger.CompareBad(CompareValue(x), CompareValue(y))
      End Function


      Public Function CompareValue(ByVal x As Global.System.Xml.XmlElement) As Integer
        Dim strClass As String
        Dim intAddress As Integer
        Dim intCompareValue As Integer
        Dim xmlProperties As Global.System.Xml.XmlElement

        ' Assigned address is not accessible until after the devices are moved
        strClass = Node.GetClass(x)
        xmlProperties = Node.GetProperties(x)

        ' 1 is passed as the default value for this property lookup.
        intAddress = SwXml.XmlProperties.GetPropertyInteger(xmlProperties, "deviceAddress", 1)

        ' Class rank outweighs the address. A PEM at address 5 gives 2*10000+5 = 20005, and a
        ' Zone2 at address 40 gives 10040.
        intCompareValue = ClassOrder(Node.GetClass(x)) * 10000 + intAddress
        Return intCompareValue
      End Function


      ''' <summary>
      ''' Ranks leave gaps (1-4, 10, 20-21), and every unlisted class shares 99, so unknown classes
      ''' get the highest keys and group together.
      ''' </summary>
      Public Function ClassOrder(ByVal strClassName As String) As Integer
        Select Case strClassName
          Case "tridiumx.ibsAsd.devices.zone2.IbsAsdZone2"
            Return 1
          Case "tridiumx.ibsAsd.devices.pem.IbsAsdPEM"
            Return 2
          Case "tridiumx.ibsAsd.devices.lim.IbsAsdLIM"
            Return 3
          Case "tridiumx.ibsAsd.devices.flow2.IbsAsdFlow2"
            Return 4
          Case "tridiumx.ibsAsd.devices.mn2k.IbsAsdMN2k"
            Return 10
          Case "tridiumx.ibsAsd.devices.mnhpfc.IbsAsdMnHPFC"
            Return 20
          Case "tridiumx.ibsAsd.devices.mnFlow.IbsAsdMnFlow"
            Return 21
          Case Else
            Return 99
        End Select
      End Function


    End Class '===========================================================


#End Region ' Sub-Classes

  End Class

End Class
End Namespace
