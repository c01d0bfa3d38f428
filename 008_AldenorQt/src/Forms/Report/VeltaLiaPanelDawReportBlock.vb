' Report block panel user control deriving from SwUserControl that declares document-type (None,
' Excel, Word) and data-mode enumerations, with no members that use them.
Imports Aldenor.Qt.Node.Report
Imports Aldenor.Qt.Dx.VeltaLiaDxBase
Imports Aldenor.Qt.UI.Tree

Namespace Forms.Report
Public Class VeltaLiaPanelDawReportBlock
    Inherits Aldenor.Controls.SwUserControl

#Region " Enumerations"

    Public Enum DocumentTypes
        None
        Excel
        Word
    End Enum

    Public Enum DataModeTypes
        None
        ValueObject
        BlockTable
    End Enum

#End Region

#Region "Member Variables"


#End Region

#Region "Constructors"

#End Region

#Region "Properties"



#End Region

#Region "Overrides"


#End Region

#Region "Methods"


#End Region


End Class
End Namespace
