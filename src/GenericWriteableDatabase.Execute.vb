Partial Public Class GenericWriteableDatabase

  ''' <summary>
  ''' Set once batched background SQL has failed on this database; writing then runs synchronously.
  ''' </summary>
  Friend BatchSqlFailed As Boolean = False

  ''' <summary>
  ''' Runs the SQL on the given connection at once and returns the number of rows affected. With
  ''' ErrorsHandled a failure is reported and -999 returned; otherwise the exception propagates.
  ''' </summary>
  Public Function Execute(SqlString As String, ConnectionToUse As IDbConnection, ErrorsHandled As Boolean) As Integer
    Try
      Using MyCommand As IDbCommand = ConnectionToUse.CreateCommand()
        MyCommand.CommandText = SqlString
        If MyFutureUserSettings.StandardDatabaseTimeOut > 0 Then MyCommand.CommandTimeout = MyFutureUserSettings.StandardDatabaseTimeOut
        Return MyCommand.ExecuteNonQuery()
      End Using
    Catch ex As Exception
      If Not ErrorsHandled Then Throw
      ErrorsFromGUI(False, ex, "Failure executing command on database " & Address & ": " & SqlString, Nothing)
      Return -999
    End Try
  End Function

End Class
