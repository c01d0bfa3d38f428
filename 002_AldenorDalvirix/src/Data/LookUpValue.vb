' Holds one lookup entry, which is an integer value with default, override, German and regional
' short texts plus alternate import spellings, and picks which text to show from the current
' language and region in DalvirixGlobals. Entries are built either from explicit values or from a
' DataRow, whose pipe-separated alternate columns are split into arrays. HasText matches incoming
' text case-insensitively against the default text and the region's alternates, and ExistsInRegion
' reports the region flags parsed from the row. GetDisplayText puts the region's short text over
' DisplayText, which itself switches to German text or falls back to the default.
Imports Aldenor.Data.SwDataRow


Namespace Data
Public Class LookUpValue
    Private mvarValue As Integer
    Private mvarDefaultDisplayText As String
    ''' <summary>
    ''' Stays Nothing unless set, and HasText then treats the AM region as having no alternates.
    ''' </summary>
    Private mvarAmAlternateImportText() As String
    Private mvarDisplayText As String

    Private mvarAmShortText As String         ' Short version of text for labels (i.e. white boxes). Used when the x in 'Flow, gpm' label instead of 'Flow, gallons per minute' would be helpful
    Private mvarEuShortText As String         ' Short version of text for labels (i.e. white boxes). Used when the x in 'Flow, gpm' label instead of 'Flow, gallons per minute' would be helpful
    Private mvarEuAlternateImportText() As String
    ''' <summary>
    ''' Set from the row's ExistsIn column, and ExistsInRegion reads one of these two flags.
    ''' </summary>
    Private mvarExistsInAm As Boolean
    Private mvarExistsInEu As Boolean


    Private mvarDeDisplayText As String
    Private mvarDeShortText As String

