Public Enum DsUcDecorationType
    ''' <summary>
    ''' Unknown is 0. Members are numbered by position, so inserting one shifts the value of
    ''' every later member.
    ''' </summary>
    Unknown
    Bubble
    Broom
    ControlPanel
    CornerCrosshairCircles
    DConn
    DipSwitch
    Graphic
    InfoTable
    Jumper
    Label
    Line
    LinkedLabel
    ManualVariable
    PolyLine
    Pos3Switch
    Rectangle
    Resistor
    RJ11
    RS232
    RS485
    RS485Screws
    Wishbone
    PBSHead
    DoublePBSHead
    NCNO 'Contact Sym - NC & NO positions
    Table
    UsbSymbol 'New USB Port
    UsbPort 'Old USB Port
    XMenLogo
End Enum
