' Declares two enumerations of node property options. The first holds bit flags for where a
' property is loaded and saved, how it is shown and edited, and how it is searched. Several of its
' names share one value. The second lists calculation functions, each given its own bit.
Option Explicit On
Option Strict On
Option Compare Binary

Imports Aldenor.Qt.Globals.VeltaLiaGlobals
Imports Aldenor.Qt.Dx
Imports Aldenor.DataLayer.SwDataObjectList
Imports Aldenor.DataLayer.SwDbPersist
Imports Aldenor.DataLayer.SwDataObjectBase
Imports Aldenor.DataLayer.SwDataObject
Imports Aldenor.DataLayer.SwDataObjectXmlAttributes
Imports Aldenor.DataLayer.SwDataObjectCodeList
Imports Aldenor.DataLayer.SwReflectUtils
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.Node.Paths
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Bacnet
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Utilities

Imports Microsoft.Office.Interop

Imports Microsoft.VisualBasic
Imports Aldenor.Qt.Node.Base

Namespace Node.Base

    ''' <summary>
    ''' Bit flags to be tested with And. InXml is LoadFromXml Or SaveToXml (3), and InDatabase is
    ''' LoadFromDatabase Or SaveToDatabase (12). The names from LoadSaveToXml on are other names
    ''' for the same bits.
    ''' </summary>
    Public Enum VeltaLiaNodePropertyFlags
        None = &H0
        LoadFromXml = &H1
        SaveToXml = &H2
        InXml = &H3
        LoadFromDatabase = &H4
        SaveToDatabase = &H8
        InDatabase = &HC
        IsPrimaryKey = &H10
        DontAllowUserEdit = &H20
        IsQtnid = &H40
        AllowFreeForm = &H80
        Visible = &H100
        SaveToFolder = &H200
        InNodeLocalObject = &H400
        IgnoreWhenCalculatingNodeMatch = &H800
        Scannable = &H1000
        NonSearchable = &H2000
        DontShowInUI = &H4000
        LoadSaveToXml = InXml
        Persisted = InXml
        CreateXmlProperty = InXml
        NonVisibleInXml = InXml
        ''' <summary>
        ''' LoadSaveFromDatabase is only 4 and LoadSaveToDatabase only 8. DatabaseField carries both
        ''' bits (12).
        ''' </summary>
        LoadSaveFromDatabase = LoadFromDatabase
        LoadSaveToDatabase = SaveToDatabase
        DatabaseField = InDatabase
        PrimaryKey = IsPrimaryKey
        [ReadOnly] = DontAllowUserEdit
        ''' <summary>
        ''' Editable is 0, so testing flags And Editable always yields 0. It only means that
        ''' DontAllowUserEdit is absent.
        ''' </summary>
        Editable = None
        Display = Visible
        OnPropertySheet = Visible
        ''' <summary>
        ''' All is 3 Or 12 Or &amp;H100 = &amp;H10F. It leaves out IsPrimaryKey, DontAllowUserEdit
        ''' and every bit from &amp;H200 up.
        ''' </summary>
        All = InXml Or InDatabase Or Visible
        AllProperties = All
    End Enum

    ''' <summary>
    ''' Values are powers of two apart from None.
    ''' </summary>
    Public Enum VeltaLiaNodePropertyPzCalcFunction
        None = 0
        FlagsString = 1
        FilterString = 2
        FlagsDisplayText = 4
        PropertyValueCodeList = 8
    End Enum

End Namespace
