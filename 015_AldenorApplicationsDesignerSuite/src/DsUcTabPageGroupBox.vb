' Creates the GroupBox as soon as the item is constructed, docked as requested and kept in
' MyBase.Control. Its name joins ID and NameSuffix with "_", so ID "grpMain" with suffix "1" gives
' "grpMain_1".
Imports System.Windows.Forms
Imports System

Imports Aldenor.Types

#Region "DsUcTabPageGroupBox Class"
''' -----------------------------------------------------------------------------
''' <summary>
''' Groupbox containers are used to organize controls on a tabpage
''' </summary>
''' <remarks></remarks>
''' -----------------------------------------------------------------------------
Public Class DsUcTabPageGroupBox
    Inherits DsUcTabPageControl
    Public Sub New(ByVal strID As String, ByVal strNameSuffix As String, ByVal strText As String, ByVal intDock As DockStyle)
        MyBase.New(strID, strNameSuffix, strText)

        Dim grp As New GroupBox
        grp.Name = String.Format("{0}_{1}", ID, NameSuffix)
        grp.Text = strText
        grp.Dock = intDock
        MyBase.Control = grp
    End Sub
End Class
#End Region
