''' <summary>
''' Modular constants for SQL writing routines.
''' </summary>
Friend Module Constants
    ''' <summary>
    ''' Const values are copied into each use when compiled.
    ''' </summary>
    Public Const FormatItem As String = "@"
    Public Const FormatNumber As String = "0"
End Module
