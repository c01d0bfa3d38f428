' Declares the contract for a utility component along with the event types that report its
' progress. IWpuInterface holds the settings and the operations, and each operation returns a
' String, except GetStationInfo, which returns a StationInfo. IWpuInterfaceEvents exposes a
' Progress method on an IDispatch-only interface so that late-bound COM clients can receive the
' notification. IWpuInterfaceNotify carries only the Progress event. All three Progress
' declarations share one parameterless shape.
Imports System
Imports System.Runtime.InteropServices

''' <summary>
''' Handlers get no arguments, so any progress figures have to be read back from properties such as
''' ProgressBytes.
''' </summary>
Public Delegate Sub WpuInterface_ProgressEventDelegate()

Public Interface IWpuInterface
    Property Abort() As Boolean
    Property ProgressFrequency() As Double
    Property ProgressBytes() As Integer
    Function ProgressBytesString() As String
    Property ApplicationTitle() As String
    ''' <summary>
    ''' Unlike the other operations, this one returns an object and passes its error text back
    ''' through the ByRef strError.
    ''' </summary>
    Function GetStationInfo(ByVal strUrl As String, ByVal strUserID As String, ByVal strPassword As String, ByVal intTimeout As Integer, ByRef strError As String) As StationInfo
    Function BackupStation(ByVal strUrl As String, ByVal strUserID As String, ByVal strPassword As String, ByVal intTimeout As Integer, ByVal strBackupFormat As String, ByVal strSaveToFileName As String) As String
    Function SendEmail(ByVal eInfo As EmailInfo) As String
    Function LaunchDataCollectionUtility(ByVal strAddressList As String, ByVal strWpcFileName As String, ByVal boolAutoRun As Boolean, ByVal strEmailWebServiceUrl As String, ByVal strSmtpServer As String, ByVal intClaptonAccountNumber As Integer, ByVal strClaptonMachineCode As String) As String
    Function LaunchReportGeneratorUtility(ByVal strWprFileName As String, ByVal boolAutoRun As Boolean, ByVal strEmailWebServiceUrl As String, ByVal strSmtpServer As String, ByVal intClaptonAccountNumber As Integer, ByVal strClaptonMachineCode As String, ByVal strTempDirectory As String) As String
    Function LaunchTaskSchedulerUtility(ByVal strApplicationExeFileName As String) As String
    Function LaunchBatchFileUtility(ByVal strWphFileName As String, ByVal boolAutoRun As Boolean, ByVal strApplicationExeFileName As String) As String
    Function StripSubstringFromBinaryFile(ByVal strFileNameSrc As String, ByVal strFileNameDest As String, ByVal strFind As String) As String
    Function ReplaceSubstringInBinaryFile(ByVal strFileNameSrc As String, ByVal strFileNameDest As String, ByVal strSubString As String, ByVal intPositionZeroBased As Integer, ByVal boolReplace As Boolean) As String
    Event Progress As WpuInterface_ProgressEventDelegate
End Interface

''' <summary>
''' Being IDispatch-only, this interface is bound by name, so Progress here must keep the event's
''' name.
''' </summary>
<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
Public Interface IWpuInterfaceEvents
    Sub Progress()
End Interface

''' <summary>
''' The Progress event alone, for .NET clients that hold the interface rather than the class.
''' </summary>
Public Interface IWpuInterfaceNotify
    Event Progress As WpuInterface_ProgressEventDelegate
End Interface
