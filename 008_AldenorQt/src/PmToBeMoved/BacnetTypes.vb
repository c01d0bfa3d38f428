' Holds three BACnet enums. The first covers object kinds with writable, priority and Lite
' variants. The others give the poll modes Always and OnDemand, and whether an object is In or
' Out.
Option Explicit On

Imports Aldenor.Types

Namespace PmToBeMoved
Public Enum BacnetObjectType
    Unknown
    AnalogInput
    AnalogInputWritable
    AnalogOutput
    AnalogValue
    AnalogValuePriority
    BinaryInput
    BinaryInputWritable
    BinaryOutput
    BinaryValue
    BinaryValuePriority
    MultistateInput
    MultistateInputWritable
    MultistateOutput
    MultistateValue
    MultistateValuePriority
    AnalogInputLite
    BinaryInputLite
    MultistateInputLite
End Enum

Public Enum BacnetObjectPollType
    Unknown
    Always
    OnDemand
End Enum

Public Enum BacnetObjectInOutType
    None
    [In]
    Out
End Enum
End Namespace
