' Declares the LogicBlocks class in the PmToBeMoved namespace; it has no members.
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Niagara
Imports System.Xml.XmlDocument

Namespace PmToBeMoved
Public Class LogicBlocks

End Class
End Namespace
