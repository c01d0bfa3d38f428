' Table-style editor helper deriving from VeltaLiaDxBase that holds a property value object
' describing the table entries and a reference to the grid editor that shows them. A borderless
' SwForm holding one text area is created lazily and shared by all instances. ResetData clears the
' property value object but keeps the grid reference.
Imports Aldenor.Windows.Forms
Imports Aldenor.Forms
Imports Aldenor.Controls
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Property


Namespace Dx
Public Class VeltaLiaDxTable
    Inherits VeltaLiaDxBase
    Implements VeltaLiaDxEditorInterface   ' this gives the property access to the user editor's table

#Region "Member variables"

    Private mvarTableNodePropertyValue As VeltaLiaNodePropertyValueObject  ' this object contains the references to the property ids and propertyvalues to create the table entries 
    Private mvarDataGridView As SwDataGridViewEditor

    ''' <summary>
    ''' Shared by every instance and built at most once, by CreateStaticFormTable.
    ''' </summary>
    Private Shared mvarStaticFormTable As SwForm

#End Region


#Region "Constructors"
    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(ByVal parentnodeproperty As Node.Base.VeltaLiaNodeProperty)
        MyBase.New(parentnodeproperty)
    End Sub

    Public Sub New(ByVal parentnodeproperty As Node.Base.VeltaLiaNodeProperty, ByVal dxeditortype As EditorTypes, ByVal showagain As Boolean)
        MyBase.New(parentnodeproperty, dxeditortype, showagain)
    End Sub

    Public Sub New(ByVal parentnodeproperty As Node.Base.VeltaLiaNodeProperty, ByVal dxeditortype As EditorTypes)
        MyBase.New(parentnodeproperty, dxeditortype)
    End Sub


#End Region

#Region "Shared methods"
    Friend Shared Sub CreateStaticFormTable()
        Dim StaticTextArea As SwUserControlTextArea


        ' The Nothing check means only the first call builds the form; later calls reuse it.
        If mvarStaticFormTable Is Nothing Then
            mvarStaticFormTable = New SwForm()
            mvarStaticFormTable.FormBorderStyle = FormBorderStyle.None

            ' Create a rich textbox control for use when user presses F2
            StaticTextArea = New SwUserControlTextArea()
            ' With no border, the form's Height and Width equal its client area, so a text area
            ' placed at 0,0 with that size covers the form completely at creation.
            With StaticTextArea
                .Left = 0
                .Top = 0
                .Height = mvarStaticFormTable.Height
                .Width = mvarStaticFormTable.Width
            End With
            mvarStaticFormTable.Controls.Add(StaticTextArea)
        End If

    End Sub
#End Region


#Region "Properties"
    Friend Property DataGridView() As SwDataGridViewEditor
        Get
            Return mvarDataGridView
        End Get
        Set(ByVal value As SwDataGridViewEditor)
            mvarDataGridView = value


        End Set
    End Property

    Public Property TableNodePropertyValue() As VeltaLiaNodePropertyValueObject
        Get
            Return mvarTableNodePropertyValue
        End Get
        Set(ByVal value As VeltaLiaNodePropertyValueObject)
            mvarTableNodePropertyValue = value
        End Set
    End Property

#End Region

#Region "Overriden SwDsBase Methods"
    ''' <summary>
    ''' Only the table value object is cleared; mvarDataGridView keeps its reference across resets.
    ''' </summary>
    Public Overrides Sub ResetData()
        MyBase.ResetData()
        mvarTableNodePropertyValue = Nothing

    End Sub

#End Region
    Public Overrides Sub SetEditorOriginalValue()

    End Sub

    Public Function GetFinalValueString() As String Implements VeltaLiaDxEditorInterface.GetFinalValueString

    End Function

End Class
End Namespace
