' Holds the database login settings kept in an encrypted .ftrl file and turns them into
' connections for Oracle, SQL Server and SQL Server Compact. ReadFromFile decrypts the file and
' fills the fields through ReadXml, and WriteToFile does the reverse through CreateXmlString, so
' the element names in those two methods must stay matched. CreateConnection picks a provider from
' DatabaseType and sets the string built by ConnectionString. For Oracle and SQL Server it then
' opens the connection, retrying for paused Azure SQL databases; for non-direct Oracle it searches
' the installed Oracle homes once and caches the one that works. TestConnection and
' IsSqlServerAzureDatabase build on the same fields.
Imports System.IO
Imports System.Xml
Imports FutureUtilities
Imports Devart.Data.Oracle
Imports Microsoft.Data.SqlClient
Imports System.Data.SqlServerCe

Friend Class FtrlContent

#Region "Variable Declarations"
    Friend ServerName As String
    Friend DatabaseName As String
    Friend UserName As String
    Friend DatabasePassword As String
    Friend Port As Integer
    ''' <summary>
    ''' When True, Oracle connections use the provider's direct mode with Port, and with
    ''' DatabaseName as the SID. When False, CreateConnection goes through an installed Oracle home
    ''' instead. Stored in the file under the element name UseOracleDirectMode.
    ''' </summary>
    Friend UseDevartOracleDirectMode As Boolean = True
    Friend DatabaseType As DatabaseType
    Friend FileAddress As String
    Friend FilePassword As String
    ''' <summary>
    ''' Non-empty only for files locked to one location; ReadFromFile compares it with the UNC path
    ''' the file is actually opened from.
    ''' </summary>
    Friend RequiredFileUncName As String
    ''' <summary>
    ''' Only stored and round-tripped through the XML in this class.
    ''' </summary>
    Friend PreventUnlistedUsers As Boolean
    Public UseWindowsLogin As Boolean = False

    ''' <summary>
    ''' Name of the Oracle home that last opened a non-direct connection. It stays empty until then;
    ''' after that, CreateConnection skips the search of all homes for this instance.
    ''' </summary>
    Private m_OracleHomeName As String = ""
    ''' <summary>
    ''' Stored in Port to ask for SQL Server port 1521 explicitly, since a plain 1521 is left out of
    ''' the SQL Server connection string.
    ''' </summary>
    Private Const ValueRepresentingSqlServerPort1521 As Integer = 1521000

#End Region

#Region "File Stream"

    Public Sub WriteToFile()
        Encryption.WriteEncryptedFile(CreateXmlString, FileAddress, FilePassword)
    End Sub

    Public Function ReadFromFile() As Boolean

        ' Decrypts with FilePassword, and ReadXml then overwrites the fields. DatabaseType keeps
        ' its previous value only when its element is missing.
        Dim Content As String = Encryption.ReadEncryptedFile(FileAddress, FilePassword)
        ReadXml(Content)

        ' A file without a server name is reported as False rather than as an exception.
        If ServerName = "" Then Return False

        ' The comparison ignores case, so a path that differs only in capitalisation still passes.
        If Not String.IsNullOrWhiteSpace(RequiredFileUncName) Then
            Dim ActualFileUncName As String = Utilities.UNCPath(FileAddress)
            If ActualFileUncName.ToLower <> RequiredFileUncName.ToLower Then
                ServerName = "" 'Reset these values to ensure that subsequent program logic on exception to be handled in calling program doesn't proceed
                UserName = ""
                DatabaseName = ""
                DatabasePassword = ""
                ' The message falls back to FileAddress when the UNC lookup gives a blank path.
                Throw New ApplicationException("Unable to open the .ftrl file from its current location, '" & If(Not String.IsNullOrWhiteSpace(ActualFileUncName), ActualFileUncName, FileAddress) & "', since the original file was specified as restricted to work only from its orginal location, '" & RequiredFileUncName & "'")
            End If
        End If

        Return True

    End Function

#End Region

