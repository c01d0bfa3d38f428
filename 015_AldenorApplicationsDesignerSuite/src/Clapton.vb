' Wraps a ClaptonW licensing component behind shared members, turns one query into a ClaptonInfo
' snapshot, and names the numeric codes its calls use. One wrapper instance, created by the
' Clapton shared constructor, backs every Clapton member, so resets, queries and reads of bits or
' reference codes all act on the same state. GetLicenseInfo resets that wrapper and queries it.
' Only on a zero result does it read the reference code and all 61 licence bits into a
' ClaptonInfo, whose helpers then read fixed bit positions. ClaptonErrorCodes names protocol
' values, remove flags, states, types and error results.
Imports ClaptonW
Imports SIL = ClaptonW.ClaptonWrapperClass

''' <summary>
''' ClaptonInfo is a value type, but LicenseBits is an array reference, so copies of one ClaptonInfo
''' share the same bits. The helpers index LicenseBits directly, so it must already be allocated
''' with enough entries, as GetLicenseInfo does with 61.
''' </summary>
Public Structure ClaptonInfo
Public MachineCode As String
''' <summary>
''' Filled only when the query succeeds; after a failed query every entry keeps its default of
''' False.
''' </summary>
Public LicenseBits() As Boolean
Public LastErrorCode As Integer
Public LastErrorMessage As String
Public IsLicensed As Boolean

Public Function LicensedForDsProfessional() As Boolean
    Return LicenseBits(0)
End Function
Public Function LicensedForPdfViewer() As Boolean
    Return LicenseBits(17)
End Function
Public Function LicensedForOaeOnly() As Boolean
    Return LicenseBits(24)
End Function
Public Function LicensedForDsProjectExplorer() As Boolean
    ' True when bit 0 or bit 24 is set; e.g. bit 0 False and bit 24 True gives True.
    Return (LicensedForDsProfessional() OrElse LicensedForOaeOnly())
End Function
End Structure

Public Class Clapton
    ''' <summary>
    ''' Shared, so one wrapper instance serves all callers and its state carries over between calls.
    ''' </summary>
    Private Shared ClaptonW As ClaptonWrapper
    ''' <summary>
    ''' Runs once, before any member of this class first touches ClaptonW.
    ''' </summary>
    Shared Sub New()
        ClaptonW = New SIL
    End Sub

Public Shared Sub Reset()
    ClaptonW.Reset()
End Sub
''' <summary>
''' Builds a fresh snapshot on every call; nothing is cached between calls.
''' </summary>
Public Shared Function GetLicenseInfo() As ClaptonInfo
    Dim strMsg = String.Empty
    Dim info As New ClaptonInfo()
    ' ReDim with upper bound 60 gives indices 0 through 60, i.e. 61 bits, which covers positions
    ' 0, 17 and 24 read by ClaptonInfo.
    ReDim info.LicenseBits(60)
    ' The wrapper is reset immediately before each query, so every snapshot follows the same
    ' Reset-then-Query call order.
    ClaptonW.Reset()
    Dim lngResult As Integer = ClaptonW.QueryLicenseInfo()
    ' Only a zero result, the same value as SLS_SUCCESS, counts as licensed; any other value,
    ' including the negative SLS_E_* codes, takes the else branch.
    If lngResult = 0 Then '0=success
        Dim strRef = String.Empty
        GetReference(strRef)
        ' Left keeps at most the first 14 characters; a shorter reference, e.g. one of 10
        ' characters, is kept whole.
        info.MachineCode = Left(strRef, 14)
        info.IsLicensed = True
        info.LastErrorCode = lngResult
        info.LastErrorMessage = String.Empty
        Dim i As Int16 = 0
        ' Each array element is passed ByRef, so the wrapper writes the bit straight into its
        ' slot; Int16 easily holds 0 to 60.
        For i = 0 To 60
            ClaptonW.RequestLicenceBit(info.LicenseBits(i), i)
        Next
    Else
        info.IsLicensed = False
        info.LastErrorCode = lngResult
        ' The stored message is the function's return value; MachineCode stays Nothing on this
        ' path.
        info.LastErrorMessage = ClaptonW.GetLastErrorMessage(strMsg)
    End If
    Return info
