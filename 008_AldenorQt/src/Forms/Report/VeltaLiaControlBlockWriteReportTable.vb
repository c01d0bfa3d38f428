' Empty report-table user control deriving from SwUserControl; it adds no members or behaviour of
' its own beyond its base.
Imports Aldenor.Qt.Node.Report
Imports Aldenor.Qt.Report

Namespace Forms.Report
Public Class VeltaLiaControlBlockWriteReportTable
    Inherits Aldenor.Controls.SwUserControl

#Region " Enumerations"


#End Region

#Region "Member Variables"


#End Region


#Region "Constructors"


#End Region


#Region "Properties"

#End Region


#Region "Overrides"


#End Region


#Region "SwFormUserControlQtInterface Methods"

#End Region
End Class
End Namespace