#Region " Constructors "

    Public Sub New(ByVal intValue As Integer, ByVal strText As String)
        Value = intValue
        DefaultDisplayText = strText
    End Sub
    ''' <summary>
    ''' Alternates are stored only for the AM region, so the EU alternates stay Nothing.
    ''' </summary>
    Public Sub New(ByVal intId As Integer, ByVal strValue As String, ByVal strAlternates() As String)
        Value = intId
        DefaultDisplayText = strValue
        AmAlternateImportText = strAlternates
    End Sub
    ''' <summary>
    ''' The third string becomes the DisplayText override, which is kept separate from the default
    ''' text.
    ''' </summary>
    Public Sub New(ByVal intId As Integer, ByVal strValue As String, ByVal strDisplayText As String)
        Me.New(intId, strValue)
        DisplayText = strDisplayText
    End Sub
    ''' <summary>
    ''' Only the AM short text is set here. The EU short text stays Nothing, so outside German
    ''' GetDisplayText falls through to DisplayText for EU.
    ''' </summary>
    Public Sub New(ByVal intId As Integer, ByVal strValue As String, ByVal strDisplayText As String, ByVal strShortText As String)
        Me.New(intId, strValue, strDisplayText)
        AmShortText = strShortText
    End Sub
    Public Sub New(ByVal dr As System.Data.DataRow)
        Value = GetIntegerValue(dr, "Value", -1, 0)
        DefaultDisplayText = GetStringValue(dr, "DefaultDisplayText", "", "")

        ' The column holds alternates separated by pipes, so "gpm|GPM" becomes two entries. An
        ' empty column leaves the array Nothing rather than an array holding one empty string.
        Dim buffer As String = GetStringValue(dr, "AmAltImportText", "", "")
        If buffer <> String.Empty Then
            AmAlternateImportText = buffer.Split("|"c)
        End If

        AmShortText = GetStringValue(dr, "AmShortText", "", "")

        buffer = GetStringValue(dr, "EuAltImportText", "", "")
        If buffer <> String.Empty Then
            EuAlternateImportText = buffer.Split("|"c)
        End If

        EuShortText = GetStringValue(dr, "EuShortText", "", "")

        DeDisplayText = GetStringValue(dr, "DeDisplayText", "", "")
        DeShortText = GetStringValue(dr, "DeShortText", "", "")

        ' These are lowercased substring checks, so "AM,EU" sets both flags, "Eu" sets only
        ' ExistsInEu, and a value with neither sets both to False.
        Dim strExistsIn As String = GetStringValue(dr, "ExistsIn", "", "").ToLower()
        ExistsInAm = strExistsIn.Contains("am")
        ExistsInEu = strExistsIn.Contains("eu")
    End Sub

#End Region

#Region " Properties "
    Public Property Value() As Integer
        Get
            Return mvarValue
        End Get

        Set(ByVal Value As Integer)
            mvarValue = Value
        End Set
    End Property
    Public Property DefaultDisplayText() As String
        Get
            Return mvarDefaultDisplayText
        End Get
        Set(ByVal Value As String)
            mvarDefaultDisplayText = Value
        End Set
    End Property
    Public Property DisplayText() As String
        Get
            ' German wins over any override and returns DeDisplayText as it is, even when empty.
            ' Otherwise an override that is Nothing or empty compares equal to String.Empty in VB,
            ' so DefaultDisplayText is returned.
            If DalvirixGlobals.Current.Language = DalvirixLanguage.DE Then
                Return DeDisplayText
            Else
                If mvarDisplayText = String.Empty Then
                    Return DefaultDisplayText
                Else
                    Return mvarDisplayText
                End If
            End If
        End Get
        Set(ByVal Value As String)
            mvarDisplayText = Value
        End Set
    End Property
    Public Property AmShortText() As String
        Get
            ' Only Nothing falls back to DisplayText. An empty string set here is returned
            ' unchanged, and GetDisplayText then skips it.
            If mvarAmShortText Is Nothing Then
                Return DisplayText
            Else
                Return mvarAmShortText
            End If
        End Get
        Set(ByVal value As String)
            mvarAmShortText = value
        End Set
    End Property
    Public Property AmAlternateImportText() As String()
        Get
            Return mvarAmAlternateImportText
        End Get
        Set(ByVal Value() As String)
            mvarAmAlternateImportText = Value
        End Set
    End Property

    Public Property EuShortText() As String
        Get
            ' Unlike AmShortText there is no fallback here, so outside German the stored value is
            ' returned even when it is Nothing.
            If DalvirixGlobals.Current.Language = DalvirixLanguage.DE Then
                Return DeShortText
            Else
                Return mvarEuShortText
            End If
        End Get
        Set(ByVal value As String)
            mvarEuShortText = value

        End Set
    End Property

    Public Property EuAlternateImportText() As String()
        Get
            Return mvarEuAlternateImportText
        End Get
        Set(ByVal Value() As String)
            mvarEuAlternateImportText = Value
        End Set
    End Property
    Public Property ExistsInEu() As Boolean
        Get
            Return mvarExistsInEu
        End Get
        Set(ByVal Value As Boolean)
            mvarExistsInEu = Value
        End Set
    End Property
    Public Property ExistsInAm() As Boolean
        Get
            Return mvarExistsInAm
        End Get
        Set(ByVal Value As Boolean)
            mvarExistsInAm = Value
        End Set
    End Property
    Public Property DeShortText() As String
        Get
            Return mvarDeShortText
        End Get
        Set(ByVal Value As String)
            mvarDeShortText = Value
        End Set
    End Property
    Public Property DeDisplayText() As String
        Get
            Return mvarDeDisplayText
        End Get
        Set(ByVal Value As String)
            mvarDeDisplayText = Value
        End Set
    End Property


#End Region

#Region " Methods "
    Public Function ExistsInRegion(ByVal intRegion As DalvirixRegion) As Boolean
        ' Any region other than AM reads the EU flag.
        If intRegion = DalvirixRegion.AM Then
            Return ExistsInAm
        Else
            Return ExistsInEu
        End If
    End Function
    ''' <summary>
    ''' Both strValue and DefaultDisplayText must be non-Nothing, because ToLower is called on each.
    ''' A match on the default text holds for every region, so "flow" matches a default of "Flow"
    ''' before any alternates are checked. A region that is neither AM nor EU skips both loops and
    ''' returns False.
    ''' </summary>
    Public Function HasText(ByVal strValue As String, ByVal region As DalvirixRegion) As Boolean
        If strValue.ToLower() = DefaultDisplayText.ToLower() Then Return True

        Select Case region
            Case DalvirixRegion.AM
                Dim s As String
                ' Nothing means the region has no alternates, so only the default text could have
                ' matched.
                If AmAlternateImportText Is Nothing Then Return False
                For Each s In AmAlternateImportText
                    If strValue.ToLower() = s.ToLower() Then Return True
                Next

            Case DalvirixRegion.EU
                If EuAlternateImportText Is Nothing Then Return False
                Dim s As String
                For Each s In EuAlternateImportText
                    If strValue.ToLower() = s.ToLower() Then Return True
                Next
        End Select

        Return False
    End Function
    Public Function GetDisplayText() As String
        ' This function exists just so that we can access the Display text from VBScript
        'and possibly override in the future
        ' An empty regional short text falls through to DisplayText. Region picks the short text,
        ' while language alone picks the German texts.
        If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
            If AmShortText <> String.Empty Then
                Return AmShortText
            End If
        Else
            If EuShortText <> String.Empty Then
                Return EuShortText
            End If
        End If
        Return DisplayText
    End Function
#End Region

End Class
End Namespace
