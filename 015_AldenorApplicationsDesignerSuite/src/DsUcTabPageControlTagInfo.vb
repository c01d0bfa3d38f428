' Decides whether one generated WinForms control is enabled. It combines enabler checkboxes
' (counted when checked), disabler checkboxes (counted when unchecked) and combobox conditions
' into one Boolean, then writes it to WinFormControl.Enabled. EnablerFunction chooses the
' combination: Unknown and And require every condition, and Or requires any one. The lists and
' EnablerFunction must be filled before OnEnableDisable runs, and it can run again whenever an
' input changes.
Imports System.Windows.Forms

Public Class DsUcTabPageControlTagInfo
    Enum EnablerFunctions
        Unknown
        [And]
        [Or]
    End Enum

    Public TabPageControl As DsUcTabPageControl
    Public WinFormControl As Control
    Public EnablerCheckboxes As New List(Of CheckBox)
    Public DisablerCheckboxes As New List(Of CheckBox)
    Public EnablerComboboxes As New List(Of DsUcTabPageEnablerComboboxInfo)
    Public EnablerFunction As DsUcTabPageControlEnablerFunction

    Public Sub New(ByVal ctrlTabPage As DsUcTabPageControl, ByVal ctrlWinForm As Control)
        TabPageControl = ctrlTabPage
        WinFormControl = ctrlWinForm
    End Sub
    Public Event EnableDisable(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Sub OnEnableDisable(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The seed follows the function: True for And, so empty lists leave the control enabled,
        ' and False for Or, so empty lists leave it disabled.
        Dim boolEnablersResult As Boolean = True
        Select Case Me.EnablerFunction
            Case EnablerFunctions.Unknown, EnablerFunctions.[And] 'To enable, all enabling checkboxes need to be checked
                boolEnablersResult = True
            Case EnablerFunctions.[Or] 'To enable, only one of the enabling checkboxes needs to be checked
                boolEnablersResult = False
            Case Else
        End Select
        For Each chkEnabler As CheckBox In Me.EnablerCheckboxes
            Select Case Me.EnablerFunction
                Case EnablerFunctions.Unknown, EnablerFunctions.And
                    boolEnablersResult = boolEnablersResult AndAlso chkEnabler.Checked
                Case EnablerFunctions.Or
                    boolEnablersResult = boolEnablersResult OrElse chkEnabler.Checked
                Case Else
            End Select
        Next
        ' Example with Or: one unchecked enabler keeps the result False, then one unchecked
        ' disabler gives False OrElse Not False, which is True, so the control is enabled.
        For Each chkDisable As CheckBox In Me.DisablerCheckboxes
            Select Case Me.EnablerFunction
                Case EnablerFunctions.Unknown, EnablerFunctions.And
                    boolEnablersResult = boolEnablersResult AndAlso Not chkDisable.Checked
                Case EnablerFunctions.Or
                    boolEnablersResult = boolEnablersResult OrElse Not chkDisable.Checked
                Case Else
            End Select
        Next
        ' AndAlso and OrElse short-circuit, so ComboboxMatchesValue is not called once the result
        ' is already settled (False under And, True under Or).
        For Each enblr As DsUcTabPageEnablerComboboxInfo In Me.EnablerComboboxes
            Select Case Me.EnablerFunction
                Case EnablerFunctions.Unknown, EnablerFunctions.And
                    boolEnablersResult = boolEnablersResult AndAlso enblr.ComboboxMatchesValue()
                Case EnablerFunctions.Or
                    boolEnablersResult = boolEnablersResult OrElse enblr.ComboboxMatchesValue()
                Case Else
            End Select
        Next
        Me.WinFormControl.Enabled = boolEnablersResult
    End Sub
End Class