End Function
''' <summary>
''' Returns the wrapper's result code; the reference itself comes back through the ByRef argument.
''' </summary>
Public Shared Function GetReference(ByRef strReferenceCode As String) As Integer
    Return ClaptonW.GetReference(strReferenceCode)
End Function
Public Shared Function QueryLicenseInfo() As Integer
    Return ClaptonW.QueryLicenseInfo()
End Function
Public Shared Property IsReusableRef() As Boolean
    Get
        Return ClaptonW.IsReusableRef
    End Get
    Set(ByVal value As Boolean)
        ClaptonW.IsReusableRef = value
    End Set
End Property
''' <summary>
''' lngAccessKey is ByRef so the wrapper can write to it; intSetNum defaults to 0 when omitted.
''' </summary>
Public Shared Function RequestLicence(ByRef lngAccessKey As Integer, Optional ByVal intSetNum As Int16 = 0) As Integer
    Return ClaptonW.RequestLicence(lngAccessKey, intSetNum)
End Function
Public Shared ReadOnly Property EndDate() As Date
    Get
        Return ClaptonW.EndDate
    End Get
End Property
Public Shared Function SetLicence(ByVal strReferenceCode As String, ByVal strLicenseKey As String) As Integer
    Return ClaptonW.SetLicence(strReferenceCode, strLicenseKey)
End Function
Public Shared Function GivebackLicence(ByRef strGivebackCode As String) As Integer
    Return ClaptonW.GivebackLicence(strGivebackCode)
