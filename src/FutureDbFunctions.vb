''' <summary>
''' Functions on database addresses shared by the database classes.
''' </summary>
Friend Module FutureDbFunctions

    ''' <summary>
    ''' The kind of database a file address holds, from its extension. A .ftrl login names its kind
    ''' inside the file, so it gives ftUnknown until read.
    ''' </summary>
    Friend Function DatabaseTypeFromAddress(DatabaseAddress As String) As DatabaseType
        Select Case IO.Path.GetExtension(DatabaseAddress).ToLowerInvariant
            Case ".ftrs"
                Return DatabaseType.ftSQLite
            Case ".ftrx"
                Return DatabaseType.ftSqlServerCompact
            Case ".ftrl"
                Return DatabaseType.ftUnknown
            Case Else
                Return DatabaseType.ftMicrosoftJet
        End Select
    End Function

End Module
