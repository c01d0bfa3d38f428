''' <summary>
''' Terminal block of a controller part, read from XML and drawn on the left or right side of the
''' controller.
''' </summary>
Public Interface IDsUcTerminal

    ''' <summary>
    ''' Unique identifier
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property TerminalID As String

    ''' <summary>
    ''' Text to be displayed inside the terminal block
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property TerminalText As String

    ''' <summary>
    ''' Left or Right
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property TerminalSide As DsUcTerminalSide

    ''' <summary>
    ''' X location where terminal block will be drawn on developer panel
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property TerminalLeft As Double

    ''' <summary>
    ''' Y location where terminal block will be drawn on developer panel
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property TerminalTop As Double

    ''' <summary>
    ''' Type of terminal both type determines size, location, number of
    ''' entry points, color etc.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property TerminalType As DsUcTerminalType

    ''' <summary>
    ''' Reference to assigned xml node
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property xmlTerminal() As System.Xml.XmlElement

    Property TerminalWidth As Double

    Property TerminalHeight As Double

    Property Ordinal As Integer

    ''' <summary>
    ''' Read-only, so each implementation decides whether the terminal is drawn rotated.
    ''' </summary>
    ReadOnly Property Rotate90 As Boolean

    ''' <summary>
    ''' Side, Top and Left are ByRef, so changes the implementation makes are seen by the caller.
    ''' The sizes are passed by value.
    ''' </summary>
    Sub LoadFromXML(ByRef Side As DsUcTerminalSide, ByRef Top As Double, ByRef Left As Double,
                           TerminalHeight As Double, TerminalWidth As Double, ControlHeight As Double, ControlWidth As Double)

    ''' <summary>
    ''' Returns one coordinate of the terminal for the section given.
    ''' </summary>
    Function GetTMNLCoordinate(ByVal TerminalSection As DsUcTerminalSection) As Double

    Function GetSideMultiplier() As Integer

End Interface
