Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Applications.Pm
Imports Aldenor.Data
Imports Aldenor.IO
Imports Xunit

''' <summary>
''' Get Block Data to its end against the stand-in controller holding titled VEO labels: the VEO groups and the
''' current status data (group 0) go into the .blk, on the current revision's screens and on the older revision's.
''' </summary>
Partial Public Class CommTerminalTests
    ' The rows of a query on the .blk file, each as its values joined by spaces.
    Private Shared Function QueryRows(ByVal strBlk As String, ByVal strSql As String) As String()
        Return Query(strBlk, strSql).Rows.Cast(Of DataRow).Select(Function(dr) String.Join(" ", dr.ItemArray.Select(Function(o) o.ToString))).ToArray
    End Function

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub GetBlockData_WritesTheVeoGroupsAndCurrentStatusDataIntoTheBlkFile(ByVal boolOlderRevision As Boolean)
        ' An LCM has one VEO group besides its current status data (group 0).
        Dim controller As New Nw8000Controller.Nw8000Controller With {.DeviceLine = "NET1:LCM01:LOCAL", .VeoGroupCount = 1, .OlderRevision = boolOlderRevision}
        controller.Blocks.Clear()
        controller.Blocks.Add("AI:OAT", {"VALUE=72.5", "UNITS=DEG F", "INPUT=NONE"})
        ' A block type beyond AI, AO, DI, DO and LABEL in the block list (only LABEL blocks are read).
        controller.Blocks.Add("TREND:LOG1", {"NOFIN=1", "INP1=AI:OAT:VALUE"})
        controller.Blocks.Add("LABEL:VEO00", {"TITLE=PLANT STATUS", "ATT1=OUTSIDE AIR"})
        controller.Blocks.Add("LABEL:VEO01", {"TITLE=AIR HANDLER 1", "VWLVL=1", "CHLVL=2", "ATT1=SUPPLY TEMP", "ATT12=TEMP UNITS"})
        controller.VeoPoints.Clear()
        controller.VeoPoints.Add("LABEL:VEO00:ATT1", "AI:OAT:VALUE")
        controller.VeoPoints.Add("LABEL:VEO01:ATT1", "AI:OAT:VALUE")
        controller.VeoPoints.Add("LABEL:VEO01:ATT12", "AI:OAT:UNITS")
        Dim strBlk As String = System.IO.Path.Combine(mvarAppPath, "Veo" & boolOlderRevision.ToString & ".blk")
        OpenTerminal(controller.Listen(0), strBlk).AdminCollectOnlyLabelBlocks = True

        GetType(frmCommTerminal).GetMethod("btnGetBlockData_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mvarTerminal, {New Object, EventArgs.Empty})
        controller.Stop()

        Assert.Empty(mvarDialogs)
        Assert.Equal({"0 0 0 PLANT STATUS", "1 1 2 AIR HANDLER 1"}, QueryRows(strBlk, "SELECT VeoGroupNumber, ViewLevel, ChangeLevel, Title FROM VeoGroups ORDER BY VeoGroupNumber"))
        Assert.Equal({"0 1 OUTSIDE AIR AI:OAT:VALUE", "1 1 SUPPLY TEMP AI:OAT:VALUE", "1 12 TEMP UNITS AI:OAT:UNITS"},
                     QueryRows(strBlk, "SELECT VeoGroupNumber, VeoAttributeNumber, Description, AttributeValue FROM VeoGroupAttributes WHERE AttributeValue <> 'NOT DEFINED' ORDER BY VeoGroupNumber, VeoAttributeNumber"))
        Assert.Equal({"40"}, QueryRows(strBlk, "SELECT COUNT(*) FROM VeoGroupAttributes"))
        Assert.Equal({"True True"}, QueryRows(strBlk, "SELECT IsVeoGroupsComplete, IsComplete FROM [Parameters]"))
        Assert.True(mvarTerminal.IsVeoGroupsComplete)
    End Sub

End Class
