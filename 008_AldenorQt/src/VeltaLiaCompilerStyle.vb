' Holds the option flags and fixed text-box parameters that steer compiled output, plus a shared
' factory that returns a style by number. Callers read the public Pmc fields directly and pass
' parameter objects to the Overridable Override methods. Those methods either apply stored fixed
' text parameters or, in the nested Style_1 subclass, rewrite setpoint command tags. Style_1
' assigns all of its public options in its constructor. GetStyle caches that one instance, while
' any other number yields a fresh base instance with the declared defaults.
Imports System.Drawing
Imports Aldenor.Data
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Aldenor

Public Class VeltaLiaCompilerStyle

    ''' <summary>
    ''' the GxText's linked to commands will show a pop up menu that will let you access the linked log
    ''' </summary>
    Public PmcHyperlinkOnClickGxTextToLogs As Boolean = True

    ''' <summary>
    ''' create an bmp on GxImage to access the linked log
    ''' </summary>
    Public PmcCreateLogLinkGxImages As Boolean = False

    Public PmcCreateCommandableStatusBoxes As Boolean = False

    ''' <summary>
    ''' create an GxText under the bmp for a user note
    ''' </summary>
    Public PmcCreateUserNotes As Boolean = False

    ''' <summary>
    ''' re-size the width and left to match this value
    ''' </summary>
    Public PmcGxTextBoxSnapToGrid As Integer = 0

    ''' <summary>
    ''' show digi img instead of text
    ''' </summary>
    Public PmcSignalDigiBmpToGxText As Boolean = False

    Public PmcCreateLogsForSwSetpoints As Boolean = True

    Public PmcActiveInactiveTextInitialCaps As Boolean = False

    Public PmcLcmRs485Mode As Boolean = False

    Public PmcLcmTimeSynchEnable As Boolean = False

    ''' <summary>
    ''' log all analog outputs
    ''' </summary>
    Public PmcLcmLogAllOutputs As Boolean = False

    Public PmcLcmAnalogCmdMaxValue As Integer = 0
    Public PmcLcmAnalogCmdAutoCmd As String = "AutoValue"
    Public PmcLcmAnalogCmdManualCmd As String = "SetValue"


    ''' <summary>
    ''' Left as Nothing in the base class, which makes OverrideGxTextBoxParams and
    ''' OverrideGxTextBoxSpParams do nothing; only Style_1 fills these two.
    ''' </summary>
    Private PmcFixedGxTextBoxParams As Gx.GxTextParams = Nothing
    Private PmcFixedGxTextBoxSpParams As Gx.GxTextParams = Nothing

    Private PmcSwAnalogSetpointCommandTags As Sw.SwAnalogSetpointParams = Nothing
    Private PmcSwBinarySetpointCommandTags As Sw.SwBinarySetpointParams = Nothing

    ''' <summary>
    ''' The caller's paramsGxText is the target of OverrideValues with the All flag, receiving this
    ''' style's fixed parameters; with no fixed parameters it is left untouched.
    ''' </summary>
    Public Overridable Sub OverrideGxTextBoxParams(ByVal paramsGxText As Gx.GxTextParams)
        If PmcFixedGxTextBoxParams IsNot Nothing Then
            paramsGxText.OverrideValues(PmcFixedGxTextBoxParams, Gx.GxTextParams.OverrideValuesFlags.All)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as OverrideGxTextBoxParams, but for setpoint text boxes, using the separate
    ''' setpoint parameter set.
    ''' </summary>
    Public Overridable Sub OverrideGxTextBoxSpParams(ByVal paramsGxText As Gx.GxTextParams)
        If PmcFixedGxTextBoxSpParams IsNot Nothing Then
            paramsGxText.OverrideValues(PmcFixedGxTextBoxSpParams, Gx.GxTextParams.OverrideValuesFlags.All)
        End If
    End Sub

    ''' <summary>
    ''' Empty hook in the base class, so setpoint command tags pass through unchanged unless a
    ''' subclass overrides it, as Style_1 does.
    ''' </summary>
    Public Overridable Sub OverrideSwAnalogSetpointCommandTags(ByVal paramsSwAnalogSetpoint As Sw.SwAnalogSetpointParams)

    End Sub

    Public Overridable Sub OverrideSwBinarySetpointCommandTags(ByVal paramsSwBinarySetpoint As Sw.SwBinarySetpointParams)

    End Sub

    ''' <summary>
    ''' Only 1 maps to Style_1; 0, negatives and every other number fall to Case Else and get a new
    ''' default-valued instance on each call, so changes made to it stay with that caller.
    ''' </summary>
    Public Shared Function GetStyle(ByVal intStyleNumber As Integer) As VeltaLiaCompilerStyle

        ' A Static local survives across calls and is shared by every caller, so the one Style_1
        ' instance is reused; altering its public fields changes what later GetStyle(1) callers
        ' see.
        Static arrStyle(10) As VeltaLiaCompilerStyle

        Select Case intStyleNumber

            Case 1

                If arrStyle(1) Is Nothing Then arrStyle(1) = New Style_1

                Return arrStyle(1)

            Case Else

                Return New VeltaLiaCompilerStyle

        End Select

    End Function

    Public Class Style_1
        Inherits VeltaLiaCompilerStyle


        ''' <summary>
        ''' Assigns the base fields, including the private fixed text parameters, which this class
        ''' can reach because it is nested inside VeltaLiaCompilerStyle.
        ''' </summary>
        Public Sub New()

            MyBase.PmcHyperlinkOnClickGxTextToLogs = False
            MyBase.PmcCreateLogLinkGxImages = True
            MyBase.PmcCreateCommandableStatusBoxes = True
            MyBase.PmcCreateUserNotes = True

            MyBase.PmcSignalDigiBmpToGxText = True

            MyBase.PmcCreateLogsForSwSetpoints = False

            MyBase.PmcGxTextBoxSnapToGrid = 5

            MyBase.PmcActiveInactiveTextInitialCaps = True

            MyBase.PmcLcmRs485Mode = True
            MyBase.PmcLcmTimeSynchEnable = True
            MyBase.PmcLcmLogAllOutputs = True
            MyBase.PmcLcmAnalogCmdMaxValue = 100
            ' An empty auto command and "Set" replace the base defaults "AutoValue" and
            ' "SetValue".
            MyBase.PmcLcmAnalogCmdAutoCmd = String.Empty
            MyBase.PmcLcmAnalogCmdManualCmd = "Set"


            MyBase.PmcFixedGxTextBoxParams = New Gx.GxTextParams("", 0, 0, "")
            With MyBase.PmcFixedGxTextBoxParams

                .Width = 65
                .Height = 20

                .FontName = "Helvetica"
                .FontSize = 12
                .FontBold = True
                .FontItalics = False

                .BackColor = Color.FromArgb(0, 255, 255, 255)
                .TextColor = Color.FromArgb(0, 0, 0, 0)
                .BorderColor = Color.FromArgb(0, 192, 192, 192)
                .BorderWidth = 1

                .TextAlignment = "center"  '[Default]

            End With

            ' Setpoint boxes share size, font, border and alignment with the plain boxes above and
            ' differ only in background and text colour.
            MyBase.PmcFixedGxTextBoxSpParams = New Gx.GxTextParams("", 0, 0, "")
            With MyBase.PmcFixedGxTextBoxSpParams

                .Width = 65
                .Height = 20

                .FontName = "Helvetica"
                .FontSize = 12
                .FontBold = True
                .FontItalics = False

                .BackColor = Color.FromArgb(0, 0, 51, 255)
                .TextColor = Color.FromArgb(0, 255, 255, 255)
                .BorderColor = Color.FromArgb(0, 192, 192, 192)
                .BorderWidth = 1

                .TextAlignment = "center"  '[Default]

            End With

        End Sub

        Public Overrides Sub OverrideSwAnalogSetpointCommandTags(ByVal paramsSwAnalogSetpoint As Sw.SwAnalogSetpointParams)
            ' Only the first command tag gets a value, "Set"; the other four are passed as empty
            ' strings.
            paramsSwAnalogSetpoint.SetCommandTags("Set", "", "", "", "")
        End Sub

        Public Overrides Sub OverrideSwBinarySetpointCommandTags(ByVal paramsSwBinarySetpoint As Sw.SwBinarySetpointParams)

            ' All five override tags are cleared unconditionally, whatever the caller had set.
            paramsSwBinarySetpoint.CommandTagSetOverrideActive = ""
            paramsSwBinarySetpoint.CommandTagSetOverrideInactive = ""
            paramsSwBinarySetpoint.CommandTagSetOverrideForever = ""
            paramsSwBinarySetpoint.CommandTagSetOverrideTimer = ""
            paramsSwBinarySetpoint.CommandTagClearOverride = ""

            ' Defaults are filled only when empty, so caller values survive: an empty
            ' CommandTagSetDefaultActive becomes "Active", while "On" stays "On".
            If paramsSwBinarySetpoint.CommandTagSetDefaultActive = String.Empty Then paramsSwBinarySetpoint.CommandTagSetDefaultActive = "Active"
            If paramsSwBinarySetpoint.CommandTagSetDefaultInactive = String.Empty Then paramsSwBinarySetpoint.CommandTagSetDefaultInactive = "Inactive"

        End Sub

    End Class


End Class
