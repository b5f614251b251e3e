Partial Public Class Enumerations2
    ''' <summary>
    ''' How ListViewColumnSorter reads a column's text when it compares two rows.
    ''' </summary>
    Public Enum ColumnFormat
        Characters = 0
        Numbers
        LongNumbers
        Dates
        FileSize
    End Enum
End Class
