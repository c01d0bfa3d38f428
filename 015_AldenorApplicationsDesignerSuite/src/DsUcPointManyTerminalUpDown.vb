''' <summary>
''' Draws a point that joins any number of terminals, each with its own show formula. LoadFromXml
''' reads semicolon-separated terminal IDs and show formulas, orders both lists by terminal
''' position, and sets the first terminal as TerminalA and the point height from the terminal count
''' before the base load runs. After the base load, both lists are reversed when the point bends
''' left. Position ranks a terminal against the stored IDs.
''' </summary>
Public Class DsUcPointManyTerminalUpDown
    Inherits DsUcPointTwoTerminalUpDown

#Region " Properties "
    '*******************************************************************************
    '* Property   : TerminalIDs
    '* Purpose    : Stores the point terminal IDs
    '* Value      : List(Of String)
    '*******************************************************************************
    Public Property TerminalIDs As New List(Of String)

    '*******************************************************************************
    '* Property   : ShowFormulas
    '* Purpose    : Stores the point show formulas
    '* Value      : List(Of String)
    '*******************************************************************************
    Public Property ShowFormulas As New List(Of String)

    '*******************************************************************************
    '* Property   : Terminal
    '* Purpose    : Returns the terminal with the given ID
    '* Value      : DsUcTerminalBase
    '*******************************************************************************
    Public ReadOnly Property Terminal(ByVal strTerminalID As String) As DsUcTerminalBase
        Get
            ' An empty ID returns Nothing without searching the controller.
            If strTerminalID = String.Empty Then
                Return Nothing
            Else
                Return Controller.Terminals.FindTerminalByID(strTerminalID)
            End If
        End Get
    End Property
#End Region

#Region " Constructors "
    '*******************************************************************************
    '* Procedure:   New
    '* Purpose:     Default Constructor
    '* Parameter:   Empty
    '* Returns:     Empty
    '* Exceptions:
    '*******************************************************************************
    Public Sub New()
    End Sub

#End Region

#Region " Methods : Public "
    '*******************************************************************************
    '* Procedure:   LoadFromXml
    '* Purpose:     Load data from xml
    '* Parameter:   xmlPoint As XmlElement - Point XML
    '* Returns:     Empty
    '* Exceptions:
    '*******************************************************************************
    Public Overrides Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement, ByVal ptPrevious As DsUcPoint)

        Dim strTerminals As String = Aldenor.Xml.SwXml.GetAttributeString(xmlPoint, "Terminals", "")

        ' A point with no terminal list is rejected before anything is changed.
        If strTerminals = String.Empty Then Throw New System.Xml.XmlException("The point element has no Terminals attribute.")

        Dim strIDs() As String = strTerminals.Split(";"c)
        ' Holds two copies of the left positions because each Array.Sort reorders its key array in
        ' place, and the second sort needs the original order again.
        Dim iPositions(strIDs.Length - 1) As Double
        Dim iPositions2(strIDs.Length - 1) As Double
        Dim iCount As Integer

        For iCount = 0 To strIDs.Length - 1
            With Me.[Terminal](strIDs(iCount))
                iPositions(iCount) = .TerminalLeft
                iPositions2(iCount) = .TerminalLeft
            End With
        Next

        ' Sorts the IDs by terminal left edge, e.g. "T3;T1" with lefts 2.0 and 0.5 becomes
        ' "T1;T3".
        Array.Sort(iPositions, strIDs)
        Call TerminalIDs.Clear()
        Call TerminalIDs.AddRange(strIDs)

        Dim ShowFormulas() As String = Aldenor.Xml.SwXml.GetAttributeString(xmlPoint, "ShowFormulas", "").Split(";"c)
        ' Pads or truncates the formulas to one per terminal. Padded entries are Nothing, which
        ' compares equal to an empty string below and so becomes "True".
        Array.Resize(ShowFormulas, strIDs.Length)
        Array.Sort(iPositions2, ShowFormulas)
        Call Me.ShowFormulas.Clear()
        Call Me.ShowFormulas.AddRange(ShowFormulas)

        For iCount = 0 To Me.ShowFormulas.Count - 1
            If Me.ShowFormulas(iCount) = String.Empty Then Me.ShowFormulas(iCount) = "True"
            ' Registers each show formula after empty ones default to always visible.
            Call Me.GetFormula(Me.ShowFormulas.Item(iCount))
        Next

        If TerminalIDs.Count > 0 Then Me.TerminalAID = TerminalIDs.Item(0)
        ' Height is one less than the terminal count; both this and TerminalAID are set before the
        ' base load, which reads the rest of the point.
        Me.PointHeight = TerminalIDs.Count - 1
        MyBase.LoadFromXml(xmlPoint, ptPrevious)

        ' LineBend is checked only after the base load has run, and both lists are reversed
        ' together to keep each formula paired with its terminal.
        If Me.LineBend = DsUcPointLineBend.Left Then Me.TerminalIDs.Reverse()
        If Me.LineBend = DsUcPointLineBend.Left Then Me.ShowFormulas.Reverse()
    End Sub

#End Region

#Region " Methods : Private "
    Private Function Position(ByVal term1 As DsUcTerminalBase) As Integer

        For Each strTermID As String In Me.TerminalIDs
            Dim term2 As DsUcTerminalBase = Me.[Terminal](strTermID)

            ' The terminal itself is skipped, so the result is the number of other terminals
            ' LeftTerminal ranks as term1 under the current bend, from 0 up.
            If term1 Is term2 Then
            ElseIf term1 Is LeftTerminal(term1, term2, Me.LineBend) Then
                Position += 1
            End If

        Next
        Return Position
    End Function

#End Region

End Class
