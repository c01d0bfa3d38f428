' Wraps a reqflt-valued editor around a combo box and a value set, both handed in from outside
' through the combo box interface. The combo box arrives through the write-only EditorComboBox
' property and the value set through AddListEditorValueSet. AddComboBoxValues then fills the combo
' box with one RichTextBox per current reqflt value. GetFinalValueString turns the editor's value
' object back into text using the stored value set's list of values. ResetData drops both
' references, so both must be supplied again before either of those methods is used.
Imports Aldenor.Windows.Forms
Imports Aldenor.Csv
Imports Aldenor.Reqflt
Imports Aldenor.Qt.Node.Property

Namespace Dx
Public Class VeltaLiaDxColReqflt
    Inherits VeltaLiaDxBase
    Implements VeltaLiaDxComboBoxEditorInterface  ' this gives the property access to the user editor's combobox


#Region "Member variables"
    ''' <summary>
    ''' Set only through the write-only EditorComboBox property; it must be assigned before
    ''' AddComboBoxValues runs.
    ''' </summary>
    Private mvarComboBoxEditorControl As ComboBox
    ''' <summary>
    ''' Supplies the list of values that GetFinalValueString passes to the converter, so it must be
    ''' added before that call.
    ''' </summary>
    Private mvarListEditorValueSet As Node.Base.VeltaLiaNodeValueSet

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

#Region "Properties"


    Public WriteOnly Property EditorComboBox() As System.Windows.Forms.ComboBox Implements VeltaLiaDxComboBoxEditorInterface.EditorComboBox
        Set(ByVal value As System.Windows.Forms.ComboBox)
            mvarComboBoxEditorControl = value
        End Set
    End Property

    Public Sub AddListEditorValueSet(ByVal valueset As Node.Base.VeltaLiaNodeValueSet) Implements VeltaLiaDxComboBoxEditorInterface.AddListEditorValueSet
        mvarListEditorValueSet = valueset
    End Sub

#End Region

#Region "SwDsBase Methods"
    Public Overrides Sub ResetData()
        MyBase.ResetData()
        ' Clearing both references after the base reset keeps a reused instance from holding the
        ' previous combo box or value set.
        mvarComboBoxEditorControl = Nothing
        mvarListEditorValueSet = Nothing
    End Sub

#End Region


#Region "VeltaLiaDxComboBoxEditorInterface Methods"
    Public Function GetFinalValueString() As String Implements VeltaLiaDxComboBoxEditorInterface.GetFinalValueString
        ' We need to convert the valueobject to a string
        Dim reqfltcontent As Node.Base.VeltaLiaNode  'we will need the content of the reqflt to decode the value object
        ' first get the final valueobject
        Dim valueobject As Reqflt.SwReqflt
        Dim valuestring As String = ""

        ' TryCast gives Nothing when the editor value is not a SwReqflt, so the converter then
        ' receives Nothing instead of this line raising a cast error.
        valueobject = TryCast(DxEditor.EditorValue, SwReqflt)
        ' now convert the reqflt to a string note the connectreqfltstringtosourcebytext should be false
        valuestring = Csv.SwCsv.ConvertReqfltvalueobjectToValueString  _
            (valueobject, Reqflt.SwColReqfltValuesOwn.SourceByTypes.Text, _
             mvarListEditorValueSet.ListOfValues)

        Return valuestring
    End Function


    Public Sub AddComboBoxValues(ByVal colreqfltvaluesown As Reqflt.SwColReqfltValuesOwn) Implements VeltaLiaDxComboBoxEditorInterface.AddComboBoxValues
        Dim colreqfltvalues As Reqflt.SwColReqfltValues
        Dim reqfltvalue As Reqflt.SwReqfltValue
        Dim rtextbox As RichTextBox

        ' Only the owned set's current values are listed; each becomes a RichTextBox item, in
        ' collection order, appended after any items already in the combo box.
        colreqfltvalues = colreqfltvaluesown.CurrentColReqfltValues()

        With mvarComboBoxEditorControl
            For Each reqfltvalue In colreqfltvalues
                rtextbox = reqfltvalue.ConvertTextSourceToRichTextbox()


                mvarComboBoxEditorControl.Items.Add(rtextbox)
            Next

        End With
    End Sub

#End Region

End Class
End Namespace
