' Lets any ComboBox call GetSelectedSwListBoxItemEnumValue as its own method, forwarding to
' SwComboBox's shared version.
Imports System.Runtime.CompilerServices
Imports Aldenor.Windows.Forms

Public Module SwComboBoxExtensions
    <Extension()>
    Public Function GetSelectedSwListBoxItemEnumValue(Of T)(cbx As ComboBox) As T
        Return SwComboBox.GetSelectedSwListBoxItemEnumValue(Of T)(cbx)
    End Function
End Module
