''' <summary>
''' Numbered by position from Unknown = 0, so inserting or reordering members changes the numeric
''' value of every later member.
''' </summary>
Public Enum DsUcPointClass
  ''' <summary>
  ''' Point class is unknown
  ''' </summary>
  Unknown
  ''' <summary>
  ''' Regular two terminal point class that is not common, chassis or 4 terminal
  ''' </summary>
  TwoTerminal
  ''' <summary>
  ''' Two terminal up/down point class
  ''' </summary>
  TwoTerminalUpDown
  ''' <summary>
  ''' Two terminal up/down point class
  ''' </summary>
  TwoTerminalUpDownAngled
  ''' <summary>
  ''' Two terminal up/down point class that has a slide (RKH-Sulcia linear reset)
  ''' </summary>
  TwoTerminalUpDownWithSlide
  ''' <summary>
  ''' General class for two terminal points with two terminals up and one terminal down
  ''' </summary>
  SelectTwoOfThreeUpDown
  ''' <summary>
  ''' Represents a 4 terminal point class or specific 5 terminal point classes
  ''' </summary>
  FourTerminalUpDown
  ''' <summary>
  ''' Point class represents comm point with terminal pairs "from" and "to"
  ''' </summary>
  CommFromToUpDown
  ''' <summary>
  ''' Points in the this class have chassis terminals as one terminal in the set
  ''' </summary>
  UpDown
  ''' <summary>
  ''' Specialized point class that has a one or two resistors and only two terminals - + and variable
  ''' </summary>
  TwoTerminalResistor
  ''' <summary>
  ''' A two terminal point that has a termination resistor (Honeywell Terminator I/P)
  ''' </summary>
  TwoTerminalTerminator
  ''' <summary>
  ''' Regular two terminal point class that is not common, chassis or 4 terminal and has
  ''' its second terminal to the left or right
  ''' </summary>
  TwoTerminalLeftRight
  ''' <summary>
  ''' General class for two terminal points with two terminals one side and one terminal on the other side
  ''' </summary>
  SelectTwoOfThreeLeftRight
  ''' <summary>
  ''' A dynamic terminal point class where any type of terminals can be added to the chassis depending on whenter or
  ''' not it has a 1027 decoder board connected.
  ''' </summary>
  DynamicLabel
  ''' <summary>
  ''' Points in the this class have chassis terminals as one terminal in the set
  ''' </summary>
  LeftRight
  ''' <summary>
  ''' Point class represents comm point with terminal pairs "from" and "to"
  ''' </summary>
  CommFromToLeftRight
  ''' <summary>
  ''' Points in the this class have chassis terminals as one terminal in the set and have 4 or more
  ''' terminals
  ''' </summary>
  SmartSensorLeftRight
  ''' <summary>
  ''' Points in this class have terminals labled P and P- instead of + and - or A and B
  ''' </summary>
  PneumaticLeftRight
  ''' <summary>
  ''' These members have no explicit values either, so they too depend on their position in the
  ''' list.
  ''' </summary>
  TwoTerminalPneumaticUpDown
  TwoTerminalPneumaticLeftRight
  ''' <summary>
  ''' Specialized point class with four terminals down the left side and as many active terminals as are associated with the
  ''' Activation panel that the point is assigned to
  ''' </summary>
  FourTerminalLeftRight
  ''' <summary>
  ''' Points in the this class have chassis terminals as one terminal in the set
  ''' </summary>
  SmartSensorUpDown

  ''' <summary>
  ''' Added after SmartSensorUpDown, so they take the highest values; new members appended below
  ''' leave existing values unchanged.
  ''' </summary>
  ManyTerminalLeftRight
  ManyTerminalUpDown
End Enum