#Region "IDbConnection"
    Public Function CreateConnection() As IDbConnection

        Dim CurrentDbConnection As IDbConnection
        Select Case DatabaseType
            Case global.FUTURE.DatabaseType.ftOracle
                Dim OracleConn As OracleConnection = New OracleConnection
                OracleConn.Unicode = True
                CurrentDbConnection = OracleConn
            Case global.FUTURE.DatabaseType.ftMicrosoftSQLServer
                ' SqlClient for .NET Framework connects through its Windows network library (SNI). Under Mono its failed load leaves
                ' a half-built SNILoadHandle whose finalizer ends the whole program, so it is not tried there.
                If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New NotSupportedException("SQL Server databases are not available on this machine: Microsoft.Data.SqlClient needs its Windows network library (SNI).")
                CurrentDbConnection = New SqlConnection
            Case DatabaseType.ftSqlServerCompact
                CurrentDbConnection = New System.Data.SqlServerCe.SqlCeConnection
        End Select
        ' Set before any Open call; for SQL Server Compact this is an empty string.
        CurrentDbConnection.ConnectionString = ConnectionString()

        If DatabaseType = global.FUTURE.DatabaseType.ftOracle Then
            If UseDevartOracleDirectMode Then
                CurrentDbConnection.Open()
            Else
                Dim OracleConn As OracleConnection = CType(CurrentDbConnection, OracleConnection)

                If m_OracleHomeName = "" Then
                    'Test is necessary since changes in oracle client software may decline the use of previously successful Oracle Home Name
                    Dim collOracleHomes As OracleHomeCollection = OracleConnection.Homes
                    ' The count lets the Catch tell when the last home has failed, so earlier
                    ' failures are swallowed and the next home is tried.
                    Dim intNumberOfOracleHomeNames As Integer = collOracleHomes.Count

                    Dim intNumberOfConnectionAttempts As Integer
                    ' Homes are tried in collection order, and the same connection object is
                    ' reused with only its Home changed.
                    For Each singOracleHome As OracleHome In collOracleHomes
                        OracleConn.Home = singOracleHome.Name
                        If FutureApp.WriteFullDebugInfo Then Utilities.WriteToLog("Setting up Oracle Client Connection. Trying Oracle Home '" & OracleConn.Home & "'", False, Nothing, Utilities.LogEntry.EntryTypes.Information)
                        Try
                            intNumberOfConnectionAttempts += 1
                            CurrentDbConnection.Open()
                            ' Cached so later calls on this instance go straight to this home.
                            m_OracleHomeName = singOracleHome.Name
                            Exit For 'Found a successful home; no need to look for others
                        Catch ex As Exception 'Need a plain 'Catch' rather than catch specific exceptions since this may change.
                            If intNumberOfConnectionAttempts = intNumberOfOracleHomeNames Then
                                'Hasn't found a successful home for all oracle home names- raise exception
                                Throw New ApplicationException("All attempts at Oracle Client connection failed. ", ex)
                            End If
                        End Try

                    Next
                Else
                    'Reuse the last successful home rather than checking all oracle homes each time
                    OracleConn.Home = m_OracleHomeName
                    ' If the cached home stops working, this Open fails without searching the
                    ' other homes.
                    CurrentDbConnection.Open()
                End If
            End If
        ElseIf DatabaseType = global.FUTURE.DatabaseType.ftMicrosoftSQLServer Then
            ' The open is retried for Azure servers. Any SqlException, not only the
            ' paused-database errors, is retried while the elapsed time is under
            ' StandardDatabaseTimeOut, compared as milliseconds. For example, with 30000 the open
            ' is tried at roughly 0, 10, 20 and 30 seconds before the error is rethrown.
            If IsSqlServerAzureDatabase Then
                Dim ElapsedStartTime As Date = Now
                Dim Repeat As Boolean
                Do
                    Repeat = False

                    Try
                        CurrentDbConnection.Open()
                    Catch ex As SqlException
                        ' Error 40613 when attempting to connect to an Azure SQL database while still “sleeping”, wait and repeat. Also error 40615
                        If IsSqlServerAzureDatabase And (Now - ElapsedStartTime).TotalMilliseconds < MyFutureUserSettings.StandardDatabaseTimeOut Then
                            Threading.Thread.Sleep(10000)
                            'we use multiples of 10 second delays 
                            Repeat = True
                        Else
                            ' A bare Throw keeps the original SqlException and its stack trace.
                            Throw
                        End If
                    End Try
                Loop Until Not Repeat
            Else
                CurrentDbConnection.Open()
            End If
            ' Setting 'XACT_ABORT ON' to ensure transaction doesn't continue with further errors following an original error: 
            Dim cmd As IDbCommand = CurrentDbConnection.CreateCommand()
            cmd.CommandText = "SET XACT_ABORT ON"
            cmd.ExecuteNonQuery()
        Else
            Throw New NotImplementedException("Unexpected type of database. Please contact Evvezo - tel +44 20 7946 0958 or email support@vendor.example. ")
        End If

        Return CurrentDbConnection

    End Function

    ''' <summary>
    ''' Maps DatabaseType to the connection kind that callers should supply; SQLite is accepted
    ''' here, and any other type throws.
    ''' </summary>
    Public ReadOnly Property ConnectionTypeToBeSupplied As ConnectionType
        Get
            Select Case DatabaseType
                Case global.FUTURE.DatabaseType.ftOracle
                    Return ConnectionType.OdpOracle
                Case global.FUTURE.DatabaseType.ftMicrosoftSQLServer
                    Return ConnectionType.SqlClient
                Case DatabaseType.ftSqlServerCompact
                    Return ConnectionType.SqlCe
                Case DatabaseType.ftSQLite
                    Return ConnectionType.SQLite
                Case Else
                    Throw New ApplicationException("Unexpected connection type. Please contact Evvezo - tel +44 20 7946 0958 or email support@vendor.example. ")
            End Select
        End Get
    End Property
    ''' <summary>
    ''' CreateConnection either returns a connection or throws, so most failures reach the caller as
    ''' exceptions. False comes back only when CreateConnection returns without opening. The
    ''' connection is closed and disposed either way.
    ''' </summary>
    Public Function TestConnection() As Boolean

        Dim CurrentDbConnection As IDbConnection = CreateConnection()

        If CurrentDbConnection.State = ConnectionState.Open Then
            TestConnection = True
        Else
            TestConnection = False
        End If
        CurrentDbConnection.Close()
        CurrentDbConnection.Dispose()
        CurrentDbConnection = Nothing

    End Function

#End Region

#Region "Connection String"

    ''' <summary>
    ''' Builds the provider-specific string directly from the fields, concatenating the values as
    ''' they stand.
    ''' </summary>
    Private Function ConnectionString() As String
        Select Case DatabaseType
            Case DatabaseType.ftOracle
                If UseDevartOracleDirectMode Then
                    Return "Data Source=" & ServerName & ";User Id=" & UserName & ";Password=" & DatabasePassword & ";Direct=True;Port=" & Port.ToString & ";SID=" & DatabaseName & ";License Key=" & GenericDatabase.DevartOracleLicenseKey
                Else
                    Return "Data Source=" & ServerName & ";User Id=" & UserName & ";Password=" & DatabasePassword & DatabaseName & ";License Key=" & GenericDatabase.DevartOracleLicenseKey
                End If
            Case DatabaseType.ftMicrosoftSQLServer
                Dim PortString As String
                ' Examples: Port 0 or 1521 gives Data Source=srv with the default port, 1521000
                ' gives srv,1521, and 1433 gives srv,1433.
                Select Case Port
                    Case 0, 1521
                        PortString = ""
                    Case ValueRepresentingSqlServerPort1521
                        PortString = ",1521"
                    Case Else
                        PortString = "," & Port.ToString
                End Select
                Dim SecurityString As String
                ' With Windows login, Azure servers use interactive Active Directory sign-in and
                ' other servers use integrated security. Without it, the SQL login name and
                ' password are sent.
                If UseWindowsLogin Then
                    If IsSqlServerAzureDatabase Then
                        SecurityString = "; Authentication=Active Directory Interactive"
                    Else
                        SecurityString = ";Integrated Security=True"
                    End If
                Else
                    SecurityString = ";User Id=" & UserName & ";Password=" & DatabasePassword
                End If
                ' Encryption is required with certificate validation, and MultipleActiveResultSets
                ' lets several readers stay open on one connection.
                Return "Data Source=" & ServerName & PortString & ";Initial Catalog=" & DatabaseName & SecurityString & ";MultipleActiveResultSets=True; Encrypt=True; TrustServerCertificate=False; Language=English"
            Case DatabaseType.ftMicrosoftJet
                Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & ServerName & ";Jet OLEDB:System database=;User Id=" & UserName & "; Password=" & DatabasePassword
            Case DatabaseType.ftSqlServerCompact
                Return ""
            Case Else
                Throw New ApplicationException("Unexpected type of database. Please contact Evvezo")
        End Select
    End Function

#End Region

#Region "Xml Creation"

    ''' <summary>
    ''' The element names here must match those that ReadXml looks up. Booleans are written by
    ''' ToString as True or False, the exact text ReadXml compares against. WriteToFile encrypts the
    ''' returned text.
    ''' </summary>
    Public Function CreateXmlString() As String
        Dim StringBuilder As StringWriter = New StringWriter
        Dim XmlStream As XmlTextWriter = New XmlTextWriter(StringBuilder)
        With XmlStream
            .Formatting = System.Xml.Formatting.Indented
            .Indentation = 2
            .WriteStartDocument(True)
            ' The header comment records the creating user and time; ReadXml does not read it.
            .WriteComment("Database login details for Evvezo FUTURES .ftrl file. Created by " & FutureApp.UserName & " at " & ToFUTUREStoredDateAndTimeFormat(Now))
            .WriteStartElement("doc")
            .WriteStartElement("DatabaseLogin")
            .WriteElementString("ServerName", ServerName)
            .WriteElementString("DatabaseType", DatabaseType.ToString)
            .WriteElementString("DatabaseName", DatabaseName)
            .WriteElementString("UseOracleDirectMode", UseDevartOracleDirectMode.ToString)
            .WriteElementString("Port", Port.ToString)
            .WriteElementString("UserName", UserName)
            .WriteElementString("DatabasePassword", DatabasePassword)
            .WriteElementString("UseWindowsLogin", UseWindowsLogin.ToString)
            .WriteElementString("RequiredFileUncName", RequiredFileUncName)
            .WriteElementString("PreventUnlistedUsers", PreventUnlistedUsers.ToString)
            .WriteEndElement()
            .WriteEndElement()
            .WriteEndDocument()
        End With
        ' The text is taken from the underlying StringBuilder before the writer is closed;
        ' WriteEndDocument has already closed every open element.
        CreateXmlString = StringBuilder.GetStringBuilder.ToString
        XmlStream.Close()
    End Function

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Reads each setting by searching for its tags rather than parsing the whole document. A
    ''' missing boolean element, or any text other than exactly True, gives False. A non-numeric
    ''' Port gives 0, and an unknown DatabaseType name makes Enum.Parse throw.
    ''' </summary>
    Public Sub ReadXml(ByVal XmlText As String)

        ServerName = ReadElementString(XmlText, "ServerName")
        Dim DatabaseTypeString As String = ReadElementString(XmlText, "DatabaseType")
        If DatabaseTypeString <> "" Then
            DatabaseType = CType([Enum].Parse(GetType(DatabaseType), DatabaseTypeString), DatabaseType)
        End If
        DatabaseName = ReadElementString(XmlText, "DatabaseName")
        UserName = ReadElementString(XmlText, "UserName")
        DatabasePassword = ReadElementString(XmlText, "DatabasePassword")
        If ReadElementString(XmlText, "UseOracleDirectMode") = "True" Then
            UseDevartOracleDirectMode = True
        Else
            UseDevartOracleDirectMode = False
        End If
        If ReadElementString(XmlText, "UseWindowsLogin") = "True" Then
            UseWindowsLogin = True
        Else
            UseWindowsLogin = False
        End If
        Dim StringPortNumber As String = ReadElementString(XmlText, "Port")
        If IsNumeric(StringPortNumber) Then
            Port = CInt(StringPortNumber)
        Else
            Port = 0
        End If
        RequiredFileUncName = ReadElementString(XmlText, "RequiredFileUncName")
        If ReadElementString(XmlText, "PreventUnlistedUsers") = "True" Then
            PreventUnlistedUsers = True
        Else
            PreventUnlistedUsers = False
        End If

    End Sub

    ''' <summary>
    ''' InStr is 1-based, so adding the name length plus one lands on the 0-based index just past
    ''' the opening tag. Subtracting one from the closing tag's position gives the 0-based index of
    ''' its '&lt;'. Example: in &lt;Port&gt;1521&lt;/Port&gt;, start = 1 + 4 + 1 = 6 and end = 11 -
    ''' 1 = 10, so Substring(6, 4) is 1521. Only the first occurrence of each tag is used.
    ''' </summary>
    Private Function ReadElementString(ByVal XmlText As String, ByVal ElementName As String) As String

        Dim intElementStartIndex As Integer = InStr(XmlText, "<" & ElementName & ">") + ElementName.Length + 1
        Dim intElementEndIndex As Integer = InStr(XmlText, "</" & ElementName & ">") - 1

        If intElementStartIndex > 0 And intElementEndIndex > 0 Then
            ' The writer escapes &, < and > in values, so the text is unescaped here.
            Return XElement.Parse("<v>" & XmlText.Substring(intElementStartIndex, intElementEndIndex - intElementStartIndex) & "</v>").Value
        Else
            Return ""
        End If

    End Function

#End Region

    ''' <summary>
    ''' True only for SQL Server entries whose server name contains database.windows.net in any
    ''' case, such as myserver.database.windows.net. It switches Windows login to interactive
    ''' directory sign-in and turns on the retry in CreateConnection.
    ''' </summary>
    Friend ReadOnly Property IsSqlServerAzureDatabase As Boolean
        Get
            If DatabaseType = DatabaseType.ftMicrosoftSQLServer And ServerName.IndexOf("database.windows.net", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

End Class
