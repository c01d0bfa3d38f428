' Orders ListView rows by the text of one column, read as the kind of value chosen in the
' constructor, for use as a ListView's ListViewItemSorter. Compare takes the subitem text at the
' stored column from both items and turns it into a date, number, size, percent, file name or
' plain string. It compares those values and flips the sign when descending was requested. The
' column, kind and direction are fixed once the comparer is built, so sorting on another column or
' in another direction needs a new comparer.
Imports System.Collections
Imports System.Windows.Forms
Imports Aldenor.Types

Namespace Aldenor.Windows.Forms

    Public Class SwListViewItemComparer
        Implements IComparer

        ''' <summary>
        ''' Several names share one value, and Compare switches on the value, so each alias sorts
        ''' exactly like the kind it equals; for example, Int64 sorts as Double and SwSize sorts as
        ''' BytesKB.
        ''' </summary>
        Public Enum ListViewItemDataTypes
            [String]
            [Integer]
            [Double]
            [Date]
            BytesKB
            BytesMB
            BytesGB
            Percent
            StarredDate ' Represents a date with an optional astrisk preceeding the date to indicate it is a favorite.
            WindowsFileName
            ' Other names callers give the same kinds.
            [Default] = [String] : Text = [String] : StringType = [String] : AlphaNumeric = [String] : SwListViewItemTypeString = [String] : ltDataTypeString = [String]
            Int = [Integer] : IntegerType = [Integer] : ltDataTypeInteger = [Integer]
            LargeInt = [Double] : LargeInteger = [Double] : TypeDecimal = [Double] : Int64 = [Double]
            DateTime = [Date] : DateTimeType = [Date] : DateTimeColumn = [Date] : SwDateTime = [Date] : SwDateTimeUtc = [Date] : TypeDateTimeNet = [Date] : ltDataTypeDate = [Date]
            SwSize = BytesKB
        End Enum

        ''' <summary>
        ''' Index into SubItems, where 0 is the item's own Text and 1 is the first added subitem.
        ''' </summary>
        Private mintColumn As Integer = 0
        ''' <summary>
        ''' The parameterless constructor leaves this unset, so it is String, the member with value
        ''' 0.
        ''' </summary>
        Private mtypeDataType As ListViewItemDataTypes
        ''' <summary>
        ''' False means ascending; when it is True, Compare negates its result at the very end.
        ''' </summary>
        Private mboolDescending As Boolean

        ' ----------------------------------------------------------------------------------------------------------------
        '   New -- Empty contstructer, comparing default column 0, and string data type
        ' ----------------------------------------------------------------------------------------------------------------
        Public Sub New()
        End Sub

        ' ----------------------------------------------------------------------------------------------------------------
        '   New -- Constructer settings the necessary parameters
        ' ----------------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal intColumn As Integer, ByVal typeDataType As ListViewItemDataTypes, ByVal boolDescending As Boolean)
            mintColumn = intColumn
            mtypeDataType = typeDataType
            mboolDescending = boolDescending
        End Sub

        ' ----------------------------------------------------------------------------------------------------------------
        '   Compare -- Compare x and y and return greater, less, or equal
        ' ----------------------------------------------------------------------------------------------------------------
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' If no case below assigns it, it stays 0 and the two items compare as equal.
            Dim intReturn As Integer

            ' If comparing columns that exist
            If CType(x, ListViewItem).SubItems.Count - 1 < mintColumn OrElse
               CType(y, ListViewItem).SubItems.Count - 1 < mintColumn Then

                ' When either item lacks the column, the two items count as equal, and this return
                ' skips the descending flip. For example, with column 2, an item that has only two
                ' subitems (indices 0 and 1) lands here.
                Return 0  ' allow current order and make consistent
            End If

            With mtypeDataType
                Select Case mtypeDataType
                    Case ListViewItemDataTypes.Date
                        ' Both texts go through SwDate.Parse, and the resulting Date values are
                        ' compared, so the order follows time rather than the way the text is
                        ' written.
                        intReturn = Date.Compare(
                            SwDate.Parse(CType(x, ListViewItem).SubItems(mintColumn).Text, False),
                            SwDate.Parse(CType(y, ListViewItem).SubItems(mintColumn).Text, False))

                    Case ListViewItemDataTypes.StarredDate
                        Dim strText1 As String = CType(x, ListViewItem).SubItems(mintColumn).Text
                        Dim strText2 As String = CType(y, ListViewItem).SubItems(mintColumn).Text
                        ' In ascending order, starred entries sort ahead of unstarred ones. A star
                        ' on x only gives -1, and a star on y only gives 1. The dates decide only
                        ' when both texts have a star or neither does.
                        If strText1.StartsWith("*") Then
                            If Not strText2.StartsWith("*") Then
                                intReturn = -1
                                Exit Select
                            End If

                            ' If both start with asterisk, strip the asterisk and sort by the remaining dates
                            strText1 = SwString.StrRightAfterString(strText1, "*", "").Trim
                            strText2 = SwString.StrRightAfterString(strText2, "*", "").Trim
                        ElseIf strText2.StartsWith("*") Then
                            intReturn = 1
                            Exit Select
                        End If

                        Dim dtFirst As Date = SwDate.Parse(strText1, False)
                        Dim dtSecond As Date = SwDate.Parse(strText2, False)

                        ' With both texts parsed, a date that SwDate.IsEmptyDate flags sorts after
                        ' a real one. Real against empty gives -1 and empty against real gives 1.
                        ' Two real dates compare by time, and two empty ones fall back to a string
                        ' compare of the texts.
                        If Not SwDate.IsEmptyDate(dtFirst) Then
                            If SwDate.IsEmptyDate(dtSecond) Then
                                intReturn = -1
                            Else
                                intReturn = Date.Compare(SwDate.Parse(strText1, False), SwDate.Parse(strText2, False))
                            End If
                        ElseIf SwDate.IsEmptyDate(dtSecond) Then
                            intReturn = String.Compare(strText1, strText2)
                        Else
                            intReturn = 1
                        End If

                    Case ListViewItemDataTypes.WindowsFileName
                        Dim strFileOne As String = CType(x, ListViewItem).SubItems(mintColumn).Text
                        Dim strFileTwo As String = CType(y, ListViewItem).SubItems(mintColumn).Text
                        ' File names are ordered by SwString.StrCompareNumberAndSuffix rather than
                        ' by a plain string compare.
                        intReturn = SwString.StrCompareNumberAndSuffix(strFileOne, strFileTwo)

                    Case ListViewItemDataTypes.Integer
                        ' Each text is parsed with SwInteger.Parse, and the two integers are
                        ' compared by SwInteger.CompareGood.
                        intReturn = SwInteger.CompareGood(
                            SwInteger.Parse(CType(x, ListViewItem).SubItems(mintColumn).Text, 0, ""),
                            SwInteger.Parse(CType(y, ListViewItem).SubItems(mintColumn).Text, 0, ""))

                    Case ListViewItemDataTypes.Double
                        intReturn = SwDouble.Compare(
                            SwDouble.Parse(CType(x, ListViewItem).SubItems(mintColumn).Text, 0.0, False),
                            SwDouble.Parse(CType(y, ListViewItem).SubItems(mintColumn).Text, 0.0, False))

                    ' The suffix check is case-sensitive, so only an uppercase "KB" is removed.
                    ' For example, "1024 KB" is cut to "1024" before integer parsing, while text
                    ' without the suffix is parsed as it stands.
                    Case ListViewItemDataTypes.BytesKB
                        Dim strXBytes As String = CType(x, ListViewItem).SubItems(mintColumn).Text
                        Dim strYBytes As String = CType(y, ListViewItem).SubItems(mintColumn).Text
                        If strXBytes.EndsWith("KB") Then
                            strXBytes = SwString.StrLeft(strXBytes, strXBytes.Length - 2).Trim
                        End If
                        If strYBytes.EndsWith("KB") Then
                            strYBytes = SwString.StrLeft(strYBytes, strYBytes.Length - 2).Trim
                        End If
                        intReturn = SwInteger.CompareGood(SwInteger.Parse(strXBytes, 0, ""), SwInteger.Parse(strYBytes, 0, ""))

                    ' The stripping is the same as for BytesKB, but the text is parsed as Double,
                    ' so a fractional size such as "1.5 MB" is compared as 1.5.
                    Case ListViewItemDataTypes.BytesMB
                        Dim strXBytes As String = CType(x, ListViewItem).SubItems(mintColumn).Text
                        Dim strYBytes As String = CType(y, ListViewItem).SubItems(mintColumn).Text
                        If strXBytes.EndsWith("MB") Then
                            strXBytes = SwString.StrLeft(strXBytes, strXBytes.Length - 2).Trim
                        End If
                        If strYBytes.EndsWith("MB") Then
                            strYBytes = SwString.StrLeft(strYBytes, strYBytes.Length - 2).Trim
                        End If
                        intReturn = SwDouble.Compare(SwDouble.Parse(strXBytes, 0.0, False), SwDouble.Parse(strYBytes, 0.0, False))

                    ' This matches BytesMB except that the suffix is GB.
                    Case ListViewItemDataTypes.BytesGB
                        Dim strXBytes As String = CType(x, ListViewItem).SubItems(mintColumn).Text
                        Dim strYBytes As String = CType(y, ListViewItem).SubItems(mintColumn).Text
                        If strXBytes.EndsWith("GB") Then
                            strXBytes = SwString.StrLeft(strXBytes, strXBytes.Length - 2).Trim
                        End If
                        If strYBytes.EndsWith("GB") Then
                            strYBytes = SwString.StrLeft(strYBytes, strYBytes.Length - 2).Trim
                        End If
                        intReturn = SwDouble.Compare(SwDouble.Parse(strXBytes, 0.0, False), SwDouble.Parse(strYBytes, 0.0, False))

                    ' Only one trailing % is removed; for example, "45 %" becomes "45" and is
                    ' compared as 45.0.
                    Case ListViewItemDataTypes.Percent
                        Dim strXBytes As String = CType(x, ListViewItem).SubItems(mintColumn).Text
                        Dim strYBytes As String = CType(y, ListViewItem).SubItems(mintColumn).Text
                        If strXBytes.EndsWith("%") Then
                            strXBytes = SwString.StrLeft(strXBytes, strXBytes.Length - 1).Trim
                        End If
                        If strYBytes.EndsWith("%") Then
                            strYBytes = SwString.StrLeft(strYBytes, strYBytes.Length - 1).Trim
                        End If
                        intReturn = SwDouble.Compare(SwDouble.Parse(strXBytes, 0.0, False), SwDouble.Parse(strYBytes, 0.0, False))

                    Case ListViewItemDataTypes.String
                        ' This String.Compare overload compares the raw texts with
                        ' culture-sensitive, case-sensitive rules.
                        intReturn = String.Compare(
                            CType(x, ListViewItem).SubItems(mintColumn).Text,
                            CType(y, ListViewItem).SubItems(mintColumn).Text)
                End Select
            End With

            ' Descending only negates the result, so an x that would come first (-1) now gives 1.
            ' Every data type reverses the same way, which means starred dates end up last.
            If mboolDescending Then Return -intReturn
            Return intReturn
        End Function

    End Class

End Namespace
