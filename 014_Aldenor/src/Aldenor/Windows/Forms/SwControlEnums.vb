' Option sets for the list box and tree view wrappers: how list item values are typed, the tree
' view's clipboard commands and state, and the menus and behaviours it enables.
Namespace Aldenor.Windows.Forms

    Public Enum SwListBoxItemValueType
        Text = 0
        [Integer] = 1
        [Object] = 2
        DataRow = 3
    End Enum

    Public Enum SwTreeViewWrapperClipboardControls
        None = 0
        Cut = 1
        Copy = 2
        Paste = 4
    End Enum

    Public Enum SwTreeViewWrapperClipboardStatus
        Empty = 0
        Cut = 1
        Copy = 2
    End Enum

    ''' <summary>
    ''' Each value is its own bit, so options combine with Or and test with And; CreateMenuRename Or
    ''' ConfirmDelete gives 36.
    ''' </summary>
    Public Enum SwTreeViewWrapperFlags
        None = 0
        CreateMenuAddNode = 1
        CreateMenuClipboard = 2
        CreateMenuRename = 4
        CreateMenuDelete = 8
        CreateMenuProperties = 16
        ConfirmDelete = 32
        AllowDragAndDrop = 64
        CascadeCheckboxSelections = 128
    End Enum

End Namespace
