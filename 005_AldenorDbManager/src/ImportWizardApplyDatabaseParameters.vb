' Holds the import wizard's choice of where imported changes go: either straight into a database
' file, or into a copy that starts from one file and is saved to another. LoadFromIni and
' SaveToIni read and write the same seven keys in one INI section. Enums are stored by member
' name, so a saved section reloads to the same values. ToRtfString describes the current choice in
' tagged text and converts it to RTF for display.
Option Explicit On

Imports Aldenor.IO.SwIniFile
Imports Aldenor.Lib
Imports Aldenor.Data.Expressions
Imports Aldenor.Types
Imports Aldenor.Crypto
Imports Aldenor.Varia
Imports Aldenor.Xml
Imports Aldenor.Remote.Objects

Public Class ImportWizardApplyDatabaseParameters

    ''' <summary>
    ''' Selects which settings apply: ApplyDirectTo with ApplyDirectToAnotherFileName for a direct
    ''' apply, or the two ApplyToCopy settings and their file names for a copy.
    ''' </summary>
    Public ApplyHow As ImportWizardApplyHowType
    Public ApplyDirectTo As ImportWizardApplyWhichType
    Public ApplyToCopyStart As ImportWizardApplyWhichType
    Public ApplyToCopySave As ImportWizardApplyWhichType
    ''' <summary>
    ''' In ToRtfString, each file name is shown only when its matching setting is not
    ''' ApplyToCurrent; for the direct case, the setting must be exactly ApplyToAnother.
    ''' </summary>
    Public ApplyDirectToAnotherFileName As String
    Public ApplyToCopyStartFileName As String
    Public ApplyToCopySaveFileName As String

    Public Sub LoadFromIni(ByVal iniFile As Aldenor.IO.SwIniFile, ByVal strSection As String)

        ' A missing entry reads as "", and SwEnum.Parse is given a default as its last argument.
        ' The defaults are a direct apply to the current file, or a copy that starts from another
        ' file and is saved over the current one.
        ApplyHow = SwEnum.Parse(GetType(ImportWizardApplyHowType), iniFile.ReadEntry(strSection, "ApplyHow", "", False), ImportWizardApplyHowType.ApplyToDirect)
        ApplyDirectTo = SwEnum.Parse(GetType(ImportWizardApplyWhichType), iniFile.ReadEntry(strSection, "ApplyDirectTo", "", False), ImportWizardApplyWhichType.ApplyToCurrent)
        ApplyToCopyStart = SwEnum.Parse(GetType(ImportWizardApplyWhichType), iniFile.ReadEntry(strSection, "ApplyToCopyStart", "", False), ImportWizardApplyWhichType.ApplyToAnother)
        ApplyToCopySave = SwEnum.Parse(GetType(ImportWizardApplyWhichType), iniFile.ReadEntry(strSection, "ApplyToCopySave", "", False), ImportWizardApplyWhichType.ApplyToCurrent)
        ApplyDirectToAnotherFileName = iniFile.ReadEntry(strSection, "ApplyDirectToAnotherFileName", "", False)
        ApplyToCopyStartFileName = iniFile.ReadEntry(strSection, "ApplyToCopyStartFileName", "", False)
        ApplyToCopySaveFileName = iniFile.ReadEntry(strSection, "ApplyToCopySaveFileName", "", False)

    End Sub

    Public Function SaveToIni(ByVal iniFile As Aldenor.IO.SwIniFile, ByVal strSection As String) As Boolean

        ' ToString writes the enum member name, which is the form SwEnum.Parse reads back in
        ' LoadFromIni.
        iniFile.WriteEntry(strSection, "ApplyHow", CType(ApplyHow, System.Enum).ToString)
        iniFile.WriteEntry(strSection, "ApplyDirectTo", CType(ApplyDirectTo, System.Enum).ToString)
        iniFile.WriteEntry(strSection, "ApplyToCopyStart", CType(ApplyToCopyStart, System.Enum).ToString)
        iniFile.WriteEntry(strSection, "ApplyToCopySave", CType(ApplyToCopySave, System.Enum).ToString)
        iniFile.WriteEntry(strSection, "ApplyDirectToAnotherFileName", ApplyDirectToAnotherFileName)
        iniFile.WriteEntry(strSection, "ApplyToCopyStartFileName", ApplyToCopyStartFileName)
        iniFile.WriteEntry(strSection, "ApplyToCopySaveFileName", ApplyToCopySaveFileName)

    End Function

    ''' <summary>
    ''' strCurrentDatabaseFile is inserted wherever a setting is ApplyToCurrent, and an empty file
    ''' name shows as a bold NOT SPECIFIED. For example, with ApplyToCopy, start ApplyToCurrent and
    ''' save ApplyToAnother with no name, the text names the current file and then says the result
    ''' is saved to NOT SPECIFIED. If ApplyHow matches neither branch, the text stays empty.
    ''' </summary>
    Public Function ToRtfString(ByVal strCurrentDatabaseFile As String) As String

        Dim strRetTT As String = String.Empty

        if (ApplyHow = ImportWizardApplyHowType.ApplyToDirect) then
            if (ApplyDirectTo = ImportWizardApplyWhichType.ApplyToCurrent) then
                strRetTT = "The changes will be applied <b>Directly<\b> to the <b>Current<\b> Database File: <p>        " & strCurrentDatabaseFile
            elseif (ApplyDirectTo = ImportWizardApplyWhichType.ApplyToAnother) then
                strRetTT = "The changes will be applied <b>Directly<\b> to the following Database File: <p>        " & SwString.IIf((ApplyDirectToAnotherFileName = ""), "<b>NOT SPECIFIED<\b>", ApplyDirectToAnotherFileName)
            end if
        elseif (ApplyHow = ImportWizardApplyHowType.ApplyToCopy) then
            strRetTT = "The changes will be applied to a <b>Copy<\b> of "
            if (ApplyToCopyStart = ImportWizardApplyWhichType.ApplyToCurrent) then
                strRetTT &= "the <b>Current<\b> Database File: <p>        " & strCurrentDatabaseFile & "<p>"
            else
                strRetTT &= "the following Database File: <p>        " & SwString.IIf((ApplyToCopyStartFileName = ""), "<b>NOT SPECIFIED<\b>", ApplyToCopyStartFileName) & "<p>"
            end if
            ' Adds an extra break after the start-file paragraph, separating the source
            ' description from the save description.
            strRetTT &= "<p>"
            strRetTT &= "The resulting Database will be <b>Saved<\b> to "
            if (ApplyToCopySave = ImportWizardApplyWhichType.ApplyToCurrent) then
                strRetTT &= "the <b>Current<\b> Database File <p>        " & strCurrentDatabaseFile & "<p>"
            else
                strRetTT &= "the following Database File:  <p>        " & SwString.IIf((ApplyToCopySaveFileName = ""), "<b>NOT SPECIFIED<\b>", ApplyToCopySaveFileName) & "<p>"
            end if
        end if

        ' The <b>, <\b> and <p> tags written above are the tagged-text markup that
        ' SwRtf.FromTaggedText converts to RTF.
        Return SwRtf.FromTaggedText(strRetTT)

    End Function

End Class
