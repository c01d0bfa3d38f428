''' <summary>
''' Kinds of column control; ValueCombobox and ValueTextbox share the values of Combobox and
''' TextBox, so they cannot be told apart.
''' </summary>
Public Enum DsUcColumnControlTypes
    Unknown = 0
    Checkbox = 1
    Combobox = 2
    Label = 3
    NumericUpDown = 4
    Radiobuttons = 5
    TextBox = 6
    ListBox = 7
    ValueCombobox = Combobox
    NameValueCombobox = 8
    ValueTextbox = TextBox
    NameValueTextbox = 9
End Enum
