' Orders ListViewItems by the text of one sub-item. Compare reads SortColumn, columnFormat and
' Order, which the caller sets before sorting. It parses both cells according to the format and
' applies the sort direction last. Blank cells count as zero in the numeric formats and as the
' year 1001 for dates, so they sort first when ascending. With Order left at None, every pair
' compares equal.
Imports System.Windows.Forms
Imports System.Collections

Public Class ListViewColumnSorter
    Implements IComparer

    ''' <summary>
    ''' Drops thousands separators, then removes the first space and the two characters after it.
    ''' Example: "1,234 KB" becomes "1234 KB" and then "1234". The text must contain a space
    ''' followed by at least two characters, or Remove throws.
    ''' </summary>
    Private Function StripFileSizeSuffix(ByVal filesize As String) As String
        filesize = filesize.Replace(",", "")
        Return filesize.Remove(filesize.IndexOf(" "), 3)
    End Function

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                 Implements IComparer.Compare

        ' Checked before the casts, so with no sort order any two objects compare equal without
        ' being inspected.
        If mv_orderOfSort = SortOrder.None Then
            Return 0
        End If

        Dim lviCompareX As ListViewItem = DirectCast(x, ListViewItem)
        Dim lviCompareY As ListViewItem = DirectCast(y, ListViewItem)

        Dim result As Integer

        Select Case mv_columnFormat
            ' When only one side is blank, it is compared as 0; e.g. "" against "2,048 KB"
            ' compares 0 with 2048 and gives a negative result.
            Case Enumerations2.ColumnFormat.FileSize
                If lviCompareX.SubItems(mv_columnToSort).Text = "" And lviCompareY.SubItems(mv_columnToSort).Text = "" Then
                    result = 0
                Else
                    If lviCompareX.SubItems(mv_columnToSort).Text = "" Then
                        result = ObjectCompare.Compare(0, Convert.ToInt32(StripFileSizeSuffix(lviCompareY.SubItems(mv_columnToSort).Text)))
                    Else
                        If lviCompareY.SubItems(mv_columnToSort).Text = "" Then
                            result = ObjectCompare.Compare(Convert.ToInt32(StripFileSizeSuffix(lviCompareX.SubItems(mv_columnToSort).Text)), 0)
                        Else
                            result = ObjectCompare.Compare(Convert.ToInt32(StripFileSizeSuffix(lviCompareX.SubItems(mv_columnToSort).Text)), Convert.ToInt32(StripFileSizeSuffix(lviCompareY.SubItems(mv_columnToSort).Text)))
                        End If
                    End If
                End If

            ' Same blank handling as FileSize but without suffix stripping; text that
            ' Convert.ToInt32 cannot parse throws.
            Case Enumerations2.ColumnFormat.Numbers
                If lviCompareX.SubItems(mv_columnToSort).Text = "" And lviCompareY.SubItems(mv_columnToSort).Text = "" Then
                    result = 0
                Else
                    If lviCompareX.SubItems(mv_columnToSort).Text = "" Then
                        result = ObjectCompare.Compare(0, Convert.ToInt32(lviCompareY.SubItems(mv_columnToSort).Text))
                    Else
                        If lviCompareY.SubItems(mv_columnToSort).Text = "" Then
                            result = ObjectCompare.Compare(Convert.ToInt32(lviCompareX.SubItems(mv_columnToSort).Text), 0)
                        Else
                            result = ObjectCompare.Compare(Convert.ToInt32(lviCompareX.SubItems(mv_columnToSort).Text), Convert.ToInt32(lviCompareY.SubItems(mv_columnToSort).Text))
                        End If
                    End If
                End If

            ' Same as Numbers but parsed as Int64, so values beyond the Int32 range still compare.
            Case Enumerations2.ColumnFormat.LongNumbers
                If lviCompareX.SubItems(mv_columnToSort).Text = "" And lviCompareY.SubItems(mv_columnToSort).Text = "" Then
                    result = 0
                Else
                    If lviCompareX.SubItems(mv_columnToSort).Text = "" Then
                        result = ObjectCompare.Compare(0L, Convert.ToInt64(lviCompareY.SubItems(mv_columnToSort).Text))
                    Else
                        If lviCompareY.SubItems(mv_columnToSort).Text = "" Then
                            result = ObjectCompare.Compare(Convert.ToInt64(lviCompareX.SubItems(mv_columnToSort).Text), 0L)
                        Else
                            result = ObjectCompare.Compare(Convert.ToInt64(lviCompareX.SubItems(mv_columnToSort).Text), Convert.ToInt64(lviCompareY.SubItems(mv_columnToSort).Text))
                        End If
                    End If
                End If

            ' DateTime.Parse uses the current culture, so cells must be written in that culture's
            ' format; a blank cell becomes 1 January 1001, which sorts before any later parsed
            ' date.
            Case Enumerations2.ColumnFormat.Dates
                Dim firstDate As DateTime
                Dim secondDate As DateTime

                If lviCompareX.SubItems(mv_columnToSort).Text = "" Then
                    firstDate = New Date(1001, 1, 1)
                Else
                    firstDate = DateTime.Parse(lviCompareX.SubItems(mv_columnToSort).Text)
                End If
                If lviCompareY.SubItems(mv_columnToSort).Text = "" Then
                    secondDate = New Date(1001, 1, 1)
                Else
                    secondDate = DateTime.Parse(lviCompareY.SubItems(mv_columnToSort).Text)
                End If

                result = DateTime.Compare(firstDate, secondDate)

            ' Case-insensitive text comparison, so "abc" and "ABC" compare equal.
            Case Enumerations2.ColumnFormat.Characters
                result = ObjectCompare.Compare(lviCompareX.SubItems(mv_columnToSort).Text, lviCompareY.SubItems(mv_columnToSort).Text)
        End Select

        ' Descending negates the result; e.g. 1 becomes -1, which reverses the order.
        If mv_orderOfSort = SortOrder.Ascending Then
            Return result
        ElseIf mv_orderOfSort = SortOrder.Descending Then
            Return -result
        End If

        ' Reached only for a SortOrder value other than the three defined ones.
        Return 0
    End Function

    ''' <summary>
    ''' Index into SubItems, where 0 is the item's own text; an index past the item's sub-items
    ''' makes SubItems throw.
    ''' </summary>
    Private mv_columnToSort As Integer = 0
    Property SortColumn As Integer
        Get
            Return mv_columnToSort
        End Get
        Set(ByVal value As Integer)
            mv_columnToSort = value
        End Set
    End Property

    Private mv_orderOfSort As SortOrder = SortOrder.None
    Property Order As SortOrder
        Get
            Return mv_orderOfSort
        End Get
        Set(ByVal value As SortOrder)
            mv_orderOfSort = value
        End Set
    End Property

    ''' <summary>
    ''' The default CaseInsensitiveComparer uses the current thread culture; it also compares the
    ''' boxed numbers from the numeric branches.
    ''' </summary>
    Private ObjectCompare As CaseInsensitiveComparer = New CaseInsensitiveComparer()


    Private mv_columnFormat As Enumerations2.ColumnFormat = Enumerations2.ColumnFormat.Characters
    Property columnFormat As Enumerations2.ColumnFormat
        Get
            Return mv_columnFormat
        End Get
        Set(ByVal value As Enumerations2.ColumnFormat)
            mv_columnFormat = value
        End Set
    End Property

End Class
