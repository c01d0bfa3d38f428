''' <summary>
''' Form class with no members or behavior of its own here.
''' </summary>
Public Class frmSwMultiColumnDropDownList

End Class
