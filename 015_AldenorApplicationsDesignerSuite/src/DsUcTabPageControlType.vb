''' <summary>
''' Defines the type of tab page control
''' </summary>
Public Enum DsUcTabPageControlType

  ''' <summary>
  ''' Unknown is 0. Members are numbered by position, so inserting one shifts every later value.
  ''' </summary>
  Unknown

  ''' <summary>
  ''' A checkbox
  ''' </summary>
  CheckBox

  ''' <summary>
  ''' A combobox
  ''' </summary>
  ComboBox

  ''' <summary>
  ''' A label
  ''' </summary>
  Label

  ''' <summary>
  ''' A NumericUpDown
  ''' </summary>
  NumericUpDown

  ''' <summary>
  ''' Radiobuttons
  ''' </summary>
  Radiobuttons

  ''' <summary>
  ''' A TextBox
  ''' </summary>
  TextBox

  ''' <summary>
  ''' Listbox
  ''' </summary>
  ListBox

  ''' <summary>
  ''' Ip address
  ''' </summary>
  IpAddress

End Enum
