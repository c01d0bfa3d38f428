Imports System.Math
Imports Aldenor.Types
Imports Aldenor.System
Imports Aldenor.Data
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Aldenor.Windows
Imports Aldenor.Collections.Generic

Namespace UI.Clapton

#Region "Class VeltaLiaClaptonAccount"
    Public Class VeltaLiaClaptonAccount

        Public Const MAXSYNCHFAILS As Integer = 2

        Private mvarLicenseAccountNumber As Integer
        Private mvarCustomerAccountNumber As Integer
        Private mvarCreatedDate As DateTime
        Private mvarLicenseIsActive As Boolean
        Private mvarFeatureString As String = String.Empty
        Private mvarHardExpirationDate As DateTime
        Private mvarPeriodDays As Integer
        Private mvarUserValidationMethods As String = String.Empty
        Private mvarPasscode As String = String.Empty
        Private mvarMachineCode As String = String.Empty
        Private mvarMachineName As String = String.Empty
        Private mvarRegisteredUserNumber As Integer

        Private mvarNextExpirationDate As DateTime
        Private mvarUserComments As String = String.Empty
        Private mvarSwComments As String = String.Empty
        Private mvarSynchGuid As Guid
        Private mvarNumSynchFails As Integer
        Private mvarLastUpdated As DateTime
        Private mvarLocalTimestamp As DateTime
        Private mvarDisableMessage As String = String.Empty

#Region "Property Accessors"
        Public Property LicenseAccountNumber() As Integer
            Get
                Return mvarLicenseAccountNumber
            End Get
            Set(ByVal value As Integer)
                mvarLicenseAccountNumber = value
            End Set
        End Property

        Public Property CustomerAccountNumber() As Integer
            Get
                Return mvarCustomerAccountNumber
            End Get
            Set(ByVal value As Integer)
                mvarCustomerAccountNumber = value
            End Set
        End Property

        Public Property CreatedDate() As DateTime
            Get
                Return mvarCreatedDate
            End Get
            Set(ByVal value As DateTime)
                mvarCreatedDate = value
            End Set
        End Property

        Public Property LicenseIsActive() As Boolean
            Get
                Return mvarLicenseIsActive
            End Get
            Set(ByVal value As Boolean)
                mvarLicenseIsActive = value
            End Set
        End Property

        Public Property FeatureString() As String
            Get
                Return mvarFeatureString
            End Get
            Set(ByVal value As String)
                mvarFeatureString = value
            End Set
        End Property

        Public Property HardExpirationDate() As DateTime
            Get
                Return mvarHardExpirationDate
            End Get
            Set(ByVal value As DateTime)
                mvarHardExpirationDate = value
            End Set
        End Property

        Public Property PeriodDays() As Integer
            Get
                Return mvarPeriodDays
            End Get
            Set(ByVal value As Integer)
                mvarPeriodDays = value
            End Set
        End Property

        Public Property Passcode() As String
            Get
                Return mvarPasscode
            End Get
            Set(ByVal value As String)
                mvarPasscode = value
            End Set
        End Property

        Public Property MachineCode() As String
            Get
                Return mvarMachineCode
            End Get
            Set(ByVal value As String)
                mvarMachineCode = value
            End Set
        End Property

        Public Property MachineName() As String
            Get
                Return mvarMachineName
            End Get
            Set(ByVal value As String)
                mvarMachineName = value
            End Set
        End Property

        Public Property RegisteredUserNumber() As Integer
            Get
                Return mvarRegisteredUserNumber
            End Get
            Set(ByVal value As Integer)
                mvarRegisteredUserNumber = value
            End Set
        End Property

        Public Property NextExpirationDate() As DateTime
            Get
                Return mvarNextExpirationDate
            End Get
            Set(ByVal value As DateTime)
                mvarNextExpirationDate = value
            End Set
        End Property

        Public Property UserComments() As String
            Get
                Return mvarUserComments
            End Get
            Set(ByVal value As String)
                mvarUserComments = value
            End Set
        End Property

        Public Property SwComments() As String
            Get
                Return mvarSwComments
            End Get
            Set(ByVal value As String)
                mvarSwComments = value
            End Set
        End Property

        Public Property UserValidationMethods() As String
            Get
                Return mvarUserValidationMethods
            End Get
            Set(ByVal value As String)
                mvarUserValidationMethods = value
            End Set
        End Property

        Public Property SynchGuid() As Guid
            Get
                Return mvarSynchGuid
            End Get
            Set(ByVal Value As Guid)
                mvarSynchGuid = Value
            End Set
        End Property

        Public Property NumSynchFails() As Integer
            Get
                Return mvarNumSynchFails
            End Get
            Set(ByVal Value As Integer)
                mvarNumSynchFails = Value
            End Set
        End Property

        'This is used for syncing only
        Public Property LastUpdated() As DateTime
            Get
                Return mvarLastUpdated
            End Get
            Set(ByVal Value As DateTime)
                mvarLastUpdated = Value
            End Set
        End Property

        'This does not need to be saved
        Public Property LocalTimestamp() As DateTime
            Get
                Return mvarLocalTimestamp
            End Get
            Set(ByVal Value As DateTime)
                mvarLocalTimestamp = Value
            End Set
        End Property

        'If when licence is saved locally this is not empty, the program should terminate
        'with this message.
        Public Property DisableMessage() As String
            Get
                Return mvarDisableMessage
            End Get
            Set(ByVal Value As String)
                mvarDisableMessage = Value
            End Set
        End Property

