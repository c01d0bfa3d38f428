' Declares a public class with no members; its Open/Close region holds no code.
Imports Aldenor.Office
Imports Aldenor.Qt.Node.Report

Public Class VeltaLiaExcelInterface


#Region "Open/Close"

#End Region

End Class
