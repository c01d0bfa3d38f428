Public Class Clapton

    Public Shared Sub Reset()
    End Sub

    Public Shared Function GetLicenseInfo() As ClaptonInfo
        Return Nothing
    End Function

    Public Shared Function GetReference(ByRef strReferenceCode As String) As Integer
        Return 0
    End Function

    Public Shared Function QueryLicenseInfo() As Integer
        Return 0
    End Function

    Public Shared Property IsReusableRef() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Shared Function RequestLicence(ByRef lngAccessKey As Integer, Optional ByVal intSetNum As Short = 0) As Integer
        Return 0
    End Function

    Public Shared ReadOnly Property EndDate() As DateTime
        Get
            Return Nothing
        End Get
    End Property

    Public Shared Function SetLicence(ByVal strReferenceCode As String, ByVal strLicenseKey As String) As Integer
        Return 0
    End Function

    Public Shared Function GivebackLicence(ByRef strGivebackCode As String) As Integer
        Return 0
    End Function

    Public Shared Function RemoveLicence(Optional ByVal strChallenge As String = "", Optional ByVal lngFlags As Integer = 0) As Integer
        Return 0
    End Function

    Public Shared Function RequestLicenceBit(ByRef boolAccessBit As Boolean, ByVal intBitNum As Short) As Integer
        Return 0
    End Function

    Public Function GetLastErrorMessage(ByRef strErrorMessage As String) As String
        Return String.Empty
    End Function

End Class

