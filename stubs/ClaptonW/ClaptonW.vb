' Stand-in for the ClaptonW COM licence wrapper (no licence service here): every query and request is refused with a system error; no call can make a licence valid.
Imports System.Runtime.InteropServices

Namespace ClaptonW

    Public Interface ClaptonWrapper
        ReadOnly Property EndDate As Date
        Property IsReusableRef As Boolean
        Sub Reset()
        Function QueryLicenseInfo() As Integer
        Function GetReference(ByRef strReferenceCode As String) As Integer
        Function RequestLicence(ByRef lngAccessKey As Integer, intSetNum As Short) As Integer
        Function RequestLicenceBit(ByRef boolAccessBit As Boolean, intBitNum As Short) As Integer
        Function SetLicence(strReferenceCode As String, strLicenseKey As String) As Integer
        Function GivebackLicence(ByRef strGivebackCode As String) As Integer
        Function RemoveLicence(strChallenge As String, lngFlags As Integer) As Integer
        Function GetLastErrorMessage(ByRef strErrorMessage As String) As String
    End Interface

    <ProgId("ClaptonW.ClaptonWrapper")>
    Public Class ClaptonWrapperClass
        Implements ClaptonWrapper

        ''' <summary>SLS_E_SYSTEM_ERROR: the licence system is not available.</summary>
        Private Const Refused As Integer = &H80041001
        Private Const RefusedMessage As String = "The licence service is not available on this machine."

        Public ReadOnly Property EndDate As Date Implements ClaptonWrapper.EndDate
            Get
                Return Date.MinValue
            End Get
        End Property
        ''' <summary>Whether GetReference keeps the same reference code; it grants nothing.</summary>
        Public Property IsReusableRef As Boolean Implements ClaptonWrapper.IsReusableRef
        Public Sub Reset() Implements ClaptonWrapper.Reset
        End Sub
        Public Function QueryLicenseInfo() As Integer Implements ClaptonWrapper.QueryLicenseInfo
            Return Refused
        End Function
        Public Function GetReference(ByRef strReferenceCode As String) As Integer Implements ClaptonWrapper.GetReference
            strReferenceCode = String.Empty
            Return Refused
        End Function
        Public Function RequestLicence(ByRef lngAccessKey As Integer, intSetNum As Short) As Integer Implements ClaptonWrapper.RequestLicence
            lngAccessKey = 0
            Return Refused
        End Function
        Public Function RequestLicenceBit(ByRef boolAccessBit As Boolean, intBitNum As Short) As Integer Implements ClaptonWrapper.RequestLicenceBit
            boolAccessBit = False
            Return Refused
        End Function
        Public Function SetLicence(strReferenceCode As String, strLicenseKey As String) As Integer Implements ClaptonWrapper.SetLicence
            Return Refused
        End Function
        Public Function GivebackLicence(ByRef strGivebackCode As String) As Integer Implements ClaptonWrapper.GivebackLicence
            strGivebackCode = String.Empty
            Return Refused
        End Function
        Public Function RemoveLicence(strChallenge As String, lngFlags As Integer) As Integer Implements ClaptonWrapper.RemoveLicence
            Return Refused
        End Function
        Public Function GetLastErrorMessage(ByRef strErrorMessage As String) As String Implements ClaptonWrapper.GetLastErrorMessage
            strErrorMessage = RefusedMessage
            Return RefusedMessage
        End Function
    End Class
End Namespace
