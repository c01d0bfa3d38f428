' Builds new short (D30) and full (D60) descriptions and a coded SOCC string for each valve body
' and actuator row by using the row's integer codes to index the string arrays held in maps. It
' compares the new descriptions with the row's current ones and writes a CSV report to a fixed
' file under C:\Temp. Both functions share the form's pbStatus progress bar: each resets it, then
' steps it once per row and calls Application.DoEvents so the form keeps repainting during long
' runs. With boolExceptionsOnly set, a row gets a CSV line only when either description differs.
#Region " Imports "

Imports Aldenor
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data.OleDb
Imports Microsoft
Imports Aldenor.Data
Imports Aldenor.Types
Imports Microsoft.Office
Imports Microsoft.Office.Interop

#End Region

Partial Public Class VeltaLiaFormPartsDatabaseTest1
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Changes the caller's table by adding a NewDescriptionShort column, which is filled with the
  ''' new D30 for every row. DataColumnCollection.Add throws when the column name already exists, so
  ''' calling this twice on the same table fails.
  ''' </summary>
  Private Function GenerateValveBodyDescriptions(ByVal dtValveBodies As System.Data.DataTable, _
                        ByVal maps As GenerateValvePartDescriptionLists, _
                        ByVal boolExceptionsOnly As Boolean) As String


    Dim strError As String = String.Empty

    dtValveBodies.Columns.Add("NewDescriptionShort", GetType(String))

    Dim intCol_NewDescriptionShort As Integer
    ' The index is looked up once here and reused for each row's write at the end of the loop.
    intCol_NewDescriptionShort = dtValveBodies.Columns.IndexOf("NewDescriptionShort")

    #Region "Write a CSV file"

    ' After SoccBitmap, each data row also carries the generated SOCC string and the two
    ' CompareSoccBitmaps results, followed by a trailing comma.
    Const strCsvHeader As String = "MfgPartNumber,Current D30,New D30,(D30),Current D60,New D60,(D60),SoccBitmap" & vbCrLf

    Dim sb As New System.Text.StringBuilder

    sb.Append(strCsvHeader)

    #End Region

    pbStatus.Value = 0
    ' Value is stepped before DoEvents, so it reaches Maximum on the last row. An empty table
    ' skips the loop and writes a header-only file.
    pbStatus.Maximum = dtValveBodies.Rows.Count

    For Each drValveBody As System.Data.DataRow In dtValveBodies.Rows
      With drValveBody
        pbStatus.Value += 1
        Application.DoEvents()

        #Region " Variables "

        Dim strMfgPartNumber As String = drValveBody.GetStringValue("MfgPartNumber")

        Dim intValBodySize As Integer = drValveBody.GetIntegerValue("ValveBodySize")
        Dim intValBodySizeUnits As Integer = drValveBody.GetIntegerValue("ValveBodySizeUnits")
        Dim strValBodySize As String

        ' Units code 2 selects the metric list, whose sizes are stored offset by 100. For example,
        ' size 105 with units 2 reads strBodySizeMetric(5), while any other units value indexes
        ' the English list with the raw size.
        If intValBodySizeUnits = 2 Then
          strValBodySize = maps.strBodySizeMetric(intValBodySize - 100)
        Else
          strValBodySize = maps.strBodySizeEnglish(intValBodySize)
        End If


        Dim dblCvRating As Double = drValveBody.GetDoubleValue("ValveCvRating")
        ' Format "0.##" gives at most two decimals, and the text is then cut to 5 characters. For
        ' example, 12.345 becomes "12.35", and 1234.5 becomes "1234.", whose dangling dot the next
        ' step removes to give "CV=1234".
        Dim strCvRating As String = "CV=" & SwString.StrLeft( _
           SwDouble.Format(dblCvRating, "0.##"), 5)

        If strCvRating.EndsWith(".") Then
          strCvRating = SwString.StrLeftBeforeString(strCvRating, ".")
        End If

        #Region "Get SoccBitmap & compute ValveLiquidOrGas if necessary"

        Dim strSoccBitmap As String = drValveBody.GetStringValue("SoccBitmap")

        ' Mid gives an empty string when the stored bitmap has fewer than 12 characters. In that
        ' case the medium flag supplies the letter: B for liquid, C otherwise.
        Dim strValveLiquidOrGas As String = Mid(strSoccBitmap, 12, 1)

        If strValveLiquidOrGas = "" Then
          Dim boolLiquid As Boolean = drValveBody.GetBooleanValue("ValveMediumLiquid")

          strValveLiquidOrGas = If(boolLiquid, "B", "C")

        End If

        #End Region

        ' Reduces any size above 100 by 100 regardless of the units field, so metric and English
        ' sizes index the same SOCC size list. For example, 105 becomes 5.
        Dim intValveBodySize As Integer = drValveBody.GetIntegerValue("ValveBodySize")
        If intValveBodySize > 100 Then
          intValveBodySize -= 100
        End If

        #End Region

        #Region " Descriptions "

        ' Gives size, pattern, body style and CV, separated by single spaces.
        Dim strD30 As String = strValBodySize & " " & maps.strPattern(drValveBody.GetIntegerValue("ValvePattern")) & " " & _
                maps.strBodyStyle(drValveBody.GetIntegerValue("ValveBodyStyle")) & " " & _
                strCvRating

        ' Adds the word VALVE, connection and body rating to the short form. SSTRIM carries its
        ' own trailing space, so the CV value stays single-spaced whether or not it appears.
        Dim strD60 As String = strValBodySize & " VALVE " & _
                maps.strPattern(drValveBody.GetIntegerValue("ValvePattern")) & " " & _
                maps.strBodyStyle(drValveBody.GetIntegerValue("ValveBodyStyle")) & " " & _
                maps.strConnection(drValveBody.GetIntegerValue("ValveConnection")) & " " & _
                maps.strBodyRating(drValveBody.GetIntegerValue("ValveBodyRating")) & " " & _
                SwString.IIf(drValveBody.GetBooleanValue("ValveBodySsTrim"), "SSTRIM ", "") & _
                strCvRating

        ' Concatenates the "01" prefix, the mapped SOCC codes with the literal fillers between
        ' them, the medium letter chosen above, and the dashed PDF tail.
        Dim strDescriptionSocc As String = "01" & _
              maps.strSoccValveBodyPattern(drValveBody.GetIntegerValue("ValvePattern")) & _
              "AE" & _
              maps.strSoccValveBodyStyle(drValveBody.GetIntegerValue("ValveBodyStyle")) & _
              "AA" & _
              maps.strSoccValveBodyConnection(drValveBody.GetIntegerValue("ValveConnection")) & _
               maps.strSoccValveBodyMaterial(drValveBody.GetIntegerValue("ValveBodyMaterial")) & _
              maps.strSoccValveBodyRating(drValveBody.GetIntegerValue("ValveBodyRating")) & _
              strValveLiquidOrGas & _
              maps.strSoccValveBodySize(intValveBodySize) & _
              maps.strSoccValveBodyFlowCharacteristics(drValveBody.GetIntegerValue("ValveFlowCharacteristics")) & _
              "--------PDF"


        #End Region

        Dim strCurrentD30 As String = drValveBody.GetStringValue("DescriptionShort")
        Dim strCurrentD60 As String = drValveBody.GetStringValue("Description")

        ' Plain string equality, so any difference in spacing or wording is reported as DIFFERENT.
        Dim boolShortIsSame As Boolean = strCurrentD30 = strD30
        Dim boolFullIsSame As Boolean = strCurrentD60 = strD60

        If (Not boolExceptionsOnly) OrElse (Not boolShortIsSame) OrElse (Not boolFullIsSame) Then
          ' Text descriptions are wrapped in quotes with inner quotes doubled, following CSV
          ' convention. For example, 1/2" is written as "1/2""". CompareSoccBitmaps is called in
          ' both directions, stored-versus-generated and generated-versus-stored.
          sb.Append(strMfgPartNumber & "," & _
                    """" & strCurrentD30.Replace("""", """""") & """" & "," & _
                    """" & strD30.Replace("""", """""") & """" & "," & _
                    SwString.IIf(boolShortIsSame, "same", "DIFFERENT") & "," & _
                    """" & strCurrentD60.Replace("""", """""") & """" & "," & _
                    """" & strD60.Replace("""", """""") & """" & "," & _
                    SwString.IIf(boolFullIsSame, "same", "DIFFERENT") & "," & _
                    strSoccBitmap & "," & _
                    strDescriptionSocc & "," & _
                    CompareSoccBitmaps(strSoccBitmap, strDescriptionSocc) & "," & _
                    CompareSoccBitmaps(strDescriptionSocc, strSoccBitmap) & "," & _
                    vbCrLf)
        End If

        ' Runs for every row, including rows that the exceptions-only filter kept out of the CSV.
        drValveBody.Item(intCol_NewDescriptionShort) = strD30
      End With

    Next

    Dim strPath As String = "C:\Temp\Valve Body Descriptions.csv"

    IO.SwFile.FileWriteAll(strPath, sb.ToString)

    MessageBox.Show("Wrote Valve Body descriptions to " & strPath)

    ' Nothing in this function assigns strError, so the result here is the empty string.
    Return strError

  End Function

  ''' <summary>
  ''' Follows the same per-row pattern as the valve body report but adds no column to the table. Its
  ''' CSV also records the length of each new description.
  ''' </summary>
  Private Function GenerateActuatorDescriptions(ByVal dtActuators As System.Data.DataTable, _
                        ByVal maps As GenerateValvePartDescriptionLists, _
                        ByVal boolExceptionsOnly As Boolean) As String

    Dim strError As String = String.Empty

    #Region "Write a CSV file"

    Const strCsvHeader As String = "MfgPartNumber,Current D30,New D30,Len,(D30),Current D60,New D60,Len,(D60),SoccBitmap" & vbCrLf

    Dim sb As New System.Text.StringBuilder

    sb.Append(strCsvHeader)

    #End Region

    Dim intUnknownCount As Integer = 0

    pbStatus.Value = 0
    pbStatus.Maximum = dtActuators.Rows.Count

    For Each drActuator As System.Data.DataRow In dtActuators.Rows
      With drActuator
        pbStatus.Value += 1
        Application.DoEvents()

        #Region " Variables "

        Dim strMfgPartNumber As String = drActuator.GetStringValue("MfgPartNumber")

        #Region " strSignal "
        Dim strSignal As String = ActuatorSignalString(drActuator)
        #End Region

        ' SR when the actuator has a fail-safe, NSR otherwise.
        Dim strFailSafe As String = SwString.IIf(drActuator.GetBooleanValue("ActuatorHasFailSafe"), "SR", "NSR")

        #Region " SpringRange "
        Dim strSpringRange As String = String.Empty

        Dim strSignalRange As String = drActuator.GetStringValue("ActuatorSignalRange")

        ' Shortens the signal range to a spring-range token. Every listed case gives nine
        ' characters or fewer, and the two-position spellings give an empty token, which drops
        ' that segment from both descriptions.
        Select Case strSignalRange
          Case "0-10VDC" : strSpringRange = "0-10 VDC"
          Case "0-3VDC" : strSpringRange = "0-3 VDC"
          Case "10-11.25#" : strSpringRange = "10-11.25#"
          Case "10-13#" : strSpringRange = "10-13#"
          Case "10-15#" : strSpringRange = "10-15#"
          Case "135OHM" : strSpringRange = "135 OHM"
          Case "1-4, 8-12#" : strSpringRange = "1-4,8-12#"
          Case "1-5 VDC, 4-20mA" : strSpringRange = "1-5V,4-20"
          Case "2-10VDC" : strSpringRange = "2-10 VDC"
          Case "2-10VDC, 4-20mA" : strSpringRange = "2-10/4-20"
          Case "2POS", "2 POS", "2 POSITION" : strSpringRange = ""
          Case "3-12#" : strSpringRange = "3-12#"
          Case "3-13#" : strSpringRange = "3-13#"
          Case "3-6#" : strSpringRange = "3-6#"
          Case "3-6, 11-17#" : strSpringRange = "3-6,11-17"
          Case "3-6, 9-12#" : strSpringRange = "3-6,9-12#"
          Case "3-7, 5-10, 8-13#" : strSpringRange = "3 RANGE"
          Case "3-8#" : strSpringRange = "3-8#"
          Case "3POS" : strSpringRange = "3 POS"
          Case "4-20mA" : strSpringRange = "4-20mA"
          Case "4-8#" : strSpringRange = "4-8#"
          Case "5 POS" : strSpringRange = "5 POS"
          Case "5-10#" : strSpringRange = "5-10#"
          Case "6-9VDC" : strSpringRange = "6-9 VDC"
          Case "8-13#" : strSpringRange = "8-13#"
          Case "CARD OPTION" : strSpringRange = "CARD OPT"
          Case "DRIVE OPTION" : strSpringRange = "DRIVE OPT"
          Case "FLOAT/DRIVE" : strSpringRange = "FLT/DRIVE"
          Case "FLOATING" : strSpringRange = "FLOATING"
          Case "ON-OFF" : strSpringRange = "ON-OFF"
          Case "RESISTANCE" : strSpringRange = "RESISTNCE"
          Case "SEQUENCING" : strSpringRange = "SEQUENCNG"
          Case Else
            ' A comma-separated range becomes a count. For example, "2-5, 6-9, 10-14#" splits into
            ' 3 parts, giving "3 RANGES". Any other unlisted value keeps its first 9 characters.
            If InStr(strSignalRange, ",") > 0 Then
              strSpringRange = strSignalRange.Split(CChar(",")).Length.ToString & " RANGES"
            Else
              strSpringRange = SwString.StrLeft(strSignalRange, 9)
            End If
        End Select

        #End Region

        Dim boolForValve As Boolean = drActuator.GetBooleanValue("ActuatorDeviceValve")
        Dim boolForDamper As Boolean = drActuator.GetBooleanValue("ActuatorDeviceDamper")

        Dim strForDevices As String
        ' An actuator for both devices gets VLV/DMP. If it is for neither, the GoTo Out ends the
        ' whole function at once: the remaining rows are not processed, no CSV is written, no
        ' message is shown, and the error text names the part number.
        If boolForValve AndAlso boolForDamper Then
          strForDevices = "VLV/DMP"
        ElseIf boolForValve Then
          strForDevices = "VLV"
        ElseIf boolForDamper Then
          strForDevices = "DMP"
        Else
          strError = "Actuator is for neither Valve nor Damper: '" & strMfgPartNumber
          GoTo Out
        End If

        Dim strPowerSource As String = ActuatorPowerSourceString(drActuator)

        #Region " Number of Aux Switches "
        Dim strAuxSwitches As String = ""

        ' Codes 2, 3 and 4 mean one, two and three-or-more auxiliary switches. Any other code
        ' leaves the segment empty.
        Select Case drActuator.GetIntegerValue("ActuatorAuxSwitches")
          Case 2 : strAuxSwitches = "1 AUX"
          Case 3 : strAuxSwitches = "2 AUX"
          Case 4 : strAuxSwitches = "3+ AUX"
        End Select
        #End Region

        #End Region

        #Region "Short descriptions (as computed from Database. Not actual from Old Parts Tables"
        Dim strDescriptionSocc As String

        Dim strSoccBitmap As String = drActuator.GetStringValue("SoccBitmap")

        ' Each helper receives the row together with the 6th or 7th character of the stored
        ' bitmap. As with Mid above, a shorter bitmap gives an empty string.
        Dim strSoccPowerSupply As String = SoccActuatorPowerSupplyCode(drActuator, Mid(strSoccBitmap, 6, 1))
        Dim strSoccSignal As String = SoccActuatorSignalCode(drActuator, Mid(strSoccBitmap, 7, 1))

        ' A space follows the signal only when the signal is non-empty, and a space follows
        ' fail-safe only when a spring range follows. For example, product line ABC with no
        ' signal, NSR and no spring range gives "ABC ACT NSR".
        Dim strD30 As String = maps.strProductLines30(drActuator.GetIntegerValue("ActuatorProductLine")) & " ACT " & _
                   strSignal & SwString.IIf(strSignal <> String.Empty, " ", "") & _
                   strFailSafe & SwString.IIf(strSpringRange <> String.Empty, " ", "") & _
                   strSpringRange

        ' Fail-safe is always followed by a space, while the spring range and power source add
        ' theirs only when non-empty. An empty final segment can therefore leave a trailing space.
        Dim strD60 As String = maps.strProductLines60(drActuator.GetIntegerValue("ActuatorProductLine")) & " " & _
                      strForDevices & " ACT " & _
                      strSignal & SwString.IIf(strSignal <> String.Empty, " ", "") & _
                      strFailSafe & " " & _
                      strSpringRange & SwString.IIf(strSpringRange <> String.Empty, " ", "") & _
                      strPowerSource & SwString.IIf(strPowerSource <> String.Empty, " ", "") & _
                      strAuxSwitches


        ' Trimming removes those trailing spaces so that they do not make an otherwise equal
        ' stored description compare as DIFFERENT.
        strD30 = strD30.Trim
        strD60 = strD60.Trim

        ' The "02" prefix distinguishes actuator SOCC strings from the "01" used for valve bodies.
        strDescriptionSocc = "02" & _
                    maps.strSoccActuatorType(drActuator.GetIntegerValue("ActuatorType")) & _
                         "A" & _
                   maps.strSoccActuatorStrokeMovement(drActuator.GetIntegerValue("ActuatorStrokeMovement")) & _
                   strSoccPowerSupply & _
                   strSoccSignal & _
                   maps.strSoccActuatorPositionFeedback(drActuator.GetIntegerValue("ActuatorPositionFeedback")) & _
                   maps.strSoccActuatorAuxSwitches(drActuator.GetIntegerValue("ActuatorAuxSwitches")) & _
                   "-------------PDF"

        #End Region

        Dim strCurrentD30 As String = drActuator.GetStringValue("DescriptionShort")
        Dim strCurrentD60 As String = drActuator.GetStringValue("Description")

        Dim boolShortIsSame As Boolean = strCurrentD30 = strD30
        Dim boolFullIsSame As Boolean = strCurrentD60 = strD60

        ' The row layout matches the valve body report, with the length of each new description
        ' inserted before its same/DIFFERENT flag.
        If (Not boolExceptionsOnly) OrElse (Not boolShortIsSame) OrElse (Not boolFullIsSame) Then
          sb.Append(strMfgPartNumber & "," & _
                    """" & strCurrentD30.Replace("""", """""") & """" & "," & _
                    """" & strD30.Replace("""", """""") & """" & "," & _
                    strD30.Length.ToString & "," & _
                    SwString.IIf(strCurrentD30 = strD30, "same", "DIFFERENT") & "," & _
                    """" & strCurrentD60.Replace("""", """""") & """" & "," & _
                    """" & strD60.Replace("""", """""") & """" & "," & _
                    strD60.Length.ToString & "," & _
                    SwString.IIf(strCurrentD60 = strD60, "same", "DIFFERENT") & "," & _
                    strSoccBitmap & "," & _
                    strDescriptionSocc & "," & _
                    CompareSoccBitmaps(strSoccBitmap, strDescriptionSocc) & "," & _
                    CompareSoccBitmaps(strDescriptionSocc, strSoccBitmap) & "," & _
                    vbCrLf)
        End If

      End With

    Next

    If intUnknownCount > 0 Then
      MessageBox.Show("There were " & intUnknownCount & " unknown actuator spring ranges (see output log)")
    End If

    Dim strPath As String = "C:\Temp\Actuator Descriptions.csv"

    IO.SwFile.FileWriteAll(strPath, sb.ToString)

    MessageBox.Show("Wrote Actuator descriptions to " & strPath)

' Reached only from the neither-valve-nor-damper branch or by falling through after the CSV file
' has been written.
Out:

    ' Empty unless an actuator was found that serves neither a valve nor a damper.
    Return strError

  End Function


End Class