Public Class ClaptonErrorCodes
    Public Const SLS_NO_PROTOCOL As Integer = 0
    Public Const SLS_BASIC_PROTOCOL As Integer = 1
    Public Const SLS_REMOVE_FILES As Integer = 1
    Public Const SLS_REMOVE_REGISTRY As Integer = 2
    Public Const SLS_REMOVE_HISTORY As Integer = 4
    Public Const SLS_REMOVE_ALL As Integer = 7
    Public Const SLS_STATE_UNDEFINED As Integer = 0
    Public Const SLS_STATE_BAD As Integer = 1
    Public Const SLS_STATE_EXPIRED As Integer = 2
    Public Const SLS_STATE_EXHAUSTED As Integer = 3
    Public Const SLS_STATE_OK As Integer = 8
    Public Const SLS_TYPE_UNDEFINED As Integer = 0
    Public Const SLS_TYPE_UNIT_METER As Integer = 1
    Public Const SLS_TYPE_TIME_METER As Integer = 2
    Public Const SLS_TYPE_EXPIRATION As Integer = 4
    Public Const SLS_TYPE_CONCURRENCY As Integer = 8
    Public Const SLS_TYPE_LIFETIME_KEY As Integer = 256
    Public Const SLS_TYPE_REUSABLE_KEY As Integer = 256
    Public Const SLS_TYPE_LIFETIME_REF As Integer = 512
    Public Const SLS_TYPE_REUSABLE_REF As Integer = 512
    Public Const SLS_TYPE_UNEXPORTABLE As Integer = 1024
    Public Const SLS_TYPE_STANDALONE As Integer = 2048
    Public Const SLS_SUCCESS As Integer = 0
    Public Const SLS_ERROR As Integer = -2147217408
    Public Const SLS_E_SYSTEM_ERROR As Integer = -2147217407
    Public Const SLS_E_PRODUCT_CODE As Integer = -2147217406
    Public Const SLS_E_REFERENCE_CODE As Integer = -2147217405
    Public Const SLS_E_MACHINE_CODE As Integer = -2147217404
    Public Const SLS_E_SYSTEM_TIME As Integer = -2147217403
    Public Const SLS_E_OUT_OF_MEMORY As Integer = -2147217402
    Public Const SLS_E_OUT_OF_HANDLE As Integer = -2147217401
    Public Const SLS_E_CHALLENGE_ILLEGAL As Integer = -2147217400
    Public Const SLS_E_CHALLENGE_UNSUPORTED As Integer = -2147217399
    Public Const SLS_E_CONNECTION_ID As Integer = -2147217398
    Public Const SLS_E_QUEUE_NUMBER As Integer = -2147217397
    Public Const SLS_E_QUEUE_TOO_LONG As Integer = -2147217396
    Public Const SLS_E_DATABASE_PATH As Integer = -2147217395
    Public Const SLS_E_SUIT_ID As Integer = -2147217394
    Public Const SLS_E_SUIT_UNREGISTERED As Integer = -2147217393
    Public Const SLS_E_AUGUMENT_INVALID As Integer = -2147217392
    Public Const SLS_E_LICENCE_HANDLE As Integer = -2147217391
    Public Const SLS_E_LICENCE_UNREGISTERED As Integer = -2147217390
    Public Const SLS_E_LICENCE_UNDEFINED As Integer = -2147217389
    Public Const SLS_E_LICENCE_EXCEEDED As Integer = -2147217388
    Public Const SLS_E_LICENCE_EXHAUSTED As Integer = -2147217387
    Public Const SLS_E_LICENCE_EXPIRED As Integer = -2147217386
    Public Const SLS_E_LICENCE_INVALID As Integer = -2147217385
    Public Const SLS_E_LICENCE_SUSPENDED As Integer = -2147217384
    Public Const SLS_E_LICENCE_TERMINATED As Integer = -2147217383
    Public Const SLS_E_LICENCE_UNAVAILABLE As Integer = -2147217382
    Public Const SLS_E_UNIT_UNDEFINED As Integer = -2147217381
    Public Const SLS_E_UNIT_EXCEEDED As Integer = -2147217380
    Private Const SLS_E_PRODUCT_INDEX As Integer = -2147217379
    Public Const SLS_E_BAD_SECRET As Integer = -2147217378
    Public Const SLS_E_BAD_MAC As Integer = -2147217377
    Public Const SLS_E_FILE_NOT_FOUND As Integer = -2147217376
    Public Const SLS_E_FILE_BAD_PATH As Integer = -2147217375
    Public Const SLS_E_FILE_TOO_MANY As Integer = -2147217374
    Public Const SLS_E_FILE_ACCESS_DENIED As Integer = -2147217373
    Public Const SLS_E_FILE_BAD_HANDLE As Integer = -2147217372
    Public Const SLS_E_FILE_BAD_SEEK As Integer = -2147217371
    Public Const SLS_E_FILE_HARDIO As Integer = -2147217370
    Public Const SLS_E_FILE_SHARING As Integer = -2147217369
    Public Const SLS_E_FILE_LOCKING As Integer = -2147217368
    Public Const SLS_E_FILE_DISK_FULL As Integer = -2147217367
    Public Const SLS_E_FILE_EOF As Integer = -2147217366
    Public Const SLS_E_FILE_BAD_CRC As Integer = -2147217365
    Public Const SLS_E_FILE_BAD_SIGNATURE As Integer = -2147217364
    Public Const SLS_E_FILE_BAD_DATA As Integer = -2147217363
    Public Const SLS_E_DISK_BAD_SIGNATURE As Integer = -2147217362
    Public Const SLS_E_FILE_REMOVE_FAILED As Integer = -2147217361
    Public Const SLS_E_PATH_INVALID As Integer = -2147217360
    Public Const SLS_E_PATH_CREATE As Integer = -2147217359
    Public Const SLS_E_PATH_ACCESS_DENIED As Integer = -2147217358
    Public Const SLS_E_REG_FAILURE As Integer = -2147217357
    Public Const SLS_E_BAD_LICENCE As Integer = -2147217356
    Public Const SLS_E_BAD_REGISTRY As Integer = -2147217355
    Public Const SLS_E_BAD_MACHINE As Integer = -2147217354
    Public Const SLS_E_OP_MACHINE_CODE As Integer = -2147217353
    Public Const SLS_E_OP_MACHINE_SIGN As Integer = -2147217352
    Public Const SLS_E_OP_FILE_SIGN As Integer = -2147217351
    Public Const SLS_E_OP_DISK_SIGN As Integer = -2147217350
    Public Const SLS_E_OP_TERMINATION As Integer = -2147217349
    Public Const SLS_E_LICENCE_BAD_TIME As Integer = -2147217348
    Public Const SLS_E_LICENCE_BAD_UNIT As Integer = -2147217347
    Public Const SLS_E_LICENCE_BAD_DATE As Integer = -2147217346
    Public Const SLS_E_LICENCE_BAD_COUSERS As Integer = -2147217345
    Public Const SLS_E_LICENCE_BAD_ACCESSKEY As Integer = -2147217344
    Public Const SLS_E_LICENCE_BAD_LICKEY As Integer = -2147217343
    Public Const SLS_E_IMPORT_BAD_LICKEY As Integer = -2147217342
    Public Const SLS_E_IMPORT_BAD_SOURCE As Integer = -2147217341
    Public Const SLS_E_REINSATTE_BAD_SOURCE As Integer = -2147217340
    Public Const SLS_E_EXPORT_NOT_ALLOWED As Integer = -2147217339
    Public Const SLS_E_BAD_USER_INDEX As Integer = -2147217338
    Public Const SLS_E_UPID_SIGNATURE_REF As Integer = -2147217337
    Public Const SLS_E_UMID_SIGNATURE_REF As Integer = -2147217336
    Public Const SLS_E_UPID_SIGNATURE_KEY As Integer = -2147217335
    Public Const SLS_E_REF_SIGNATURE_KEY As Integer = -2147217334
End Class