#End Region

#Region "Private Functions"


        'If values are not loaded correctly (Encrypting and decrypting from locally saved file) this will allow us to detect
        'a tampered file. Should be customized for each project.
        Private Function EK() As String
            Dim s_NumberDecimalSeparator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim s_NumberGroupSeparator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator

            Dim sTest As Double = 26.828366297560617

            Return sTest.ToString.Replace(s_NumberDecimalSeparator, "X").Replace(s_NumberGroupSeparator, "X")
        End Function


#End Region

#Region "Shared Functions and Subs"
        Private Shared Function ClaptonFileName() As String
            Return IO.SwFile.ApplicationPathWithTrailingSlash + "license.key"
        End Function

        Public Shared Function GetMachineCode() As String
            Dim strVolumeNumberDec As Integer
            Dim strVolumeNumberHex As String
            Dim strMachineCode As String

            strVolumeNumberDec = SwWin32.IO.GetVolumeSerialNumber("C:\")
            strVolumeNumberDec = Ceiling(CDbl(strVolumeNumberDec) * strVolumeNumberDec * PI) Mod Integer.MaxValue

            strVolumeNumberHex = Global.Aldenor.Types.SwString.StrRight("00000000" + strVolumeNumberDec.ToString, 8)
            strMachineCode = Global.Aldenor.Types.SwString.StrLeft(strVolumeNumberHex, 4) + "-" + Global.Aldenor.Types.SwString.StrRight(strVolumeNumberHex, 4)

            Return strMachineCode
        End Function

        Public Shared Function GetRandomPasscode() As String
            Dim rngRandom As Global.System.Security.Cryptography.RandomNumberGenerator
            Dim bytRandom(3) As Byte
            Dim strIntValue As String

            rngRandom = Global.System.Security.Cryptography.RandomNumberGenerator.Create()
            rngRandom.GetBytes(bytRandom)
            strIntValue = (111111111 + CInt(BitConverter.ToUInt32(bytRandom, 0) Mod 888888888UI)).ToString

            Return Mid(strIntValue, 1, 3) + "-" + Mid(strIntValue, 4, 3) + "-" + Mid(strIntValue, 7, 3)
        End Function

        'This function is kind of not necessary, but is kind of cute. so I'll leave it.
        Public Shared Sub RemoveLicense()
            IO.SwFile.FileDelete(ClaptonFileName, False)
        End Sub

#End Region


        Public Property HasModuleSsCore1() As Boolean
            Get
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                Return params.GetParameterBoolean("ModuleSsCore1", False)
            End Get
            Set(ByVal value As Boolean)
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                params.SetParameterValue("ModuleSsCore1", value.ToString())

                FeatureString = params.ToString(";")
            End Set
        End Property

        Public Property HasModuleSsCore2() As Boolean
            Get
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                Return params.GetParameterBoolean("ModuleSsCore2", False)
            End Get
            Set(ByVal value As Boolean)
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                params.SetParameterValue("ModuleSsCore2", value.ToString())

                FeatureString = params.ToString(";")
            End Set
        End Property

        Public Property HasModuleSsCore3() As Boolean
            Get
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                Return params.GetParameterBoolean("ModuleSsCore3", False)
            End Get
            Set(ByVal value As Boolean)
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                params.SetParameterValue("ModuleSsCore3", value.ToString())

                FeatureString = params.ToString(";")
            End Set
        End Property

        Public Property HasModuleSsNw8kConversion() As Boolean
            Get
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                Return params.GetParameterBoolean("ModuleSsNw8kConversion", False)
            End Get
            Set(ByVal value As Boolean)
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                params.SetParameterValue("ModuleSsNw8kConversion", value.ToString())

                FeatureString = params.ToString(";")
            End Set

        End Property

        Public Property HasModuleSsNiagaraTools() As Boolean
            Get
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                Return params.GetParameterBoolean("ModuleSsNiagaraTools", False)
            End Get
            Set(ByVal value As Boolean)
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                params.SetParameterValue("ModuleSsNiagaraTools", value.ToString())

                FeatureString = params.ToString(";")
            End Set

        End Property

        Public Property HasModuleSsPrometheus() As Boolean
            Get
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                Return params.GetParameterBoolean("ModuleSsPrometheus", False)
            End Get
            Set(ByVal value As Boolean)
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                params.SetParameterValue("ModuleSsPrometheus", value.ToString())

                FeatureString = params.ToString(";")
            End Set

        End Property

        Public Property HasModuleSsEstimator() As Boolean
            Get
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                Return params.GetParameterBoolean("ModuleSsEstimator", False)
            End Get
            Set(ByVal value As Boolean)
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                params.SetParameterValue("ModuleSsEstimator", value.ToString())

                FeatureString = params.ToString(";")
            End Set

        End Property

        Public Property HasFeatureDeveloperMode() As Boolean
            Get
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                Return params.GetParameterBoolean("FeatureDeveloperMode", False)
            End Get
            Set(ByVal value As Boolean)
                Dim params As SwParameterCollection = SwParameterCollection.FromString(FeatureString, ";", "=")

                params.SetParameterValue("FeatureDeveloperMode", value.ToString())

                FeatureString = params.ToString(";")
            End Set

        End Property

        Public Function FeatureDisplayString() As String
            Dim s As String = String.Empty

            If HasModuleSsCore1 Then
                s += "Aldenor Studio: Core Module "
                If HasModuleSsCore3 Then
                    s += "(Full)"
                ElseIf HasModuleSsCore2 Then
                    s += "(Technician)"
                Else
                    s += "(Basic)"
                End If

                If HasModuleSsNw8kConversion Then s += ", Network 8000 Conversion Tools"
                If HasModuleSsNiagaraTools Then s += ", Niagara Tools"
                If HasModuleSsPrometheus Then s += ", Prometheus"
                If HasModuleSsEstimator Then s += ", Estimating Package"
            End If

            If HasFeatureDeveloperMode Then
                s += "; DeveloperMode"
            End If

            If s.Length = 0 Then s = "None"
            Return s
        End Function


        'Call this to load from dr returned by stored procedure
        Public Sub LoadFromDataRow(ByVal dr As DataRow)
            LicenseAccountNumber = SwDataRow.GetIntegerValue(dr, "LicenseAccountNumber", 0, 0)
            CustomerAccountNumber = SwDataRow.GetIntegerValue(dr, "CustomerAccountNumber", 0, 0)

            CreatedDate = SwDataRow.GetDateValue(dr, "CreatedDate")
            LicenseIsActive = SwDataRow.GetBooleanValue(dr, "LicenseIsActive")
            FeatureString = SwDataRow.GetStringValue(dr, "FeatureString", "", "")
            HardExpirationDate = SwDataRow.GetDateValue(dr, "HardExpirationDate")
            PeriodDays = SwDataRow.GetIntegerValue(dr, "PeriodDays", 0, 0)
            UserValidationMethods = SwDataRow.GetStringValue(dr, "UserValidationMethods", "", "")
            Passcode = SwDataRow.GetStringValue(dr, "Passcode", "", "")
            MachineCode = SwDataRow.GetStringValue(dr, "MachineCode", "", "")
            MachineName = SwDataRow.GetStringValue(dr, "MachineName", "", "")
            RegisteredUserNumber = SwDataRow.GetIntegerValue(dr, "RegisteredUserNumber", 0, 0)

            NextExpirationDate = SwDataRow.GetDateValue(dr, "NextExpirationDate")
            UserComments = SwDataRow.GetStringValue(dr, "UserComments", "", "")
            SwComments = SwDataRow.GetStringValue(dr, "SwComments", "", "")
            SynchGuid = SwDataRow.GetGuidValue(dr, "SynchGuid")
            LastUpdated = SwDataRow.GetDateValue(dr, "LastUpdated")

        End Sub


#Region "ToString"
        Private Function ToPlainTextString() As String
            Dim sb As New Text.StringBuilder
            Dim cult As Global.System.Globalization.CultureInfo = Global.System.Globalization.CultureInfo.CreateSpecificCulture("en-US")

            sb.AppendLine("LicenseAccountNumber=" + LicenseAccountNumber.ToString)
            sb.AppendLine("CustomerAccountNumber=" + CustomerAccountNumber.ToString)
            sb.AppendLine("CreatedDate=" + CreatedDate.ToString(cult))
            sb.AppendLine("LicenseIsActive=" + LicenseIsActive.ToString)
            sb.AppendLine("FeatureString=" + FeatureString)
            sb.AppendLine("HardExpirationDate=" + HardExpirationDate.ToString)
            sb.AppendLine("PeriodDays=" + PeriodDays.ToString)
            sb.AppendLine("UserValidationMethods=" + UserValidationMethods)
            sb.AppendLine("Passcode=" + Passcode)
            sb.AppendLine("MachineCode=" + MachineCode)
            sb.AppendLine("MachineName=" + MachineName)
            sb.AppendLine("RegisteredUserNumber=" + RegisteredUserNumber.ToString)

            sb.AppendLine("NextExpirationDate=" + NextExpirationDate.ToString(cult))
            sb.AppendLine("UserComments=" + UserComments.Replace(vbCrLf, "|~|"))
            sb.AppendLine("SwComments=" + SwComments.Replace(vbCrLf, "|~|"))
            sb.AppendLine("SynchGuid=" + SynchGuid.ToString)
            sb.AppendLine("LastUpdated=" + LastUpdated.ToString(cult))
            sb.AppendLine("LocalTimestamp=" + LocalTimestamp.ToString(cult))
            sb.AppendLine("DisableMessage=" + DisableMessage)
            sb.AppendLine("NumSynchFails=" & NumSynchFails)

            Return sb.ToString
        End Function

        Public Function ToEncryptedString() As String
            Dim s As String = ToPlainTextString()
            Return Global.Aldenor.Types.SwString.EncryptTripleDes(s, EK)
        End Function
#End Region

#Region "LoadFromString"
        Private Sub LoadFromPlainTextString(ByVal str As String)
            Dim coll As SwParameterCollection = SwParameterCollection.FromString(str, vbCrLf, "=")

            LicenseAccountNumber = coll.GetParameterInteger("LicenseAccountNumber", 0)
            CustomerAccountNumber = coll.GetParameterInteger("CustomerAccountNumber", 0)
            CreatedDate = coll.GetParameterDate("CreatedDate")
            LicenseIsActive = coll.GetParameterBoolean("LicenseIsActive", False)
            FeatureString = coll.GetParameterString("FeatureString", "")
            HardExpirationDate = coll.GetParameterDate("HardExpirationDate")
            PeriodDays = coll.GetParameterInteger("PeriodDays", 0)
            UserValidationMethods = coll.GetParameterString("UserValidationMethods", "")
            Passcode = coll.GetParameterString("Passcode", "")
            MachineCode = coll.GetParameterValue("MachineCode", "")
            MachineName = coll.GetParameterValue("MachineName", "")
            RegisteredUserNumber = coll.GetParameterInteger("RegisteredUserNumber", 0)

            NextExpirationDate = coll.GetParameterDate("NextExpirationDate")
            UserComments = coll.GetParameterString("UserComments", "").Replace("|~|", vbCrLf)
            SwComments = coll.GetParameterString("SwComments", "").Replace("|~|", vbCrLf)

            SynchGuid = coll.GetParameterGuid("SynchGuid")
            LastUpdated = coll.GetParameterDate("LastUpdated")
            LocalTimestamp = coll.GetParameterDate("LocalTimestamp")
            DisableMessage = coll.GetParameterString("DisableMessage", "")
            NumSynchFails = coll.GetParameterInteger("NumSynchFails", 0)

        End Sub

        Public Function LoadFromEncryptedString(ByVal strEncrypted As String) As String
            Dim strError As String = String.Empty
            Dim strDecrypted As String

            strDecrypted = Global.Aldenor.Types.SwString.DecryptTripleDes(strEncrypted, EK, strError)

            If (strError <> String.Empty) Then
                'different license.key
                Return "The license.key file is corrupted."
            End If

            LoadFromPlainTextString(strDecrypted)
            Return String.Empty

        End Function
#End Region

        Public Function SaveLocally() As String
            Dim strRet As String
            LocalTimestamp = Now

            strRet = IO.SwFile.FileWriteAll(ClaptonFileName, ToEncryptedString)
            If strRet <> String.Empty Then
                RecordError("Unable to save file: " & strRet)
                strRet = "Error S0C19"
            Else

            End If
            Return strRet
        End Function

        Public Shared Function LicenseExists() As Boolean
            Return IO.SwFile.FileExists(ClaptonFileName)
        End Function

        Public Function LoadLocally() As String
            Dim strRet As String
            Dim strError As String = String.Empty
            Dim strEncryptedFileContents As String

            strEncryptedFileContents = IO.SwFile.FileReadAll(ClaptonFileName, strError)

            If strError <> String.Empty Then
                RecordError("Unable to load file: " & strError)
                strRet = "R38CE"
            Else
                strRet = LoadFromEncryptedString(strEncryptedFileContents)
                If strRet <> String.Empty Then
                    Return strRet
                Else
                    Return String.Empty
                End If
            End If

            Return strRet
        End Function


        'Call RecordError instead of SwEventLog methods because of possible 
        'errors caused by call to standard library while dealing with standard
        'library.
        Public Shared Sub RecordError(ByVal strError As String)
            Dim strErrorFileName As String
            Dim sw As System.IO.StreamWriter

            strErrorFileName = IO.SwFile.ApplicationPathWithTrailingSlash & "license.err"
            strError = DateTime.Now.ToString(SwDate.DateTimeFormat) & ": " & strError

            sw = Nothing
            If (IO.SwFile.FileExists(strErrorFileName)) Then
                sw = New System.IO.StreamWriter(New System.IO.FileStream(strErrorFileName, System.IO.FileMode.Append))
            Else
                sw = New System.IO.StreamWriter(New System.IO.FileStream(strErrorFileName, System.IO.FileMode.Create))
            End If

            sw.WriteLine(strError)
            sw.Close()
        End Sub

    End Class
#End Region


#Region "Class VeltaLiaClaptonAccountList"
    Public Class VeltaLiaClaptonAccountList
        Inherits List(Of VeltaLiaClaptonAccount)

#Region "Add Functions"
#End Region

#Region "Load/Save"
#End Region

    End Class
#End Region

End Namespace
