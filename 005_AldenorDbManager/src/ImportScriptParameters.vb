' Carries the context an import script runs with: the library, server, file paths, status form,
' interactive flag, message list, lookup tables and expression-evaluation settings. The
' constructor creates the message list, the evaluation parameters and the lookup tables. The
' LookupTables setter copies each assignment into the evaluation parameters, so both refer to the
' same collection. CopyForInclude derives the context for an included script; most settings pass
' straight through, but the include gets a cloned symbol table and its own messages and lookup
' tables.
Imports Aldenor.Windows.Forms
Imports Aldenor.Windows
Imports Aldenor.Types
Imports Aldenor.Types.Collections
Imports Aldenor.Data
Imports Aldenor.Data.Collections

Public Class ImportScriptParameters
    Private mqlibQLibrary As QLibrary
    Private msrvServer As SwServer
    Private mstrRootPath As String
    Private mstrScriptPath As String
    Private mstrPathList As String
    Private mfrmStatusForm As ISwStatusForm
    Private mboolInteractive As Boolean
    Private mepExpressionEvaluateParameters As Data.Expressions.SwExpressionEvaluateParameters
    Private mcollMessageList As SwMessageCollection
    Private mcollLookupTables As SwLookupTableCollection

    'This function prepares a copy of an ImportScriptParameters object to be passed
    'for an ImportScriptInclude function call.
    Public Function CopyForInclude() As ImportScriptParameters
        Dim ip As New ImportScriptParameters
        ' These settings pass to the include unchanged.
        ip.QLibrary = QLibrary
        ip.RootPath = RootPath
        ip.ScriptPath = ScriptPath
        ip.PathList = PathList
        ip.StatusForm = StatusForm
        ip.Interactive = Interactive
        ip.Server = Server
        ' The include evaluates against the result of Clone on the caller's symbol table, not the
        ' caller's collection object. Its other evaluation settings, MessageList and LookupTables
        ' stay as its own constructor made them.
        ip.ExpressionEvaluateParameters.SymbolTableVariantCollection = ExpressionEvaluateParameters.SymbolTableVariantCollection.Clone
        CopyForInclude = ip
    End Function

    Public Property QLibrary() As QLibrary
        Get
            Return mqlibQLibrary
        End Get
        Set(ByVal Value As QLibrary)
            mqlibQLibrary = Value
        End Set
    End Property
    Public Property Server() As SwServer
        Get
            Return msrvServer
        End Get
        Set(ByVal Value As SwServer)
            msrvServer = Value
        End Set
    End Property

    Public Property RootPath() As String
        Get
            Return mstrRootPath
        End Get
        Set(ByVal Value As String)
            mstrRootPath = Value
        End Set
    End Property
    Public Property ScriptPath() As String
        Get
            Return mstrScriptPath
        End Get
        Set(ByVal Value As String)
            mstrScriptPath = Value
        End Set
    End Property
    Public Property PathList() As String
        Get
            Return mstrPathList
        End Get
        Set(ByVal Value As String)
            mstrPathList = Value
        End Set
    End Property

    Public Property Interactive() As Boolean
        Get
            Return mboolInteractive
        End Get
        Set(ByVal Value As Boolean)
            mboolInteractive = Value
        End Set
    End Property

    Public Property StatusForm() As ISwStatusForm
        Get
            Return mfrmStatusForm
        End Get
        Set(ByVal Value As ISwStatusForm)
            mfrmStatusForm = Value
        End Set
    End Property

    Public Property MessageList() As SwMessageCollection
        Get
            Return mcollMessageList
        End Get
        Set(ByVal Value As SwMessageCollection)
            mcollMessageList = Value
        End Set
    End Property
    Public Property ExpressionEvaluateParameters() As Data.Expressions.SwExpressionEvaluateParameters
        Get
            Return mepExpressionEvaluateParameters
        End Get
        Set(ByVal Value As Data.Expressions.SwExpressionEvaluateParameters)
            mepExpressionEvaluateParameters = Value
        End Set
    End Property
    Public Property LookupTables() As SwLookupTableCollection
        Get
            Return mcollLookupTables
        End Get
        Set(ByVal Value As SwLookupTableCollection)
            mcollLookupTables = Value
            ' Needs mepExpressionEvaluateParameters to exist already, or this line throws
            ' NullReferenceException. It keeps the evaluator pointed at the same lookup tables as
            ' this object.
            mepExpressionEvaluateParameters.LookupTables = Value
        End Set
    End Property
    Public Sub New()
        MessageList = New SwMessageCollection
        ' Order matters: this must be created before LookupTables is assigned on the next line,
        ' because the LookupTables setter writes into it.
        ExpressionEvaluateParameters = New Data.Expressions.SwExpressionEvaluateParameters
        LookupTables = New SwLookupTableCollection
    End Sub


End Class
