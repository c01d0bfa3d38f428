' Holds references to one LCM device's XML element and its poll-always and poll-on-demand
' elements; every field starts as Nothing until assigned.
Option Strict On
Option Explicit On

Imports System.Xml

Namespace Node.Devices.Niagara

    Public Class VeltaLiaNiagaraStationLcmInfo
        Public XmlLcmDevice As XmlElement
        Public XmlLcmPollAlways As XmlElement
        Public XmlLcmPollOnDemand As XmlElement

        Public Sub New()
            Me.XmlLcmDevice = Nothing
            Me.XmlLcmPollAlways = Nothing
            Me.XmlLcmPollOnDemand = Nothing
        End Sub

    End Class

End Namespace
