' ASD device kinds with display names from VeltaLiaEnumDescription. Unknown, Sgm2 and Rtu carry
' "*" instead of a name, and values run from 0 to 11.
Option Strict On
Option Explicit On
Option Compare Binary

Imports Aldenor.DataLayer.SwDataObjectBase
Imports Aldenor.DataLayer.SwDataObjectXmlAttributes
Imports Aldenor.DataLayer.SwUtility
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Graph

Namespace Node.Devices.Asd

  ''' <remarks>
  ''' The type includes all of the possible ASD device types, 
  ''' not just the ones in an ASD.
  ''' </remarks>
  Public Enum VeltaLiaAsdDeviceType
    <VeltaLiaEnumDescription("*")> Unknown = 0
    <VeltaLiaEnumDescription("Microzone II")> Zone2 = 1
    <VeltaLiaEnumDescription("PEM")> Pem = 2
    <VeltaLiaEnumDescription("Microflo II")> Flow2 = 3
    <VeltaLiaEnumDescription("LIM")> Lim = 4
    <VeltaLiaEnumDescription("MN-FLO")> MnFlow = 5
    ''' <summary>
    ''' Mn and Hpfc take 6 and 7 implicitly after MnFlow = 5, so they do not clash with Micronet's
    ''' explicit 8.
    ''' </summary>
    <VeltaLiaEnumDescription("MN-ASDI")> Mn
    <VeltaLiaEnumDescription("MN-HPFC")> Hpfc
    <VeltaLiaEnumDescription("Micronet")> Micronet = 8
    <VeltaLiaEnumDescription("LNC Lon Device")> SimLon = 9
  <VeltaLiaEnumDescription("*")> Sgm2 = 10
  <VeltaLiaEnumDescription("*")> Rtu = 11
  End Enum

End Namespace
