''' <summary>
''' Defines the portions of the terminal shape that can be used as an alignment reference for a shape or a node reference
''' on a terminal shape
''' </summary>
''' <remarks>
''' OutsideX = The outside end of the terminal refererence line in an L/R orientation (Lft side = Left, Rgt side = Right)
''' InsideX = The inside end of the terminal refererence line in an L/R orientation (Lft side = Right, Rgt side = Left)
''' OutsideY = The outside end of the terminal refererence line in a T/B orientation
''' InsideY = The inside end of the terminal refererence line in a T/B orientation
''' </remarks>
Public Enum DsUcTerminalSection

  ''' <summary>
  ''' = The outside end of the terminal refererence line in an L/R orientation
  ''' </summary>
  Left

  ''' <summary>
  ''' = The inside end of the terminal refererence line in an L/R orientation
  ''' </summary>
  Right

  ''' <summary>
  ''' = The middle end of the terminal refererence line in an L/R orientation
  ''' </summary>
  MidX

  ''' <summary>
  ''' = The middle end of the terminal refererence line in an T/B orientation
  ''' </summary>
  MidY

  ''' <summary>
  ''' = The outside end of the terminal refererence line in a T/B orientation
  ''' </summary>
  Top

  ''' <summary>
  ''' = The inside end of the terminal refererence line in a T/B orientation
  ''' </summary>
  Bottom

  ''' <summary>
  ''' = The top of a terminal in the X direction
  ''' </summary>
  OutsideX

  ''' <summary>
  ''' = The bottom of a terminal in the X direction
  ''' </summary>
  InsideX

  ''' <summary>
  ''' = The left of a terminal in the Y direction
  ''' </summary>
  OutsideY

  ''' <summary>
  ''' = The right of a terminal in the Y direction
  ''' </summary>
  InsideY

  ''' <summary>
  ''' = OutsideX + InsideY. For special terminals only
  ''' </summary>
  OutsideDifferential

End Enum
