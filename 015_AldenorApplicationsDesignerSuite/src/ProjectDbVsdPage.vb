' Adds page helpers to the generated page record: an integer view of the page-number text, a slot
' for the list view row that shows the page, a display label, and a way to turn the stored
' relative file name into a physical path through a snapshot tree node.
Imports sw = Aldenor

Public Class ProjectDbVsdPage
    Inherits ProjectDbVsdPageGeneratedBase
                
    Public Function PageNumberInteger() As Integer
      Return sw.Types.SwInteger.Parse(PageNumber, 0, "")
    End Function
                                  
    Private mvarListViewItem As System.Windows.Forms.ListViewItem
    Public Property ListViewItem() As System.Windows.Forms.ListViewItem
        Get
            Return mvarListViewItem
        End Get
        Set(Value As System.Windows.Forms.ListViewItem)
            mvarListViewItem = Value
        End Set
    End Property

    Public Function FormatPageAndFileName() As String
        ' For a PageName of Intro the result has the form 'Intro' [name], where name is what
        ' FileSpecFileName returns for FileName.
        Return "'" & PageName & "' [" & sw.IO.SwFile.FileSpecFileName(FileName) & "]"
    End Function

    Public Function FileAbsolutePath(ByVal stnRoot As DsSnapshotTreeNode) As String
        Return stnRoot.MapRelativeFilePathToPhysicalFilePath(FileName)
    End Function
End Class
