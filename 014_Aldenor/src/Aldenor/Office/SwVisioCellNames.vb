' Builds the name strings for Visio ShapeSheet cells, which callers pass to Visio when they read
' or write a cell. Fixed cell names are string constants, grouped in nested classes by area: text,
' shape geometry and locks, event handlers. Indexed cells are built by shared functions that join
' a prefix, the index and a suffix. No function checks its index, so zero or negative numbers come
' back as-is. Nothing holds state, and the functions can be called in any order.
Imports Microsoft.Office.Interop.Visio
Imports Microsoft.Office.Interop

Namespace Aldenor.Office

''' <summary>
''' Cell names used in Visio
''' </summary>
''' <remarks></remarks>
Public Class SwVisioCellNames

#Region "Arrays"
  ''' <summary>
  ''' Names a group of Shape Data cells that share one prefix and act as an array, with one cell per
  ''' element plus a cell that holds the count.
  ''' </summary>
  Public Class CellArray

    ''' <summary>
    ''' The index goes after an underscore, so prefix "Port" with index 3 gives "Prop.Port_3".
    ''' </summary>
    Public Shared Function CellArrayRef(ByVal strPropCellPrefix As String, intIndex As Integer) As String
      Return "Prop." & strPropCellPrefix & "_" & intIndex.ToString()
    End Function

    ''' <summary>
    ''' The count cell shares the element prefix, so "Port" gives "Prop.Port_Count" and sits beside
    ''' "Prop.Port_1", "Prop.Port_2" and so on.
    ''' </summary>
    Public Shared Function CellArrayLength(ByVal strPropCellPrefix As String) As String
      Return "Prop." & strPropCellPrefix & "_Count"
    End Function

  End Class
#End Region

#Region "Text Elements"

  Public Class Text
    Public Const FontIndex As String = "Char.Font"
    Public Const FontSize As String = "Char.Size"
    Public Const FontStyle As String = "Char.Style"
    Public Const HideText As String = "HideText"
    Public Const LeftMargin As String = "LeftMargin"
    Public Const RightMargin As String = "RightMargin"
    Public Const TopMargin As String = "TopMargin"
    Public Const BottomMargin As String = "BottomMargin"

    Public Const TextField As String = "Fields.Value"

    ''' <summary>
    ''' The tab index is appended with no brackets, so 2 gives "Tabs.Y2", and TabAlignment(2) gives
    ''' "Tabs.A2" for the same tab.
    ''' </summary>
    Public Shared Function TabPosition(ByVal intTabIndex As Integer) As String
      Return "Tabs.Y" & intTabIndex.ToString
    End Function

    Public Shared Function TabAlignment(ByVal intTabIndex As Integer) As String
      Return "Tabs.A" & intTabIndex.ToString
    End Function

    ''' <summary>
    ''' When no paragraph is given it defaults to 1, which gives "Para.HorzAlign1".
    ''' </summary>
    Public Shared Function HorizontalAlignment(Optional ByVal intParagraphNumber As Integer = 1) As String
      Return "Para.HorzAlign" & intParagraphNumber.ToString
    End Function
  End Class

#End Region

#Region "Shape Attributes"
  Public Class Shape

    Public Const Width As String = "Width"
    Public Const Height As String = "Height"
    Public Const PinX As String = "PinX"
    Public Const PinY As String = "PinY"
    Public Const LocPinX As String = "LocPinX"
    Public Const LocPinY As String = "LocPinY"
    Public Const NoObjHandles As String = "NoObjHandles"
    Public Const NoCtlHandles As String = "NoCtlHandles"
    Public Const NoAlignBox As String = "NoAlignBox"
    Public Const LockSelect As String = "LockSelect"
    Public Const LockMoveX As String = "LockMoveX"
    Public Const LockMoveY As String = "LockMoveY"
    Public Const SelectMode As String = "SelectMode"

    Public Const LinePattern As String = "LinePattern"
    Public Const LineColor As String = "LineColor"
    Public Const FillForegrnd As String = "FillForegnd"
    Public Const FillPattern As String = "FillPattern"

  End Class

#End Region

#Region "Context Menus"
  ''' <summary>
  ''' All four functions use the bracketed index form, so the same number addresses one action row
  ''' across its cells: 4 gives "Actions.Menu[4]" and "Actions.Action[4]".
  ''' </summary>
  Public Class Actions

    Public Shared Function Menu(ByVal intActionIndex As Integer) As String
      Return "Actions.Menu[" & intActionIndex.ToString & "]"
    End Function

    Public Shared Function Action(ByVal intActionIndex As Integer) As String
      Return "Actions.Action[" & intActionIndex.ToString & "]"
    End Function

    Public Shared Function ButtonFace(ByVal intActionIndex As Integer) As String
      Return "Actions.ButtonFace[" & intActionIndex.ToString & "]"
    End Function

    Public Shared Function BeginGroup(ByVal intActionIndex As Integer) As String
      Return "Actions.BeginGroup[" & intActionIndex.ToString & "]"
    End Function
  End Class
#End Region

#Region "Events Handlers"
  Public Class Events
    Public Const EventDblClick As String = "EventDblClick"
    Public Const EventDrop As String = "EventDrop"

  End Class
#End Region

#Region "Controls"
  Public Class Controls

    ''' <summary>
    ''' X and Y use the unbracketed form, so 1 gives "Controls.X1".
    ''' </summary>
    Public Shared Function X(ByVal intControlIndex As Integer) As String
      Return "Controls.X" & intControlIndex.ToString
    End Function

    Public Shared Function Y(ByVal intControlIndex As Integer) As String
      Return "Controls.Y" & intControlIndex.ToString
    End Function

    ''' <summary>
    ''' Here the index is joined with &amp; without ToString, and VB converts it to the same digits,
    ''' so 1 gives "Controls.Xcon[1]".
    ''' </summary>
    Public Shared Function XBehavior(ByVal intControlIndex As Integer) As String
      Return "Controls.Xcon[" & (intControlIndex) & "]"
    End Function

    Public Shared Function YBehavior(ByVal intControlIndex As Integer) As String
      Return "Controls.Ycon[" & (intControlIndex) & "]"
    End Function

    Public Shared Function XDynamics(ByVal intControlIndex As Integer) As String
      Return "Controls.Xdyn[" & (intControlIndex) & "]"
    End Function

    Public Shared Function YDynamics(ByVal intControlIndex As Integer) As String
      Return "Controls.Ydyn[" & (intControlIndex) & "]"
    End Function
  End Class
#End Region
End Class
End Namespace
