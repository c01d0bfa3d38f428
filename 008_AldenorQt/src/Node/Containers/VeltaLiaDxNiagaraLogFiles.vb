' Declares two thin subclasses of the generic VeltaLiaDxEnum base, one per enumeration; only the
' log collection mode type adds constructors.
Option Strict On
Option Explicit On 

Imports Aldenor.Qt.Base
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile

Namespace Node.Containers
Public Class VeltaLiaDxPmcProjectType
    Inherits VeltaLiaDxEnum(Of VeltaLiaPmcProjectType)
End Class

Public Class VeltaLiaDxLogCollectionMode
    Inherits VeltaLiaDxEnum(Of Logs.LogCollectionMode)

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Assigns Value after MyBase.New has run, so the instance holds the supplied mode.
    ''' </summary>
    Sub New(ByVal intCollectionMode As Logs.LogCollectionMode)
        MyBase.New()
        Me.Value = intCollectionMode
    End Sub

End Class

End Namespace
