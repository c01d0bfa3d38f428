' Stores a display name for each of the seven point types and reads or writes one by its type
' prefix. Both GetPointTypeName and SetPointTypeName uppercase the prefix before matching, so
' "ai", "AI" and "SLink" are all accepted. The prefixes follow the type spellings used by
' PointName and PointCounts.
Namespace Prometheus
  Public Class PointTypeNamesGeneratedBase
    Private mvarUIName As String  'local copy
    Private mvarAIName As String  'local copy
    Private mvarDIName As String  'local copy
    Private mvarUOName As String  'local copy
    Private mvarAOName As String  'local copy
    Private mvarDOName As String  'local copy
    Private mvarSLinkName As String  'local copy

    Public Overridable Property UIName() As String
      Get
        Return mvarUIName
      End Get
      Set(ByVal Value As String)
        mvarUIName = Value
      End Set
    End Property

    Public Overridable Property AIName() As String
      Get
        Return mvarAIName
      End Get
      Set(ByVal Value As String)
        mvarAIName = Value
      End Set
    End Property

    Public Overridable Property DIName() As String
      Get
        Return mvarDIName
      End Get
      Set(ByVal Value As String)
        mvarDIName = Value
      End Set
    End Property

    Public Overridable Property UOName() As String
      Get
        Return mvarUOName
      End Get
      Set(ByVal Value As String)
        mvarUOName = Value
      End Set
    End Property

    Public Overridable Property AOName() As String
      Get
        Return mvarAOName
      End Get
      Set(ByVal Value As String)
        mvarAOName = Value
      End Set
    End Property

    Public Overridable Property DOName() As String
      Get
        Return mvarDOName
      End Get
      Set(ByVal Value As String)
        mvarDOName = Value
      End Set
    End Property

    Public Overridable Property SLinkName() As String
      Get
        Return mvarSLinkName
      End Get
      Set(ByVal Value As String)
        mvarSLinkName = Value
      End Set
    End Property

  End Class

  Public Class PointTypeNames
    Inherits PointTypeNamesGeneratedBase

    ''' <summary>
    ''' Returns String.Empty for an unrecognized prefix. A known type whose name was never set
    ''' returns Nothing, since the string fields start unset. A Nothing prefix throws on ToUpper.
    ''' </summary>
    Public Function GetPointTypeName(ByVal strPointTypePrefix As String) As String
      Select Case strPointTypePrefix.ToUpper
        Case "UI"
          Return UIName
        Case "AI"
          Return AIName
        Case "DI"
          Return DIName
        Case "UO"
          Return UOName
        Case "AO"
          Return AOName
        Case "DO"
          Return DOName
        Case "SLINK"
          Return SLinkName
        Case Else
          Return String.Empty
      End Select
    End Function
    ''' <summary>
    ''' An unrecognized prefix is silently ignored, so nothing is stored and a later
    ''' GetPointTypeName for it returns String.Empty.
    ''' </summary>
    Public Sub SetPointTypeName(ByVal strPointTypePrefix As String, ByVal strValue As String)
      Select Case strPointTypePrefix.ToUpper
        Case "UI"
          UIName = strValue
        Case "AI"
          AIName = strValue
        Case "DI"
          DIName = strValue
        Case "UO"
          UOName = strValue
        Case "AO"
          AOName = strValue
        Case "DO"
          DOName = strValue
        Case "SLINK"
          SLinkName = strValue
      End Select
    End Sub

  End Class
End Namespace
