' Builds one controller description from a data row and can hand its per-type tables to a fresh
' instance. The constructor creates the counts object and the four name tables, so LoadFromDataRow
' can fill them through the property getters instead of assigning new objects. LoadFromDataRow
' reads three identity columns and seven count columns. It then loops over the seven type codes to
' fill the four tables, one entry per type code. CloneShallowFromMaster gives a new instance this
' object's counts and tables but leaves its identity fields at their defaults.
Option Explicit On
Option Strict On

Imports Aldenor.Types
Imports Aldenor.Data
Imports System

Namespace Prometheus
    ''' <summary>
    ''' Controller details from one spreadsheet row: identity, point counts per type, and per-type
    ''' tables of names and cell references.
    ''' </summary>
    Public Class VeltaLiaPrometheusControllerInfo
        Private mvarControllerID As Int32
        Private mvarControllerName As String
        Private mvarDsItemCode As String
        ''' <summary>
        ''' Count and name holders are set by the constructor and replaced only through the setters
        ''' below, which accept any value without checks.
        ''' </summary>
        Private mvarPointCounts As PointCounts
        Private mvarPointTypeTrueNames As PointTypeNames
        Private mvarCellPointNames As PointTypeNames
        Private mvarCellSoftwareNames As PointTypeNames
        ''' <summary>
        ''' Despite the name, this table holds strings read from the "&lt;type&gt;CellDisable"
        ''' columns, stored the same way as the other name tables.
        ''' </summary>
        Private mvarCellDisable As PointTypeNames

        '---------------------------------------------------------------------------------'
        '   Exposed Members
        '---------------------------------------------------------------------------------'
        Public Overridable Property ControllerID() As Int32
            Get
                Return mvarControllerID
            End Get
            Set(ByVal value As Int32)
                mvarControllerID = value
            End Set
        End Property

        Public Overridable Property ControllerName() As String
            Get
                Return mvarControllerName
            End Get
            Set(ByVal value As String)
                mvarControllerName = value
            End Set
        End Property

        Public Overridable Property DsItemCode() As String
            Get
                Return mvarDsItemCode
            End Get
            Set(ByVal value As String)
                mvarDsItemCode = value
            End Set
        End Property

        Public Overridable Property PointCounts() As PointCounts
            Get
                Return mvarPointCounts
            End Get
            Set(ByVal value As PointCounts)
                mvarPointCounts = value
            End Set
        End Property

        Public Overridable Property PointTypeTrueNames() As PointTypeNames
            Get
                Return mvarPointTypeTrueNames
            End Get
            Set(ByVal value As PointTypeNames)
                mvarPointTypeTrueNames = value
            End Set
        End Property

        Public Overridable Property CellPointNames() As PointTypeNames
            Get
                Return mvarCellPointNames
            End Get
            Set(ByVal value As PointTypeNames)
                mvarCellPointNames = value
            End Set
        End Property

        Public Overridable Property CellSoftwareNames() As PointTypeNames
            Get
                Return mvarCellSoftwareNames
            End Get
            Set(ByVal value As PointTypeNames)
                mvarCellSoftwareNames = value
            End Set
        End Property

        Public Overridable Property CellDisable() As PointTypeNames
            Get
                Return mvarCellDisable
            End Get
            Set(ByVal value As PointTypeNames)
                mvarCellDisable = value
            End Set
        End Property

        ''' <summary>
        ''' LoadFromDataRow writes straight into these objects through their properties, so they
        ''' must exist before it runs.
        ''' </summary>
        Public Sub New()
            ' These must be assigned here, not lazily, because LoadFromDataRow calls members such
            ' as PointCounts.UI and CellDisable.SetPointTypeName directly on the getter results.
            Me.PointCounts = New PointCounts()
            PointTypeTrueNames = New PointTypeNames()
            CellPointNames = New PointTypeNames()
            CellSoftwareNames = New PointTypeNames()
            CellDisable = New PointTypeNames()
        End Sub

        '---------------------------------------------------------------------------------'
        '   Methods
        '---------------------------------------------------------------------------------'
        Public Function CloneShallowFromMaster() As VeltaLiaPrometheusControllerInfo
            ' ControllerID, ControllerName and DsItemCode are not carried over. The new instance
            ' keeps their defaults: 0 and Nothing.
            Dim info As New VeltaLiaPrometheusControllerInfo()
            ' Each assignment replaces the object the new instance's constructor just created with
            ' this instance's value, so the constructor's empty tables are discarded.
            info.PointCounts = Me.PointCounts
            info.PointTypeTrueNames = Me.PointTypeTrueNames
            info.CellPointNames = Me.CellPointNames
            info.CellSoftwareNames = Me.CellSoftwareNames
            info.CellDisable = Me.CellDisable
            Return info
        End Function

        '---------------------------------------------------------------------------------'
        '   Shared Methods
        '---------------------------------------------------------------------------------'
        Public Shared Function LoadFromDataRow( _
                ByVal dr As DataRow _
            ) As VeltaLiaPrometheusControllerInfo

            ' The instance comes back from the constructor with an empty counts object and empty
            ' tables, which the rest of this method fills in place.
            Dim info As New VeltaLiaPrometheusControllerInfo()

            ' The identity fields are read before the counts and names, but nothing below depends
            ' on them; the order of these reads could change without affecting the result.
            info.ControllerID = SwDataRow.GetIntegerValue(dr, "ControllerID", 0, 0)
            info.ControllerName = SwDataRow.GetStringValue(dr, "ControllerName", "", "")
            info.DsItemCode = SwDataRow.GetStringValue(dr, "DsItemCode", "", "")
            ' Count columns follow the pattern "<type>Count", for example "UICount". AO is read
            ' here along with the others.
            info.PointCounts.UI = SwDataRow.GetIntegerValue(dr, "UICount", 0, 0)
            ' Each count goes into its own member of PointCounts, and the column name always
            ' matches the member name followed by "Count", so AI is read from "AICount".
            info.PointCounts.AI = SwDataRow.GetIntegerValue(dr, "AICount", 0, 0)
            info.PointCounts.DI = SwDataRow.GetIntegerValue(dr, "DICount", 0, 0)
            info.PointCounts.UO = SwDataRow.GetIntegerValue(dr, "UOCount", 0, 0)
            info.PointCounts.AO = SwDataRow.GetIntegerValue(dr, "AOCount", 0, 0)
            info.PointCounts.DO = SwDataRow.GetIntegerValue(dr, "DOCount", 0, 0)
            info.PointCounts.SLink = SwDataRow.GetIntegerValue(dr, "SLinkCount", 0, 0)

            ' Name columns are built as type plus suffix, so "DI" + "CellDisable" reads column
            ' "DICellDisable". AO name columns are read here along with the others.
            Dim strTypes() As String = {"UI", "AI", "DI", "UO", "AO", "DO", "SLink"}

            ' For each type the same code is the key passed to SetPointTypeName and the prefix of
            ' the column name. For "SLink" the loop reads SLinkTrueName, SLinkCellPointName,
            ' SLinkCellSoftwareName and SLinkCellDisable. That makes 7 types times 4 columns, or
            ' 28 lookups in all.
            For Each strType As String In strTypes
                ' The same SwDataRow string reader and the same arguments serve all four tables,
                ' so each table entry receives the text of its matching column.
                info.PointTypeTrueNames.SetPointTypeName(strType, SwDataRow.GetStringValue(dr, strType + "TrueName", "", ""))
                info.CellPointNames.SetPointTypeName(strType, SwDataRow.GetStringValue(dr, strType + "CellPointName", "", ""))
                info.CellSoftwareNames.SetPointTypeName(strType, SwDataRow.GetStringValue(dr, strType + "CellSoftwareName", "", ""))
                info.CellDisable.SetPointTypeName(strType, SwDataRow.GetStringValue(dr, strType + "CellDisable", "", ""))
            Next

            ' The returned instance has a fresh set of tables, not shared with any other instance
            ' unless CloneShallowFromMaster is called on it later.
            Return info
        End Function

    End Class
End Namespace
