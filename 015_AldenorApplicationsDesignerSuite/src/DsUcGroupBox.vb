' A named WinForms group box used as a container. Its Name is built as "ID_NameSuffix" and its
' Dock is set at construction. The ID property keeps its own value and is empty until assigned.
Option Explicit On
Option Strict On
''' <summary>
''' Datenblatt: Gruppenblock-Element
''' </summary>
''' <remarks>Gruppenblock (Zielsteuerung)</remarks>
Public Class DsUcGroupBox
    Inherits GroupBox

    Private mvarID As String = String.Empty

    Public Property ID() As String
        Set(ByVal value As String)
            mvarID = value
        End Set
        Get
            Return mvarID
        End Get
    End Property

    Public Sub New(ByVal ID As String, ByVal NameSuffix As String, ByVal Text As String, ByVal Dock As DockStyle)

        Me.Name = String.Format("{0}_{1}", ID, NameSuffix)
        Me.Text = Text
        Me.Dock = Dock

    End Sub
End Class
