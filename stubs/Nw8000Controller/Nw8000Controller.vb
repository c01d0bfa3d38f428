' Stand-in for an NW8000 controller: its login, menus, block list and block data reports and VEO group screens, served over TCP on 127.0.0.1.
' The VEO screens show what the controller holds: the title and ATTn descriptions of its LABEL:VEOnn blocks and the points
' of VeoPoints; group 0 is the current status data. OlderRevision serves the older revision's paged VIEW EDIT DATA screens.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class Nw8000Controller

    Public Property UserName As String = "USER"
    Public Property Password As String = "PASS"
    ''' <summary>The device line of the reports: network name, device and LOCAL.</summary>
    Public Property DeviceLine As String = "NET1:GCM01:LOCAL"
    ''' <summary>Block TYPE:NAME and its attributes as NAME=VALUE.</summary>
    Public ReadOnly Property Blocks As New Dictionary(Of String, String()) From {
        {"AI:OAT", {"VALUE=72.5", "UNITS=DEG F", "INPUT=NONE"}},
        {"AI:RAT", {"VALUE=70.1", "UNITS=DEG F", "INPUT=NONE"}},
        {"DO:FAN1", {"VALUE=ON", "INPUT=AI:OAT"}},
        {"LABEL:VEO01", {"TITLE=VEO GROUP 1", "VWLVL=1", "CHLVL=2"}}}
    Public Property VeoGroupCount As Integer = 10
    ''' <summary>The point of each VEO group attribute, keyed LABEL:VEOnn:ATTn; an attribute not held is NOT DEFINED.</summary>
    Public ReadOnly Property VeoPoints As New Dictionary(Of String, String) From {
        {"LABEL:VEO01:ATT1", "AI:OAT:VALUE"}}
    ''' <summary>An older revision answers VIEW/EDIT/OVRD DATA with WHAT? and shows each group on two VIEW EDIT DATA pages.</summary>
    Public Property OlderRevision As Boolean

    Private Enum Screen
        LoggedOff
        UserName
        Password
        MainMenu
        ReportsMenu
        SendReport
        SelectBlock
        PressEsc
        SystemMenu
        DataBaseMenu
        SelectVeoGroup
        VeoAttribute
        ViewEditData
        ViewEditPage
    End Enum

    Private mvarListener As TcpListener

    ''' <summary>Listens on 127.0.0.1 (port 0 takes a free one) and returns the port; each connection is a session.</summary>
    Public Function Listen(ByVal intPort As Integer) As Integer
        mvarListener = New TcpListener(IPAddress.Loopback, intPort)
        mvarListener.Start()
        Dim thread As New Threading.Thread(Sub()
                                               Try
                                                   Do
                                                       Dim client As TcpClient = mvarListener.AcceptTcpClient()
                                                       Dim session As New Threading.Thread(Sub() Serve(client))
                                                       session.IsBackground = True
                                                       session.Start()
                                                   Loop
                                               Catch ex As SocketException
                                               Catch ex As ObjectDisposedException
                                               End Try
                                           End Sub)
        thread.IsBackground = True
        thread.Start()
        Return CType(mvarListener.LocalEndpoint, IPEndPoint).Port
    End Function

    Public Sub [Stop]()
        mvarListener.Stop()
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Dim stream As NetworkStream = client.GetStream
        Dim screen As Screen = Screen.LoggedOff
        Dim sbLine As New StringBuilder
        Dim strUser As String = String.Empty
        Dim strReport As String = String.Empty
        Dim listSelected As New List(Of String)
        Dim intGroup As Integer = 1
        Dim intAttribute As Integer = 1
        Dim intPage As Integer = 1
        Dim intLast As Integer = -1
        Dim intPending As Integer = -1

        Dim send As Action(Of String) = Sub(s)
                                            Dim abyt() As Byte = Encoding.ASCII.GetBytes(s)
                                            stream.Write(abyt, 0, abyt.Length)
                                        End Sub
        Dim showMenu As Action(Of Screen) = Sub(scr)
                                                screen = scr
                                                Select Case scr
                                                    Case Screen.MainMenu : send(vbCrLf & "MAIN MENU" & vbCrLf & "  REPORTS" & vbCrLf & "  SYSTEM" & vbCrLf & "  LOG OFF" & vbCrLf)
                                                    Case Screen.ReportsMenu : send(vbCrLf & "REPORTS MENU" & vbCrLf & "  BLOCK LIST" & vbCrLf & "  BLOCK DATA" & vbCrLf)
                                                    Case Screen.SelectBlock : send("SEL BLOCK TO REPORT:" & vbCrLf)
                                                    Case Screen.SystemMenu : send(vbCrLf & "SYSTEM MENU" & vbCrLf & "  DATA BASE" & vbCrLf)
                                                    Case Screen.DataBaseMenu : send(vbCrLf & "DATA BASE MENU" & vbCrLf & If(OlderRevision, "  VIEW EDIT DATA", "  VIEW/EDIT/OVRD DATA") & vbCrLf)
                                                    Case Screen.SelectVeoGroup
                                                        send(ChrW(27) & "[2J" & ChrW(27) & "[H" & "SELECT VEO GROUP" & vbCrLf & vbCrLf & "GROUP:" & intGroup & vbCrLf & VeoTitle(intGroup))
                                                    Case Screen.VeoAttribute
                                                        send(ChrW(27) & "[2J" & ChrW(27) & "[H" & VeoTitle(intGroup) & vbCrLf & VeoDescription(intGroup, intAttribute) & vbCrLf & "GROUP:" & intGroup & " ATTRIB:" & intAttribute & vbCrLf & VeoPoint(intGroup, intAttribute))
                                                    Case Screen.ViewEditData : send(ChrW(27) & "[2J" & ChrW(27) & "[H" & "VIEW EDIT DATA" & vbCrLf & "GROUP NUMBER:" & vbCrLf)
                                                    Case Screen.ViewEditPage : send(ViewEditPage(intGroup, intPage))
                                                End Select
                                            End Sub

        Try
            Do
                Dim intByte As Integer = If(intPending >= 0, intPending, stream.ReadByte())
                intPending = -1
                If intByte < 0 Then Exit Do
                Dim c As Char = ChrW(intByte)
                If intByte = 27 Then
                    ' ESC[x is a cursor key when its bytes follow at once; otherwise ESC is the escape key.
                    Dim timeWait As Date = Now.AddMilliseconds(200)
                    Do Until stream.DataAvailable OrElse Now > timeWait
                        Threading.Thread.Sleep(10)
                    Loop
                    Dim intNext As Integer = If(stream.DataAvailable, stream.ReadByte(), -1)
                    If intNext = AscW("["c) Then
                        Dim chKey As Char = ChrW(stream.ReadByte())
                        ' Right and Left step through groups 0 (the current status data) to VeoGroupCount and round again;
                        ' Down and Up step through a group's attributes, or through the two pages of the older revision.
                        If screen = Screen.SelectVeoGroup AndAlso chKey = "C"c Then
                            intGroup = If(intGroup >= VeoGroupCount, 0, intGroup + 1)
                            showMenu(screen)
                        ElseIf screen = Screen.SelectVeoGroup AndAlso chKey = "D"c Then
                            intGroup = If(intGroup <= 0, VeoGroupCount, intGroup - 1)
                            showMenu(screen)
                        ElseIf screen = Screen.VeoAttribute AndAlso (chKey = "B"c OrElse chKey = "A"c) Then
                            intAttribute = Math.Max(1, Math.Min(20, intAttribute + If(chKey = "B"c, 1, -1)))
                            showMenu(screen)
                        ElseIf screen = Screen.ViewEditPage AndAlso (chKey = "B"c OrElse chKey = "A"c) Then
                            intPage = If(chKey = "B"c, 2, 1)
                            showMenu(screen)
                        End If
                        Continue Do
                    End If
                    Select Case screen
                        Case Screen.UserName, Screen.Password : screen = Screen.LoggedOff
                        Case Screen.MainMenu, Screen.ReportsMenu, Screen.SystemMenu : showMenu(Screen.MainMenu)
                        Case Screen.SendReport, Screen.SelectBlock : showMenu(Screen.ReportsMenu)
                        Case Screen.PressEsc
                            listSelected.Clear()
                            showMenu(If(strReport = "BLOCK DATA", Screen.SelectBlock, Screen.ReportsMenu))
                        Case Screen.DataBaseMenu : showMenu(Screen.SystemMenu)
                        Case Screen.SelectVeoGroup : showMenu(Screen.DataBaseMenu)
                        Case Screen.VeoAttribute : showMenu(Screen.SelectVeoGroup)
                        Case Screen.ViewEditData : showMenu(Screen.DataBaseMenu)
                        Case Screen.ViewEditPage : showMenu(Screen.ViewEditData)
                    End Select
                    intPending = intNext
                    Continue Do
                End If
                If intByte = 10 AndAlso intLast = 13 Then
                    intLast = intByte
                    Continue Do
                End If
                intLast = intByte
                If intByte <> 13 AndAlso intByte <> 10 Then
                    sbLine.Append(c)
                    Continue Do
                End If

                Dim strLine As String = sbLine.ToString.Trim.ToUpper
                sbLine.Clear()
                Select Case screen
                    Case Screen.LoggedOff
                        If strLine.StartsWith("ATDT") Then
                            send("CONNECT 9600" & vbCrLf)
                        Else
                            send(vbCrLf & "USER NAME:" & vbCrLf)
                            screen = Screen.UserName
                        End If
                    Case Screen.UserName
                        If strLine = "" Then
                            send("USER NAME:" & vbCrLf)
                        Else
                            strUser = strLine
                            send("PASSWORD:" & vbCrLf)
                            screen = Screen.Password
                        End If
                    Case Screen.Password
                        If strUser = UserName.ToUpper AndAlso strLine = Password.ToUpper Then
                            showMenu(Screen.MainMenu)
                        Else
                            send("INVALID USER NAME OR PASSWORD" & vbCrLf & "USER NAME:" & vbCrLf)
                            screen = Screen.UserName
                        End If
                    Case Screen.MainMenu
                        Select Case strLine
                            Case "REPORTS" : showMenu(Screen.ReportsMenu)
                            Case "SYSTEM" : showMenu(Screen.SystemMenu)
                            Case "LOG OFF"
                                send(vbCrLf & strUser & " LOGGED OFF" & vbCrLf)
                                screen = Screen.LoggedOff
                            Case "" : showMenu(Screen.MainMenu)
                            Case Else : send("WHAT?" & vbCrLf)
                        End Select
                    Case Screen.ReportsMenu
                        strReport = strLine
                        If strLine = "BLOCK LIST" Then
                            send("SEND REPORT TO:" & vbCrLf)
                            screen = Screen.SendReport
                        ElseIf strLine = "BLOCK DATA" Then
                            listSelected.Clear()
                            showMenu(Screen.SelectBlock)
                        ElseIf strLine <> "" Then
                            send("WHAT?" & vbCrLf)
                        End If
                    Case Screen.SendReport, Screen.SelectBlock
                        If strLine = "TO LOCAL TERMINAL" Then
                            send(If(screen = Screen.SendReport, BlockListReport(), BlockDataReport(listSelected)) & "PRESS <ESC> TO CONT")
                            screen = Screen.PressEsc
                        ElseIf screen = Screen.SelectBlock AndAlso Blocks.ContainsKey(strLine) Then
                            listSelected.Add(strLine)
                            showMenu(Screen.SelectBlock)
                        ElseIf strLine <> "" Then
                            send("NO SUCH BLOCK" & vbCrLf)
                        End If
                    Case Screen.SystemMenu
                        If strLine = "DATA BASE" Then showMenu(Screen.DataBaseMenu) Else If strLine <> "" Then send("WHAT?" & vbCrLf)
                    Case Screen.DataBaseMenu
                        If strLine = "VIEW/EDIT/OVRD DATA" AndAlso Not OlderRevision Then
                            intGroup = 1
                            showMenu(Screen.SelectVeoGroup)
                        ElseIf strLine = "VIEW EDIT DATA" AndAlso OlderRevision Then
                            showMenu(Screen.ViewEditData)
                        ElseIf strLine <> "" Then
                            send("WHAT?" & vbCrLf)
                        End If
                    Case Screen.SelectVeoGroup
                        intAttribute = 1
                        showMenu(Screen.VeoAttribute)
                    Case Screen.ViewEditData
                        Dim intNumber As Integer
                        If Integer.TryParse(strLine, intNumber) AndAlso intNumber >= 0 AndAlso intNumber <= VeoGroupCount Then
                            intGroup = intNumber
                            intPage = 1
                            showMenu(Screen.ViewEditPage)
                        ElseIf strLine <> "" Then
                            send("WHAT?" & vbCrLf)
                        End If
                End Select
            Loop
        Catch ex As IO.IOException
        Catch ex As ObjectDisposedException
        End Try
        client.Close()
    End Sub

    ''' <summary>The value of attribute NAME of a block held, or Nothing.</summary>
    Private Function BlockAttribute(ByVal strBlock As String, ByVal strName As String) As String
        If Not Blocks.ContainsKey(strBlock) Then Return Nothing
        For Each strAttribute As String In Blocks(strBlock)
            If strAttribute.StartsWith(strName & "=") Then Return strAttribute.Substring(strName.Length + 1)
        Next
        Return Nothing
    End Function

    ''' <summary>The TITLE of LABEL:VEOnn; without that block the group shows its number (group 0: CURRENT STATUS DATA).</summary>
    Public Function VeoTitle(ByVal intGroup As Integer) As String
        Dim strBlock As String = "LABEL:VEO" & intGroup.ToString("00")
        If Blocks.ContainsKey(strBlock) Then Return If(BlockAttribute(strBlock, "TITLE"), String.Empty)
        Return If(intGroup = 0, "CURRENT STATUS DATA", "VEO GROUP " & intGroup)
    End Function

    Public Function VeoDescription(ByVal intGroup As Integer, ByVal intAttribute As Integer) As String
        Return If(BlockAttribute("LABEL:VEO" & intGroup.ToString("00"), "ATT" & intAttribute), String.Empty)
    End Function

    Public Function VeoPoint(ByVal intGroup As Integer, ByVal intAttribute As Integer) As String
        Dim strPoint As String = Nothing
        If VeoPoints.TryGetValue("LABEL:VEO" & intGroup.ToString("00") & ":ATT" & intAttribute, strPoint) Then Return strPoint
        Return "NOT DEFINED"
    End Function

    ''' <summary>
    ''' A page of the older revision: the title, GROUP:n PAGE:p, one line per attribute (two-digit number, the point
    ''' or NOT DEFINED, the description) and the page prompt, PG DOWN on page 1 and PG UP on page 2.
    ''' </summary>
    Public Function ViewEditPage(ByVal intGroup As Integer, ByVal intPage As Integer) As String
        Dim sb As New StringBuilder(ChrW(27) & "[2J" & ChrW(27) & "[H" & VeoTitle(intGroup) & vbCrLf & "GROUP:" & intGroup & " PAGE:" & intPage & vbCrLf)
        For intAttribute As Integer = intPage * 10 - 9 To intPage * 10
            sb.Append(intAttribute.ToString("00") & "  " & VeoPoint(intGroup, intAttribute).PadRight(24) & " " & VeoDescription(intGroup, intAttribute) & vbCrLf)
        Next
        Return sb.ToString & If(intPage = 1, "PG DOWN FOR MORE", "PG UP FOR PREVIOUS") & vbCrLf
    End Function

    Private Function Heading(ByVal strTitle As String) As String
        Return vbCrLf & strTitle & vbCrLf & DeviceLine & "  " & Now.ToString("MM/dd/yy HH:mm") & vbCrLf
    End Function

    ''' <summary>The block names stand three to a line in cells of 18 characters.</summary>
    Public Function BlockListReport() As String
        Dim sb As New StringBuilder(Heading("BLOCK LIST") & Blocks.Count & " BLOCKS" & vbCrLf)
        Dim intIndex As Integer = 0
        For Each strBlock As String In Blocks.Keys
            sb.Append(strBlock.PadRight(18))
            intIndex += 1
            If intIndex Mod 3 = 0 OrElse intIndex = Blocks.Count Then sb.Append(vbCrLf)
        Next
        Return sb.ToString & vbCrLf
    End Function

    ''' <summary>Attribute lines: the name in columns 1-5, a description in 8-28, the value from column 30; RESET: ends a block.</summary>
    Public Function BlockDataReport(ByVal listBlocks As List(Of String)) As String
        Dim sb As New StringBuilder(Heading("BLOCK DATA"))
        For Each strBlock As String In listBlocks
            sb.Append(vbCrLf & strBlock & vbCrLf)
            For Each strAttribute As String In Blocks(strBlock)
                Dim astr() As String = strAttribute.Split("="c)
                sb.Append(astr(0).PadRight(7) & (astr(0) & " SETTING").PadRight(21) & " " & astr(1) & vbCrLf)
            Next
            sb.Append("RESET: NO" & vbCrLf)
        Next
        Return sb.ToString & vbCrLf
    End Function

End Class
