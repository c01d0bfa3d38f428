' Report word block user control that fulfils the container interface by declaring its
' DimensionsChanged event and a BringToFront that calls the base.
Imports Aldenor.Qt.Node.Report
Imports Aldenor.Qt.Report

Namespace Forms.Report
''' <summary>
''' Report word block container. DimensionsChanged and BringToFront satisfy
''' VeltaLiaDxContainerControlInterface.
''' </summary>
Public Class VeltaLiaControlBlockWriteReportWord
    Inherits Aldenor.Controls.SwUserControl
    Implements Dx.VeltaLiaDxContainerControlInterface 

#Region " Enumerations"

    Public Enum DataModeTypes
        None
        Value
        BlockTable
    End Enum

#End Region

#Region "Member Variables"
    Public Event DimensionsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements Dx.VeltaLiaDxContainerControlInterface.DimensionsChanged

#End Region

#Region "Constructors"

#End Region

#Region "Properties"

#End Region


#Region "Overrides"


#End Region

#Region "Interface implementation"

    ''' <summary>
    ''' Shadows hides the inherited BringToFront so this method can carry the Implements clause
    ''' while still running the base behaviour.
    ''' </summary>
    Public Shadows Sub BringToFront() Implements Dx.VeltaLiaDxContainerControlInterface.BringToFront
        MyBase.BringToFront()
    End Sub
#End Region

End Class
End Namespace
