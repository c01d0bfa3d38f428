' Extends the WinForms ListView with click-to-sort columns, sort arrows in the headers, drag
' images built from the selected rows, header-aware column sizing and an optional painted
' highlight for the selected row. A column click goes through OnColumnClick. It picks a data type
' for the column from ColumnTypes or from an SwColumnHeader and installs a new
' SwListViewItemComparer as ListViewItemSorter. LastColumnClicked carries the sort direction from
' one click to the next. The arrow image keys must name images in SmallImageList, which the
' constructor creates and FormatSetSortingArrows fills. CreateDragCursors renders each selected
' item with CreateItemImage and stacks the results into one bitmap.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Aldenor.Drawing
Imports Aldenor.Windows.Forms

Namespace UI.Application
Public Class VeltaLiaListView
    Inherits ListView

#Region "OnColumnClick Event"

    ''' <summary>
    ''' Starts with no column clicked (-1) and an empty type map, so until SetColumnTypes is called
    ''' every column falls back to its header's sort type.
    ''' </summary>
    Public Sub New()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)

        ' Header arrows and item icons both resolve their keys against this list, so it has to
        ' exist before FormatSetSortingArrows adds images to it.
        Me.SmallImageList = New ImageList()

        mvarLastColumnClicked = -1
        mvarColumnTypes = New Dictionary(Of Integer, SwListViewItemComparer.ListViewItemDataTypes)
    End Sub

    ''' <summary>
    ''' The dictionary reference is stored as given, so later changes the caller makes to it also
    ''' change sorting. Keys are one-based column numbers.
    ''' </summary>
    Public Sub SetColumnTypes(ByVal types As Dictionary(Of Integer, SwListViewItemComparer.ListViewItemDataTypes))
        mvarColumnTypes = types
    End Sub

    Public Sub SetColumnTypes(ByVal intTypes() As SwListViewItemComparer.ListViewItemDataTypes)
        Dim dicTypes As New Dictionary(Of Integer, SwListViewItemComparer.ListViewItemDataTypes)

        For ix As Integer = 0 To intTypes.Length - 1
            ' Keys start at 1 to match the e.Column + 1 lookup in OnColumnClick: an array of three
            ' types maps columns 0, 1 and 2 to keys 1, 2 and 3.
            dicTypes.Add(ix + 1, intTypes(ix))
        Next

        SetColumnTypes(dicTypes)
    End Sub

    ''' <summary>
    ''' Needs at least one selected item, since it reads SelectedItems(0); that item's width and
    ''' height size the canvas.
    ''' </summary>
    Public Sub CreateDragCursors()
        Dim rc As Rectangle = SelectedItems(0).Bounds
        ' -1 means no top edge has been seen yet, so the first item always sets it.
        Dim intLeast As Integer = -1
        Dim intGreatest As Integer = 0

        For Each lvItem As ListViewItem In Me.SelectedItems()
            Dim rcItem As Rectangle = lvItem.Bounds

            If rcItem.Y < intLeast Or intLeast = -1 Then
                intLeast = rcItem.Y
            End If

            If rcItem.Y > intGreatest Then
                intGreatest = rcItem.Y
            End If
        Next

        Dim intWidth As Integer = rc.Width + 16
        ' The canvas spans from the top of the highest selected row to the bottom of the lowest:
        ' rows at Y 20, 36 and 52 with height 16 give 16 + (52 - 20) = 48 pixels.
        Dim intHeight As Integer = rc.Height + (intGreatest - intLeast)
        Dim bmpCanvas As New Bitmap(intWidth, intHeight)
        Dim gx As Graphics = Graphics.FromImage(bmpCanvas)

        For Each lvItem As ListViewItem In Me.SelectedItems()
            Dim bmpItem As Bitmap = CreateItemImage(lvItem)
            Dim rcLocation As Rectangle = lvItem.Bounds
            ' Each row is drawn at its offset from the topmost row, so in that example the rows
            ' land at 0, 16 and 32 and keep their on-screen spacing.
            Dim intRelation As Integer = rcLocation.Y - intLeast
            gx.DrawImageUnscaled(bmpItem, 0, intRelation)
            bmpItem.Dispose()
        Next

        gx.Dispose()
        ' The screen cursor position is converted to client coordinates so it is in the same space
        ' as the item bounds passed beside it.
        VeltaLiaCursor.CreateCursors(bmpCanvas, New Point(rc.X - 19, rc.Y), Me.PointToClient(New Point(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)))
        bmpCanvas.Dispose()
    End Sub

    ''' <summary>
    ''' Renders one row as a bitmap 16 pixels wider than its bounds, with the icon at the top-left
    ''' corner and the item text at (20, 2), to the right of the icon.
    ''' </summary>
    Private Function CreateItemImage(ByVal lvItem As ListViewItem) As Bitmap
        Dim rcItem As Rectangle = lvItem.Bounds
        Dim sitWidth As Single = rcItem.Width + 16
        Dim bmpItem As New Bitmap(CInt(sitWidth), rcItem.Height)
        bmpItem.MakeTransparent(Color.Magenta)

        Dim gx As Graphics = Graphics.FromImage(bmpItem)
        Dim img As Image

        ' The image key is tried first. The index is used only when the key finds nothing and an
        ' index is set.
        img = SmallImageList.Images(lvItem.ImageKey)

        If img Is Nothing AndAlso lvItem.ImageIndex >= 0 Then
            img = SmallImageList.Images(lvItem.ImageIndex)
        End If

        If Not img Is Nothing Then
            gx.DrawImage(img, 0, 0)
            img.Dispose()
        End If

        ' font should be the same as wording printed in listview
        Dim fntListView As New Font("Microsoft Sans Serif", 8.25!, FontStyle.Regular, GraphicsUnit.Point)

        Dim sizeText As New SizeF()
        sizeText = gx.MeasureString(lvItem.Text, fntListView)
        gx.DrawString(lvItem.Text, fntListView, Brushes.Black, 20, 2)

        fntListView.Dispose()
        gx.Dispose()
        Return bmpItem
    End Function

    Private mvarColumnSortingDisabled As Boolean = False

    Public Property ColumnSortingDisabled() As Boolean
        Get
            Return mvarColumnSortingDisabled
        End Get
        Set(ByVal Value As Boolean)
            mvarColumnSortingDisabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the column whose next click sorts ascending, or -1 when the next click on any column
    ''' sorts descending.
    ''' </summary>
    Private mvarLastColumnClicked As Integer

    Public Property LastColumnClicked() As Integer
        Get
            Return mvarLastColumnClicked
        End Get
        Set(ByVal Value As Integer)
            mvarLastColumnClicked = Value
        End Set
    End Property

    ''' <summary>
    ''' Key of the header image for one sort direction. It has to name an image in SmallImageList,
    ''' which FormatSetSortingArrows arranges.
    ''' </summary>
    Private mvarArrowUpName As String = String.Empty

    Public Property ArrowUpName() As String
        Get
            Return mvarArrowUpName
        End Get
        Set(ByVal Value As String)
            mvarArrowUpName = Value
        End Set
    End Property

    Private mvarArrowDownName As String = String.Empty

    Public Property ArrowDownName() As String
        Get
            Return mvarArrowDownName
        End Get
        Set(ByVal Value As String)
            mvarArrowDownName = Value
        End Set
    End Property

    Private mvarColumnTypes As Dictionary(Of Integer, SwListViewItemComparer.ListViewItemDataTypes)
    <Browsable(False), DefaultValue(GetType(Dictionary(Of Integer, SwListViewItemComparer.ListViewItemDataTypes)), Nothing)> _
    Public ReadOnly Property ColumnTypes() As Dictionary(Of Integer, SwListViewItemComparer.ListViewItemDataTypes)
        Get
            Return mvarColumnTypes
        End Get
    End Property

    ''' <summary>
    ''' Direction alternates per column. With LastColumnClicked at -1, clicking column 2 sorts
    ''' descending and stores 2; clicking 2 again sorts ascending and resets to -1, so a third click
    ''' sorts descending again. Clicking another column in between starts that column descending.
    ''' </summary>
    Protected Overrides Sub OnColumnClick(ByVal e As ColumnClickEventArgs)
        ' The base call raises ColumnClick before any sorting, so handlers run even when sorting
        ' is disabled.
        MyBase.OnColumnClick(e)
        If ColumnSortingDisabled Then
            Return
        End If

        Dim SortAscending As Boolean = False

        If e.Column = LastColumnClicked Then
            SortAscending = True
        End If

        Dim ListViewItemDataType As SwListViewItemComparer.ListViewItemDataTypes = Nothing
        ' The type is looked up first in the one-based ColumnTypes entry, then in the header's
        ' ColumnSortType if the header is an SwColumnHeader. If neither applies, the type stays at
        ' the enum's default value.
        If ColumnTypes.ContainsKey(e.Column + 1) Then ListViewItemDataType = ColumnTypes(e.Column + 1) Else GoTo lblSortByHeaderType
        GoTo lblSetSortOrder

lblSortByHeaderType:
        If TypeOf Columns(e.Column) Is SwColumnHeader Then ListViewItemDataType = CType(Columns(e.Column), SwColumnHeader).ColumnSortType

lblSetSortOrder:
        ' Assigning a new sorter makes the ListView re-sort its items with it.
        ListViewItemSorter = New SwListViewItemComparer(e.Column, ListViewItemDataType, SortAscending)
        ' Clears every arrow first so only the column just sorted shows one.
        ClearHeaderImages()

        ' Determine whether header images are set, if either is absent, then do not set header
        ' images as arrows may not match ListView sort order
        If ArrowDownName <> String.Empty AndAlso ArrowUpName <> String.Empty Then
            If SortAscending Then
                Me.Columns(e.Column).ImageKey = ArrowDownName
            Else
                Me.Columns(e.Column).ImageKey = ArrowUpName
            End If
        End If

        If SortAscending Then
            LastColumnClicked = -1
        Else
            LastColumnClicked = e.Column
        End If
    End Sub

    Public Sub ClearHeaderImages()
        For Each lvCol As ColumnHeader In Me.Columns
            lvCol.ImageKey = ""
        Next
    End Sub

    ''' <summary>
    ''' Resetting LastColumnClicked first makes this always sort the column descending. It also
    ''' raises ColumnClick the same way a user click does.
    ''' </summary>
    Public Sub SortByColumn(ByVal intColumnIndex As Integer)
        LastColumnClicked = -1
        OnColumnClick(New ColumnClickEventArgs(intColumnIndex))
    End Sub
#End Region

#Region "ListView Formatting"

    Public Sub FormatListView(Optional ByVal view As View = View.Details, Optional ByVal boolFullRowSelect As Boolean = True, Optional ByVal boolMultiSelect As Boolean = False)
        Me.View = view
        Me.FullRowSelect = boolFullRowSelect
        Me.MultiSelect = boolMultiSelect
    End Sub


    Public Sub FormatSetSortingArrows()
        Dim imgDown As Image = SwImage.MakeTransparent(My.Resources.Icons.ArrowDown)
        SmallImageList.Images.Add("ArrowDown", imgDown)
        Dim imgUp As Image = SwImage.MakeTransparent(My.Resources.Icons.ArrowUp)
        SmallImageList.Images.Add("ArrowUp", imgUp)

        ArrowUpName = "ArrowUp"
        ArrowDownName = "ArrowDown"
    End Sub

    ''' <summary>
    ''' Shadows the base method. Only the exact combination of HeaderSize and ColumnContent takes
    ''' the first branch; every other value passes straight to the base.
    ''' </summary>
    Public Shadows Sub AutoResizeColumn(ByVal intColumnIndex As Integer, ByVal headerAutoResize As ColumnHeaderAutoResizeStyle)
        ' ColumnContent style disregards the Column width of the header size

        If headerAutoResize = (ColumnHeaderAutoResizeStyle.HeaderSize Or ColumnHeaderAutoResizeStyle.ColumnContent) Then
            ' This recursive call takes the else branch and sizes the column to the header alone,
            ' so that width can be kept as a minimum.
            AutoResizeColumn(intColumnIndex, ColumnHeaderAutoResizeStyle.HeaderSize)

            Dim intHeaderWidth As Integer = Me.Columns(intColumnIndex).Width

            MyBase.AutoResizeColumn(intColumnIndex, ColumnHeaderAutoResizeStyle.ColumnContent)

            ' The column ends at the wider of the two widths: header 80 and content 60 gives 80,
            ' while header 80 and content 120 gives 120.
            If Me.Columns(intColumnIndex).Width < intHeaderWidth Then
                Me.Columns(intColumnIndex).Width = intHeaderWidth
            End If
        Else
            MyBase.AutoResizeColumn(intColumnIndex, headerAutoResize)
        End If
    End Sub

    ''' <summary>
    ''' Goes through the shadowing single-column method so the combined style also applies here.
    ''' </summary>
    Public Shadows Sub AutoResizeColumns(ByVal headerAutoResize As ColumnHeaderAutoResizeStyle)
        For Each lvCol As ColumnHeader In Me.Columns
            AutoResizeColumn(lvCol.Index, headerAutoResize)
        Next
    End Sub

    Public Property AlwaysShowSelection As Boolean
        Get
            Return mvarAlwaysShowSelection
        End Get
        Set(ByVal value As Boolean)
            mvarAlwaysShowSelection = value

            If value = True Then
                HideSelection = True
            End If
        End Set
    End Property

    Dim mvarAlwaysShowSelection As Boolean = False

    Private mvarSelectedItem As ListViewItem

    ''' <summary>
    ''' Runs only while AlwaysShowSelection is on. The previously painted item gets its saved colors
    ''' and style back. Then the first selected item's look is saved and it is painted with system
    ''' highlight colors, so at most one item carries the painted look.
    ''' </summary>
    Private Sub VeltaLiaListView_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles Me.SelectedIndexChanged
        If AlwaysShowSelection Then
            If Not mvarSelectedItem Is Nothing Then
                mvarSelectedItem.BackColor = mvarSelectedItemBackColor
                mvarSelectedItem.ForeColor = mvarSelectedItemForeColor
                mvarSelectedItem.UseItemStyleForSubItems = mvarUseItemStyleForSubItems

                mvarSelectedItem = Nothing
            End If

            If SelectedItems.Count > 0 Then
                Dim lvItem As ListViewItem = SelectedItems(0)

                mvarSelectedItemBackColor = lvItem.BackColor
                mvarSelectedItemForeColor = lvItem.ForeColor
                mvarUseItemStyleForSubItems = lvItem.UseItemStyleForSubItems

                lvItem.BackColor = SystemColors.Highlight
                lvItem.ForeColor = SystemColors.HighlightText
                ' Forcing the item style makes the highlight colors cover every subitem of the
                ' row; the original setting is restored on the next selection change.
                lvItem.UseItemStyleForSubItems = True

                mvarSelectedItem = lvItem
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saved look of mvarSelectedItem, meaningful only while that field is not Nothing.
    ''' </summary>
    Dim mvarSelectedItemBackColor As Color = Nothing
    Dim mvarSelectedItemForeColor As Color = Nothing
    Dim mvarUseItemStyleForSubItems As Boolean = False

#End Region

End Class
End Namespace
