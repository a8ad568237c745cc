''' <summary>
''' Names the display formats a column's values can take.
''' </summary>
Public Class Enumerations
    Enum ColumnFormat
        Characters
        Dates
        Numbers
        LongNumbers
        FileSize
    End Enum
End Class
