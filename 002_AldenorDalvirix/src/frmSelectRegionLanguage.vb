' A region and language picker that writes the user's choice back to the shared settings in
' DalvirixGlobals.Current. Initialize must run before the form is shown: it translates the form's
' text, fills the region list, selects the current region, then builds and selects the languages
' for that region. Picking another region rebuilds the language list. On OK the new region and
' language are stored, and the region's default flow and pressure units are applied only when the
' region itself changed.
Imports Aldenor.Windows.Forms

Public Class frmSelectRegionLanguage
#Region "Public interface"
  Public Sub Initialize(ByVal boolAllowCancel As Boolean)
    DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")

    ' If Cancel button is not allowed (initially launched), move OK button to that location and hide Cancel button
    If Not boolAllowCancel Then
      btnOK.Left = btnCancel.Left
      btnCancel.Visible = False
    End If

    cbxRegion.Items.Add(New SwListBoxItem("Americas", DalvirixRegion.AM))
    ' Only the label of the Europe entry is translated for German. Its stored value stays EU.
    If DalvirixGlobals.Current.Language = DalvirixLanguage.DE Then
      cbxRegion.Items.Add(New SwListBoxItem("Europa", Aldenor.Dalvirix.DalvirixRegion.EU))
    Else
      cbxRegion.Items.Add(New SwListBoxItem("Europe", Aldenor.Dalvirix.DalvirixRegion.EU))
    End If

    Dim eRegion As DalvirixRegion = DalvirixGlobals.Current.Region
    If eRegion = DalvirixRegion.Unknown Then
      cbxRegion.SelectedIndex = 0  ' Initialise to 1st region
    Else
      SwComboBox.SelectSwListBoxItemIntegerValue(cbxRegion, eRegion)
    End If

    ' This call builds the language list even if selecting a region raised no change event.
    PopulateLanguageComboBox()

    Dim eLanguage As DalvirixLanguage = DalvirixGlobals.Current.Language
    If eLanguage = DalvirixLanguage.Unknown Then
      cbxLanguage.SelectedIndex = 0 ' Initialise to 1st language
    Else
      SwComboBox.SelectSwListBoxItemIntegerValue(cbxLanguage, eLanguage)
    End If
  End Sub
#End Region

#Region "Private interface"
  Private Sub PopulateLanguageComboBox()
    cbxLanguage.Items.Clear()

    ' Each region has its own fixed set of languages. Americas offers English only.
    Select Case SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbxRegion)
      Case DalvirixRegion.AM
        cbxLanguage.Items.Add(New SwListBoxItem("English", DalvirixLanguage.EN))

      Case DalvirixRegion.EU
        cbxLanguage.Items.Add(New SwListBoxItem("English", DalvirixLanguage.EN))
        cbxLanguage.Items.Add(New SwListBoxItem("Deutsch", DalvirixLanguage.DE))
    End Select

    ' The first language is selected after every rebuild, so changing the region drops the
    ' previous language choice.
    cbxLanguage.SelectedIndex = 0
  End Sub

  Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.DialogResult = DialogResult.Cancel
    Me.Hide()
  End Sub

  Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
    Dim regNew As DalvirixRegion = CType(SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbxRegion), DalvirixRegion)
    Dim langNew As DalvirixLanguage = CType(SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbxLanguage), DalvirixLanguage)

    ' Only update if selections have changed
    If regNew <> DalvirixGlobals.Current.Region OrElse langNew <> DalvirixGlobals.Current.Language Then
      ' Region changed, so switch to the default units of the new region
      If regNew <> DalvirixGlobals.Current.Region Then
        ' Americas gets GPM and psi. Any other region gets m3/h and kPa, which replaces units the
        ' user picked earlier.
        If regNew = DalvirixRegion.AM Then
          DalvirixGlobals.Current.FlowUnits = DalvirixFlowUnit.GPM
          DalvirixGlobals.Current.PressureUnits = DalvirixPressureUnit.psi
        Else
          DalvirixGlobals.Current.FlowUnits = DalvirixFlowUnit.m3h
          DalvirixGlobals.Current.PressureUnits = DalvirixPressureUnit.kPa
        End If
      End If
      DalvirixGlobals.Current.Region = CType(SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbxRegion), DalvirixRegion)
      DalvirixGlobals.Current.Language = CType(SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbxLanguage), DalvirixLanguage)

      ' OK is returned only when the region or language differs from the stored settings.
      ' Otherwise the result is Cancel.
      Me.DialogResult = DialogResult.OK
    Else
      ' No changes
      Me.DialogResult = DialogResult.Cancel
    End If
    ' The form is hidden rather than closed, so the caller can still read its DialogResult.
    Me.Hide()
  End Sub

  Private Sub cbxRegion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxRegion.SelectedIndexChanged
    ' Changing the region from Europe to Americas while Deutsch is selected leaves only English,
    ' which is selected.
    PopulateLanguageComboBox()
  End Sub
#End Region
End Class
