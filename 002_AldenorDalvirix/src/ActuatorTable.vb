' Loads actuator rows from the Dalvirix database in three ways: actuators joined to the valve
' assemblies that use a given valve, a single valve-and-actuator pairing, or every damper
' actuator. Each table loader runs its query through the shared DalvirixConnection and returns
' Nothing after an error box if that fails. It then passes code columns to the inherited
' PopulateEnumerations and rewrites the datasheet and description columns through
' ParseDatasheetColumn before wrapping the table in a DataView.
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Dalvirix.Data

Public Class ActuatorTable
    Inherits DalvirixTable
    Public Shared Function LoadActuatorTable(ByVal strValveMfgPartNumber As String) As DataView
        ' The join matches an assembly whose actuator part number equals the actuator's own or
        ' that number prefixed with "2*", so an assembly listing "2*ABC" still brings in actuator
        ' ABC's row; DISTINCT collapses repeated rows.
        Dim strSQL As String = "" & _
              "SELECT DISTINCT Actuators.*,ValveAssemblies.ValveMfgPartNumber, ValveAssemblies.ActuatorMfgPartNumber, ValveAssemblies.AssemblyDatasheet, " & _
              "ValveAssemblies.ActuatorValveCloseOff, ValveAssemblies.ListPrice, ValveAssemblies.ActuatorFailSafePositionFlags, ValveAssemblies.MaxInletPressure " & _
              "FROM Actuators INNER JOIN ValveAssemblies On Actuators.MfgPartNumber = ValveAssemblies.ActuatorMfgPartNumber OR ('2*' + Actuators.MfgPartNumber) = ValveAssemblies.ActuatorMfgPartNumber " & _
              "WHERE ValveMfgPartNumber = " & SwString.StrSql(strValveMfgPartNumber) & " " & _
              "ORDER BY Actuators.MfgPartNumber "

        ' AM puts open first before close and EU puts close first before open.  Reverse sort to put in desired order
        If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
            ' DESC lands right after the ORDER BY column, so it only reverses the part-number
            ' sort; EU keeps ascending order.
            strSQL &= " DESC"
        End If

        Dim strError As String = String.Empty
        Dim dtActuators As DataTable = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(strSQL, "Actuators", strError)
        If dtActuators Is Nothing Then
            DalvirixMessageBox.ShowError("Unable to load Actuators: " & strError)
            Return Nothing
        End If

        ' Only these five columns are passed for enumeration handling; the damper loader passes a
        ' longer, different list.
        Dim strColumnsUsingEnumerations() As String = New String() {"ActuatorAuxSwitches", "ActuatorSignal", "ActuatorSignalRange", "ActuatorNemaRating", "ActuatorValveCloseOff"}
        PopulateEnumerations(dtActuators, strColumnsUsingEnumerations)

        ' The combined column is added after the query, so it starts as DBNull in each row, and a
        ' row with neither torque nor force text keeps DBNull.
        dtActuators.Columns.Add("ActuatorTorqueForce", GetType(String))

        For Each dr As DataRow In dtActuators.Rows
            dr("ActuatorDatasheet") = ParseDatasheetColumn(SwDataRow.GetStringValue(dr, "ActuatorDatasheet", "", ""))
            dr("ActuatorDescription") = ParseDatasheetColumn(SwDataRow.GetStringValue(dr, "ActuatorDescription", "", ""))

            ' Torque wins when both are filled, e.g. torque "90" and force "500" gives "90".
            If SwDataRow.GetStringValue(dr, "ActuatorTorque", "", "") <> String.Empty Then
                dr("ActuatorTorqueForce") = dr("ActuatorTorque")
            ElseIf SwDataRow.GetStringValue(dr, "ActuatorForce", "", "") <> String.Empty Then
                dr("ActuatorTorqueForce") = dr("ActuatorForce")
            End If
        Next

        Return New DataView(dtActuators)
    End Function

    ''' <summary>
    ''' Uses the same join as LoadActuatorTable, narrowed to one valve and one actuator part number,
    ''' and returns the row ExecuteDataRow yields. It shows no message and skips the enumeration and
    ''' datasheet processing the loaders do.
    ''' </summary>
    Public Shared Function FindActuator(ByVal strValveMfgPartNumber As String, ByVal strActuatorMfgPartNumber As String, ByVal intRegion As DalvirixRegion) As DataRow
        Dim strSql As String = "" & _
            "SELECT DISTINCT Actuators.*,ValveAssemblies.ValveMfgPartNumber, ValveAssemblies.ActuatorMfgPartNumber, ValveAssemblies.AssemblyDatasheet, " & _
            "ValveAssemblies.ActuatorValveCloseOff, ValveAssemblies.ListPrice, ValveAssemblies.ActuatorFailSafePositionFlags, ValveAssemblies.MaxInletPressure " & _
            "FROM Actuators INNER JOIN ValveAssemblies On Actuators.MfgPartNumber = ValveAssemblies.ActuatorMfgPartNumber OR ('2*' + Actuators.MfgPartNumber) = ValveAssemblies.ActuatorMfgPartNumber " & _
            "WHERE ValveMfgPartNumber = " & SwString.StrSql(strValveMfgPartNumber) & " AND ActuatorMfgPartNumber = " & SwString.StrSql(strActuatorMfgPartNumber)

        Dim strError As String = String.Empty
        Return DalvirixGlobals.Current.DalvirixConnection.ExecuteDataRow(strSql, "Actuators", strError)

    End Function

    ''' <summary>
    ''' Selects every actuator with a nonzero ActuatorDamper flag, independent of any valve, always
    ''' sorted ascending whatever the region.
    ''' </summary>
    Public Shared Function LoadDamperActuators() As DataView
        Dim strSQL As String = "SELECT * FROM Actuators WHERE  ActuatorDamper <> 0 ORDER BY Actuators.MfgPartNumber "

        Dim strError As String = String.Empty
        Dim dtActuators As DataTable = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(strSQL, "Actuators", strError)
        If dtActuators Is Nothing Then
            DalvirixMessageBox.ShowError("Unable to load Actuators: " & strError)
            Return Nothing
        End If

        Dim strColumnsUsingEnumerations() As String = New String() {"ActuatorAuxSwitches", "ActuatorSignal", "ActuatorSignalRange", "ActuatorConnection", _
                                                                    "ActuatorProductLine", "ActuatorRunningTime", "ActuatorDamperPreselect", "ActuatorNemaRating", _
                                                                    "ActuatorPowerSourceFlags", "ActuatorPositionFeedback"}
        PopulateEnumerations(dtActuators, strColumnsUsingEnumerations)
        ' ConfiguredQty starts as DBNull in every row; nothing in this method sets it.
        dtActuators.Columns.Add("ConfiguredQty", GetType(Integer))

        For Each dr As DataRow In dtActuators.Rows
            dr("ActuatorDatasheet") = ParseDatasheetColumn(SwDataRow.GetStringValue(dr, "ActuatorDatasheet", "", ""))
            dr("ActuatorDescription") = ParseDatasheetColumn(SwDataRow.GetStringValue(dr, "ActuatorDescription", "", ""))
        Next

        Return New DataView(dtActuators)
    End Function

End Class
