Public Enum Languages
    ''' <summary>
    ''' Zero, so an unassigned Languages value is Arabic.
    ''' </summary>
    Arabic = 0
    English = 1
    All = 2
    French = 3
End Enum
