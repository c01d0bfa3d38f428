Option Strict On
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks


#Region " Asd Block Attribute Collection Base class "
''' <summary>
''' Inherits VeltaLiaAsdBlockAttributeList, not the generated base, and adds nothing to it.
''' </summary>
Public Class PmAsdBlockAttributeCollection
    Inherits VeltaLiaAsdBlockAttributeList
End Class
#End Region