End Function
''' <summary>
''' When omitted, the challenge defaults to an empty string and the flags default to zero.
''' </summary>
Public Shared Function RemoveLicence(Optional ByVal strChallenge As String = "", Optional ByVal lngFlags As Integer = 0) As Integer
    Return ClaptonW.RemoveLicence(strChallenge, lngFlags)
End Function
Public Shared Function RequestLicenceBit(ByRef boolAccessBit As Boolean, ByVal intBitNum As Int16) As Integer
    Return ClaptonW.RequestLicenceBit(boolAccessBit, intBitNum)
End Function
''' <summary>
''' Declared without Shared, so callers need a Clapton instance, yet it reads the same shared
''' wrapper as every other member.
''' </summary>
Public Function GetLastErrorMessage(ByRef strErrorMessage As String) As String
    Return ClaptonW.GetLastErrorMessage(strErrorMessage)
End Function
End Class

Public Class ClaptonErrorCodes
    Public Const SLS_NO_PROTOCOL As Integer = &H0
    Public Const SLS_BASIC_PROTOCOL As Integer = &H1

    ' Function Remove
    Public Const SLS_REMOVE_FILES As Integer = &H1
    Public Const SLS_REMOVE_REGISTRY As Integer = &H2
    Public Const SLS_REMOVE_HISTORY As Integer = &H4
    ''' <summary>
    ''' SLS_REMOVE_ALL is 1 Or 2 Or 4 = 7, the union of the three remove flags above.
    ''' </summary>
    Public Const SLS_REMOVE_ALL As Integer = &H7

    ' Function RequestLicenceState
    Public Const SLS_STATE_UNDEFINED As Integer = &H0
    ''' <summary>
    ''' States are plain values rather than flags: SLS_STATE_EXHAUSTED (3) equals BAD Or EXPIRED, so
    ''' compare states with = instead of bit tests.
    ''' </summary>
    Public Const SLS_STATE_BAD As Integer = &H1
    Public Const SLS_STATE_EXPIRED As Integer = &H2
    Public Const SLS_STATE_EXHAUSTED As Integer = &H3
    Public Const SLS_STATE_OK As Integer = &H8

    ' Function RequestLicenceType
    Public Const SLS_TYPE_UNDEFINED As Integer = &H0
    ''' <summary>
    ''' The type values 1, 2, 4, 8 and upward are single bits, so several can be combined in one
    ''' value.
    ''' </summary>
    Public Const SLS_TYPE_UNIT_METER As Integer = &H1
    Public Const SLS_TYPE_TIME_METER As Integer = &H2
    Public Const SLS_TYPE_EXPIRATION As Integer = &H4
    Public Const SLS_TYPE_CONCURRENCY As Integer = &H8
    Public Const SLS_TYPE_LIFETIME_KEY As Integer = &H100
    ''' <summary>
    ''' Has the same value as SLS_TYPE_LIFETIME_KEY, so a type value cannot tell the two apart; the
    ''' same holds for the two REF names at &amp;H200.
    ''' </summary>
    Public Const SLS_TYPE_REUSABLE_KEY As Integer = &H100
    Public Const SLS_TYPE_LIFETIME_REF As Integer = &H200
    Public Const SLS_TYPE_REUSABLE_REF As Integer = &H200
    Public Const SLS_TYPE_UNEXPORTABLE As Integer = &H400
    Public Const SLS_TYPE_STANDALONE As Integer = &H800

    ' **************** Errors returned by Clapton functions ************************
    ' Generic
    Public Const SLS_SUCCESS As Integer = &H0
    ''' <summary>
    ''' &amp;H80041000 has its top bit set, so as an Integer it is negative (-2147217408). Every
    ''' SLS_E_* code ORs a small index into it, e.g. SLS_E_LICENCE_EXPIRED = &amp;H80041016, so all
    ''' error codes are negative and distinct from SLS_SUCCESS.
    ''' </summary>
    Public Const SLS_ERROR As Integer = &H80041000
    Public Const SLS_E_SYSTEM_ERROR As Integer = SLS_ERROR Or &H1
    Public Const SLS_E_PRODUCT_CODE As Integer = SLS_ERROR Or &H2
    Public Const SLS_E_REFERENCE_CODE As Integer = SLS_ERROR Or &H3
    Public Const SLS_E_MACHINE_CODE As Integer = SLS_ERROR Or &H4
    Public Const SLS_E_SYSTEM_TIME As Integer = SLS_ERROR Or &H5
    Public Const SLS_E_OUT_OF_MEMORY As Integer = SLS_ERROR Or &H6
    Public Const SLS_E_OUT_OF_HANDLE As Integer = SLS_ERROR Or &H7
    Public Const SLS_E_CHALLENGE_ILLEGAL As Integer = SLS_ERROR Or &H8
    Public Const SLS_E_CHALLENGE_UNSUPORTED As Integer = SLS_ERROR Or &H9
    Public Const SLS_E_CONNECTION_ID As Integer = SLS_ERROR Or &HA
    Public Const SLS_E_QUEUE_NUMBER As Integer = SLS_ERROR Or &HB
    Public Const SLS_E_QUEUE_TOO_LONG As Integer = SLS_ERROR Or &HC
    Public Const SLS_E_DATABASE_PATH As Integer = SLS_ERROR Or &HD
    Public Const SLS_E_SUIT_ID As Integer = SLS_ERROR Or &HE
    Public Const SLS_E_SUIT_UNREGISTERED As Integer = SLS_ERROR Or &HF
    Public Const SLS_E_AUGUMENT_INVALID As Integer = SLS_ERROR Or &H10

    ' Licencing
    Public Const SLS_E_LICENCE_HANDLE As Integer = SLS_ERROR Or &H11
    Public Const SLS_E_LICENCE_UNREGISTERED As Integer = SLS_ERROR Or &H12
    Public Const SLS_E_LICENCE_UNDEFINED As Integer = SLS_ERROR Or &H13

    Public Const SLS_E_LICENCE_EXCEEDED As Integer = SLS_ERROR Or &H14
    Public Const SLS_E_LICENCE_EXHAUSTED As Integer = SLS_ERROR Or &H15
    Public Const SLS_E_LICENCE_EXPIRED As Integer = SLS_ERROR Or &H16
    Public Const SLS_E_LICENCE_INVALID As Integer = SLS_ERROR Or &H17
    Public Const SLS_E_LICENCE_SUSPENDED As Integer = SLS_ERROR Or &H18
    Public Const SLS_E_LICENCE_TERMINATED As Integer = SLS_ERROR Or &H19
    Public Const SLS_E_LICENCE_UNAVAILABLE As Integer = SLS_ERROR Or &H1A

    ' Unit
    Public Const SLS_E_UNIT_UNDEFINED As Integer = SLS_ERROR Or &H1B
    Public Const SLS_E_UNIT_EXCEEDED As Integer = SLS_ERROR Or &H1C
    ''' <summary>
    ''' Private, so unlike its neighbours it is visible only inside this class.
    ''' </summary>
    Private Const SLS_E_PRODUCT_INDEX As Integer = SLS_ERROR Or &H1D

    ' Security
    Public Const SLS_E_BAD_SECRET As Integer = SLS_ERROR Or &H1E
    Public Const SLS_E_BAD_MAC As Integer = SLS_ERROR Or &H1F

    ' File errors
    Public Const SLS_E_FILE_NOT_FOUND As Integer = SLS_ERROR Or &H20
    Public Const SLS_E_FILE_BAD_PATH As Integer = SLS_ERROR Or &H21
    Public Const SLS_E_FILE_TOO_MANY As Integer = SLS_ERROR Or &H22
    Public Const SLS_E_FILE_ACCESS_DENIED As Integer = SLS_ERROR Or &H23
    Public Const SLS_E_FILE_BAD_HANDLE As Integer = SLS_ERROR Or &H24
    Public Const SLS_E_FILE_BAD_SEEK As Integer = SLS_ERROR Or &H25
    Public Const SLS_E_FILE_HARDIO As Integer = SLS_ERROR Or &H26
    Public Const SLS_E_FILE_SHARING As Integer = SLS_ERROR Or &H27
    Public Const SLS_E_FILE_LOCKING As Integer = SLS_ERROR Or &H28
    Public Const SLS_E_FILE_DISK_FULL As Integer = SLS_ERROR Or &H29
    Public Const SLS_E_FILE_EOF As Integer = SLS_ERROR Or &H2A
    Public Const SLS_E_FILE_BAD_CRC As Integer = SLS_ERROR Or &H2B
    Public Const SLS_E_FILE_BAD_SIGNATURE As Integer = SLS_ERROR Or &H2C
    Public Const SLS_E_FILE_BAD_DATA As Integer = SLS_ERROR Or &H2D
    Public Const SLS_E_DISK_BAD_SIGNATURE As Integer = SLS_ERROR Or &H2E
    Public Const SLS_E_FILE_REMOVE_FAILED As Integer = SLS_ERROR Or &H2F

    ' Path related errors
    Public Const SLS_E_PATH_INVALID As Integer = SLS_ERROR Or &H30
    Public Const SLS_E_PATH_CREATE As Integer = SLS_ERROR Or &H31
    Public Const SLS_E_PATH_ACCESS_DENIED As Integer = SLS_ERROR Or &H32

    ' Registry related errors
    Public Const SLS_E_REG_FAILURE As Integer = SLS_ERROR Or &H33

    ' Data integrity errors
    Public Const SLS_E_BAD_LICENCE As Integer = SLS_ERROR Or &H34
    Public Const SLS_E_BAD_REGISTRY As Integer = SLS_ERROR Or &H35
    Public Const SLS_E_BAD_MACHINE As Integer = SLS_ERROR Or &H36

    ' Operation specific errors
    Public Const SLS_E_OP_MACHINE_CODE As Integer = SLS_ERROR Or &H37
    Public Const SLS_E_OP_MACHINE_SIGN As Integer = SLS_ERROR Or &H38
    Public Const SLS_E_OP_FILE_SIGN As Integer = SLS_ERROR Or &H39
    Public Const SLS_E_OP_DISK_SIGN As Integer = SLS_ERROR Or &H3A
    Public Const SLS_E_OP_TERMINATION As Integer = SLS_ERROR Or &H3B

    ' Licence related errors
    Public Const SLS_E_LICENCE_BAD_TIME As Integer = SLS_ERROR Or &H3C
    Public Const SLS_E_LICENCE_BAD_UNIT As Integer = SLS_ERROR Or &H3D
    Public Const SLS_E_LICENCE_BAD_DATE As Integer = SLS_ERROR Or &H3E
    Public Const SLS_E_LICENCE_BAD_COUSERS As Integer = SLS_ERROR Or &H3F
    Public Const SLS_E_LICENCE_BAD_ACCESSKEY As Integer = SLS_ERROR Or &H40
    Public Const SLS_E_LICENCE_BAD_LICKEY As Integer = SLS_ERROR Or &H41

    Public Const SLS_E_IMPORT_BAD_LICKEY As Integer = SLS_ERROR Or &H42
    Public Const SLS_E_IMPORT_BAD_SOURCE As Integer = SLS_ERROR Or &H43
    Public Const SLS_E_REINSATTE_BAD_SOURCE As Integer = SLS_ERROR Or &H44

    Public Const SLS_E_EXPORT_NOT_ALLOWED As Integer = SLS_ERROR Or &H45
    Public Const SLS_E_BAD_USER_INDEX As Integer = SLS_ERROR Or &H46
    Public Const SLS_E_UPID_SIGNATURE_REF As Integer = SLS_ERROR Or &H47
    Public Const SLS_E_UMID_SIGNATURE_REF As Integer = SLS_ERROR Or &H48
    Public Const SLS_E_UPID_SIGNATURE_KEY As Integer = SLS_ERROR Or &H49
    Public Const SLS_E_REF_SIGNATURE_KEY As Integer = SLS_ERROR Or &H4A
End Class
