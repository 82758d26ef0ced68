' Holds the program-wide state and services: models loaded in memory, caches of open databases
' keyed by file path, the undo/session-log and new-run utility databases, the licence level, chart
' colours, date formats and assorted helpers. GetFUTURESApp reads user settings first and then
' constructs the instance, whose constructor publishes itself as FutureApp, builds one example of
' each concrete Entity type, checks the licence, fixes the date formats and clears old undo files.
' Database access goes through FutureDatabaseFromAddress and GenericDatabaseFromAddress, which
' under a lock return the cached instance for a path or open, initialise and cache a new one. The
' utility databases are created lazily on first read, falling back to numbered file names when the
' main file cannot be opened. ShutDown deletes every model and then disposes the server-type
' databases. A ParameterSpecification enumeration with display descriptions follows the class.
Imports System.ComponentModel

Imports System.Collections.ObjectModel

Imports FutureUtilities

Imports Devart.Data.SQLite

Imports System.Text

Imports Microsoft.Win32
Imports System.Reflection

''' <summary>
''' provides access to all FUTURES variables and procedures.
''' </summary>
Public Class FUTUREApplication

    ''' <summary>
    ''' use this to set a flag that can later be checked, and reported 
    '''  to the user in an appropriate way.
    ''' </summary>
    Friend ErrorEncounteredAndReportedOnlyToLog As Boolean

    ''' <summary>
    ''' Method call sets flag to false, so that do not issue repeated warnings
    ''' </summary>
    Friend Sub CheckAndReportErrorsIfAny(FirstMessage As String, StyleOfMsgBox As MsgBoxStyle)
        ' The dialog is shown only when earlier code has set the flag; the caller's message gets a
        ' line pointing to the session log appended, and the flag is then cleared so the same
        ' errors are not reported twice.
        If ErrorEncounteredAndReportedOnlyToLog Then
            EvvezoTaskDialog.EvvezoMsgBox(FirstMessage & ControlChars.Lf & _
                          "See Session Log for details.", StyleOfMsgBox, "Check Session Log")
            ' The flag is cleared through the shared FutureApp reference, which the constructor
            ' points at this same instance, rather than through Me.
            FutureApp.ErrorEncounteredAndReportedOnlyToLog = False
        End If
    End Sub


#Region " COLLECTION OF MODELS "


    ''' <summary>
    ''' Models currently loaded in memory; the Models property hands out this live list, so callers
    ''' that add or remove entries change this field directly.
    ''' </summary>
    Private WithEvents m_Models As New List(Of Model)

    Private m_ActiveModel As Model

#End Region

#Region " Colour coding for Chart Names and Labels "

    ''' <summary>
    ''' Get the color to be used for total gas in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForTotalGas As Color
        Get
            ' Most gas colours below are paired with the oil colour: when the setting is exactly
            ' "Red" (case-sensitive) oil is red and the gases take greens, otherwise oil is lime
            ' green and the gases take orange, pink, red and salmon, keeping oil and gas in
            ' contrasting hues.
            If MyFutureUserSettings.OilPlotColour = "Red" Then
                Return Color.DarkGreen
            Else
                Return Color.DarkOrange
            End If
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for gas injection in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForInjectionGas As Color
        Get
            If MyFutureUserSettings.OilPlotColour = "Red" Then
                Return Color.Green
            Else
                Return Color.HotPink
            End If
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for water injection in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForInjectionWater As Color
        Get
            ' Water injection alone among these chart colours is taken directly from the user
            ' settings rather than from a fixed or paired colour.
            Return MyFutureUserSettings.ColorForWaterInjection
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for gas production in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForProductionGas As Color
        Get
            ' Production gas and oil swap colours between the two settings: LimeGreen and Red in
            ' one case, Red and LimeGreen in the other.
            If MyFutureUserSettings.OilPlotColour = "Red" Then
                Return Color.LimeGreen
            Else
                Return Color.Red
            End If
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for Lift gas in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForLiftGas As Color
        Get
            Return Color.Brown
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for Solution gas in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForSolutionGas As Color
        Get
            If MyFutureUserSettings.OilPlotColour = "Red" Then
                Return Color.GreenYellow
            Else
                Return Color.Salmon
            End If
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for oil in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForOil As Color
        Get
            If MyFutureUserSettings.OilPlotColour = "Red" Then
                Return Color.Red
            Else
                Return Color.LimeGreen
            End If
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for condensate in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForCondensate As Color
        Get
            ' Condensate takes whichever colour solution gas uses under the other setting, Salmon
            ' or GreenYellow, so the two never coincide.
            If MyFutureUserSettings.OilPlotColour = "Red" Then
                Return Color.Salmon
            Else
                Return Color.GreenYellow
            End If
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for Power Supplied in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForPowerSupplied As Color
        Get
            Return Color.Goldenrod
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for Power Used in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForPowerUsed As Color
        Get
            Return Color.DarkGoldenrod
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for Power Generated in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForPowerGenerated As Color
        Get
            Return Color.MediumPurple
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for GHG in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForGHG As Color
        Get
            Return Color.DeepSkyBlue
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for water in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForWater As Color
        Get
            Return Color.Blue
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for liquid in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForLiquid As Color
        Get
            Return Color.Purple
        End Get
    End Property

    ''' <summary>
    ''' Get the color to be used for user-defined fluids in charts
    ''' </summary>
    Public Shared ReadOnly Property ChartColorForUserDefinedFluid As Color
        Get
            ' Yellow darkened by 20%: ShadeColor scales each channel by 0.8, giving (204, 204, 0).
            Return ShadeColor(Color.Yellow, -0.2F)
        End Get
    End Property

    ''' <summary>
    ''' returns a color that is shaded from base color
    ''' </summary>
    ''' <param name="Shade">if&lt;0 returns progressively darker shade; if&gt;0 returns progressively lighter shade; -1&lt;shade&lt;1</param>
    Public Shared Function ShadeColor(BaseColor As Color, Shade As Single) As Color
        ' Channels are held as Double so the scaling below is not truncated until the final CInt.
        Dim Red As Double = BaseColor.R
        Dim Green As Double = BaseColor.G
        Dim Blue As Double = BaseColor.B
        Dim factor As Double
        Select Case Shade
            ' A shade of zero leaves the base colour unchanged.
            Case Is = 0
                'nothing required here
            Case Is < 0
                ' Darkening scales each channel towards 0: Shade -0.25 gives factor 0.75, so a
                ' channel of 200 becomes 150.
                factor = 1 + Shade
                Red *= factor
                Green *= factor
                Blue *= factor
            Case Is > 0
                ' Lightening moves each channel the fraction Shade of the way towards 255: with
                ' Shade 0.5 a channel of 100 becomes 177.5, which CInt rounds to 178 by rounding
                ' half to even.
                factor = Shade
                Red = (255 - Red) * factor + Red
                Green = (255 - Green) * factor + Green
                Blue = (255 - Blue) * factor + Blue
        End Select

        ' Alpha is copied from the base colour. A shade outside -1 to 1 pushes channels outside 0
        ' to 255, and FromArgb throws an ArgumentException for such values.
        Return Drawing.Color.FromArgb(BaseColor.A, CInt(Red), CInt(Green), CInt(Blue))
    End Function

#End Region

    Public Shared ReadOnly Property MaxDateForTeeChart As DateTime
        Get
            ' A fresh Date is built from the same fixed tick count on every read, so the bound
            ' cannot be altered at run time.
            Return New Date(693937152000000000L) 'TChart apppears to have problem with dates after this
        End Get
    End Property

#Region " Session ID "

    ''' <summary>
    ''' A new GUID string is generated once per application instance and stays fixed for its
    ''' lifetime.
    ''' </summary>
    Private m_SessionID As String = Guid.NewGuid.ToString
    Public ReadOnly Property SessionID As String
        Get
            Return m_SessionID
        End Get
    End Property

    ''' <summary>
    ''' DataFormats.GetFormat registers the named clipboard format with Windows on first use and
    ''' returns the same format id afterwards, so every running instance of the program agrees on
    ''' it.
    ''' </summary>
    Public FUTUREDataFormat As DataFormats.Format = DataFormats.GetFormat("FUTUREObjectClipboardFormat")

#End Region

#Region " MISCELLANEOUS COMMANDS "

    Friend IdForCreatingNextVariable As Long = 0

    ''' <summary>
    ''' Hashes a name to a whole number below one million: each character code is weighted by its
    ''' 1-based position and summed, the sum is reduced below 999999 by repeated subtraction, and it
    ''' is then raised to a power rounded down to a quarter step.
    ''' </summary>
    Public Function NameToID(ByVal myName As String) As Double
        ' Converts the variable's Name into a number

        Dim i As Integer
        Dim ID As Double
        For i = 1 To Len(myName)
            ' Example: "AB" gives 65*1 + 66*2 = 197.
            ID = ID + Asc(Mid(myName, i, 1)) * i
        Next
        'Make sure the ID is between 0 and 1 000 000
        Do While ID > 999999.0
            ' Subtraction rather than a modulus: a sum of 1,050,000 becomes 926,544 after one
            ' pass.
            ID = ID - 123456.0
        Loop
        'The program below should make ID (between 0 and 999999)
        Dim exponent As Double
        ' For 197: Log(197) is about 5.283 and the quotient about 2.615; rounding down to a
        ' multiple of 0.25 gives 2.5, and Int(197 ^ 2.5) = 544712. Unrounded, the exponent would
        ' map ID to about one million, so rounding it down keeps the result below that.
        exponent = 13.815509557 / Math.Log(ID)
        exponent = Int(exponent * 4.0) / 4.0
        NameToID = Int(ID ^ exponent)
    End Function

    ''' <summary>
    ''' Formats a duration for messages. Over one minute, days and hours appear only when non-zero
    ''' but minutes and seconds always appear: 1 day 2 h 3 min 4 s gives "1 days, 2 hrs, 3 mins, 4
    ''' secs", and 2 h 0 min 5 s gives "2 hrs, 0 mins, 5 secs".
    ''' </summary>
    Public Function LongFormatTimeSpan(ByVal TimeSpanToFormat As TimeSpan) As String
        Dim myStringBuilder As New System.Text.StringBuilder
        If TimeSpanToFormat.TotalMinutes > 1 Then
            If TimeSpanToFormat.Days > 0 Then
                myStringBuilder.Append(CStr(TimeSpanToFormat.Days) & " days, ")
            End If
            If TimeSpanToFormat.Hours > 0 Then
                myStringBuilder.Append(CStr(TimeSpanToFormat.Hours) & " hrs, ")
            End If
            myStringBuilder.Append(CStr(TimeSpanToFormat.Minutes) & " mins, ")
            myStringBuilder.Append(CStr(TimeSpanToFormat.Seconds) & " secs")
        Else
            ' At one minute or less the total seconds are shown to three significant figures:
            ' 45.678 s gives "45.7 secs", and exactly one minute falls here as "60 secs".
            myStringBuilder.Append(TimeSpanToFormat.TotalSeconds.ToString("G3") & " secs")
        End If
        Return myStringBuilder.ToString
    End Function

#End Region

#Region " FutureDatabase Enumeration "

    ''' <summary>
    ''' Collection of Databases that are currently in use
    ''' </summary>
    Public FutureDatabasesInUse As New List(Of FUTUREDatabase)

    ''' <summary>
    ''' Returns the Database in use that is located at address DBAddress
    ''' </summary>
    ''' <remarks>If no file exists at address DBAddress, or the connection fails, then Nothing is returned</remarks>
    Public Function FutureDatabaseFromAddress(ByVal DBAddress As String) As FUTUREDatabase

        ' Returns the cached instance for a path, or opens, initialises and caches a new one, so
        ' every caller asking for the same file shares a single FUTUREDatabase object.
        Dim FutureDb As FUTUREDatabase = Nothing

        ' Trimmed before both the file check and the cache comparison, so " C:\a.ftrs " and
        ' "C:\a.ftrs" resolve to the same entry.
        DBAddress = Trim(DBAddress)

        ' The whole check-find-create sequence runs under the list's lock so two threads asking
        ' for the same new path cannot both create and add an instance.
        SyncLock FutureDatabasesInUse
            ' A missing file yields Nothing; this method does not create files, which is why
            ' CreateFtrsDatabase makes the file first and then calls here.
            If My.Computer.FileSystem.FileExists(DBAddress) = False Then
                Return Nothing
            End If

            'look for the required database in the list FutureDatabasesInUse()
            For Each DbInUse As FUTUREDatabase In FutureDatabasesInUse
                ' Backslashes are mapped to the platform separator on both sides before an exact,
                ' case-sensitive comparison, so paths differing only in letter case or in relative
                ' versus absolute form count as different databases.
                If DbInUse.Address.Replace("\", IO.Path.DirectorySeparatorChar) = DBAddress.Replace("\", IO.Path.DirectorySeparatorChar) Then
                    FutureDb = DbInUse
                    Exit For
                End If
            Next

            If FutureDb Is Nothing Then
                'so a database must be created and opened
                FutureDb = New FUTUREDatabase(DBAddress)
                ' Initialise must run before ConnectionFailed is read; a failed connection is not
                ' cached, so a later call for the same path tries again.
                FutureDb.Initialise()
                If FutureDb.ConnectionFailed Then
                    FutureDb = Nothing
                Else
                    'add this database to the list
                    FutureDatabasesInUse.Add(FutureDb)
                End If
            End If
        End SyncLock

        ' Nothing here means a missing file or a failed connection; callers must check for it.
        Return FutureDb

    End Function

#End Region

#Region " GenericDatabase Enumeration "

    ''' <summary>
    ''' Collection of GenericDatabases that are currently in use
    ''' </summary>
    Public GenericDatabasesInUse As New List(Of GenericDatabase)

    ''' <summary>
    ''' Returns the GenericDatabase in use that is located at address DBAddress
    ''' </summary>
    ''' <remarks>If no file exists at address DBAddress, or the connection fails, then Nothing is returned</remarks>
    Public Function GenericDatabaseFromAddress(ByVal DBAddress As String) As GenericDatabase

        ' Looks first among open FUTUREDatabase instances and returns a match directly, so a path
        ' already open as a FUTUREDatabase is not opened again as a plain GenericDatabase.
        Dim GenericDb As GenericDatabase = Nothing

        DBAddress = Trim(DBAddress)

        'look for the required database in the list FutureDatabasesInUse()
        For Each DbInUse As FUTUREDatabase In FutureDatabasesInUse
            If DbInUse.Address.Replace("\", IO.Path.DirectorySeparatorChar) = DBAddress.Replace("\", IO.Path.DirectorySeparatorChar) Then
                Return DbInUse
            End If
        Next

        ' From here the logic mirrors FutureDatabaseFromAddress, with GenericDatabasesInUse
        ' serving as both the cache and the lock.
        SyncLock GenericDatabasesInUse
            If My.Computer.FileSystem.FileExists(DBAddress) = False Then
                Return Nothing
            End If

            'look for the required database in the list GenericDatabasesInUse()
            For Each DbInUse As GenericDatabase In GenericDatabasesInUse
                If DbInUse.Address.Replace("\", IO.Path.DirectorySeparatorChar) = DBAddress.Replace("\", IO.Path.DirectorySeparatorChar) Then
                    GenericDb = DbInUse
                    Exit For
                End If
            Next

            If GenericDb Is Nothing Then
                'so a database must be created and opened
                GenericDb = New GenericDatabase(DBAddress)
                GenericDb.Initialise()
                ' Failed connections are dropped rather than cached, so the next request retries.
                If GenericDb.ConnectionFailed Then
                    GenericDb = Nothing
                Else
                    'add this database to the list
                    GenericDatabasesInUse.Add(GenericDb)
                End If
            End If
        End SyncLock

        Return GenericDb

    End Function

#End Region

#Region " Utility Directory "

    Private OriginalCopy As DatabaseItem
    Private m_CurrentItemCopied As DatabaseItem
    Friend ExplorerItemsCopied As New List(Of DatabaseItem)
    ''' <summary>
    ''' The HashSet ignores duplicate IDs, so each ID is recorded once per paste however often it is
    ''' added.
    ''' </summary>
    Friend IDsOfItemsAlreadyProcessedInThisPaste As New HashSet(Of String)

    ''' <summary>
    ''' Plain get and set over m_CurrentItemCopied, with no validation or change notification.
    ''' </summary>
    Public Property CurrentExplorerItemCopied() As DatabaseItem
        Get
            Return m_CurrentItemCopied
        End Get
        Set(ByVal value As DatabaseItem)
            m_CurrentItemCopied = value
        End Set
    End Property


    ''' <summary>
    ''' An empty stored setting means "use the default": the getter substitutes the current user's
    ''' application-data folder each time it is read.
    ''' </summary>
    Public Property UtilityDirectory As String
        Get
            Dim MyUtilityDirectory = MyFutureUserSettings.UtilityDirectory
            If MyUtilityDirectory = "" Then
                MyUtilityDirectory = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            End If
            Return MyUtilityDirectory
        End Get
        Set(ByVal value As String)
            ' The setter trims spaces and drops one trailing backslash, so " D:\Util\ " is stored
            ' as "D:\Util".
            Dim NewDirectory As String = Trim(value)
            If Strings.Right(NewDirectory, 1) = "\" Then
                NewDirectory = Left(NewDirectory, Len(NewDirectory) - 1)
            End If
            ' Storing the default folder as an empty string keeps the setting following the
            ' default rather than fixing today's path; the comparison is exact and case-sensitive.
            If NewDirectory = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData Then
                MyFutureUserSettings.UtilityDirectory = ""
            Else
                MyFutureUserSettings.UtilityDirectory = NewDirectory
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as UtilityDirectory, with My Documents as the default folder.
    ''' </summary>
    Public Property ExportDirectory As String
        Get
            Dim MyExportDirectory = MyFutureUserSettings.ExportDirectory
            If MyExportDirectory = "" Then
                MyExportDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End If
            Return MyExportDirectory
        End Get
        Set(ByVal value As String)
            Dim NewDirectory As String = Trim(value)
            If Strings.Right(NewDirectory, 1) = "\" Then
                NewDirectory = Left(NewDirectory, Len(NewDirectory) - 1)
            End If
            If NewDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments Then
                MyFutureUserSettings.ExportDirectory = ""
            Else
                MyFutureUserSettings.ExportDirectory = NewDirectory
            End If
        End Set
    End Property

    Friend ReadOnly Property DBForUndoChanges_Address() As String
        Get
            ' The undo/session-log file sits directly in UtilityDirectory; numbered variants of
            ' this name are created by DBForUndoChanges when the main file cannot be opened.
            Return UtilityDirectory & "\FutureUndoChangesAndSessionLog.ftrs"
        End Get
    End Property

    Private Sub DeleteOldDbForUndoChangesIfLastShutdownWasNormal()

        ' Called at start-up from the constructor. When SafeStart is set nothing is deleted,
        ' leaving earlier undo history and session log files in place.
        Try
            If MyFutureUserSettings.SafeStart Then
                Return
            End If
            If System.IO.Directory.Exists(UtilityDirectory) Then
                ' The wildcard also matches the numbered fallback files such as
                ' FutureUndoChangesAndSessionLog_1.ftrs, so all of them are removed together.
                For Each FtrsFile In System.IO.Directory.GetFiles(UtilityDirectory, "FutureUndoChangesAndSessionLog*")
                    Try
                        ' A file that cannot be deleted, for example one still held open by
                        ' another process, is skipped so the remaining files are still attempted.
                        My.Computer.FileSystem.DeleteFile(FtrsFile)
                    Catch ex As Exception
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Any other failure, such as an unreadable directory, is swallowed so start-up
            ' continues.
            Return
        End Try
    End Sub


    Public ReadOnly Property VersionString As String
        Get
            Try
                Dim MyAppInfo = My.Application.Info
                Dim MyAppVersion As Version = MyAppInfo.Version
                Return MyAppVersion.ToString
            Catch ex As Exception
                'this is an error in running in debug mode
                Return "0.0.0.0"
            End Try
        End Get
    End Property

#Region " Utility database for undo/redo changes and session log "


    ''' <summary>
    ''' Clears both lazily opened utility database references, so the next read of DBForUndoChanges
    ''' or DBForNewRuns repeats the open-or-create sequence with addresses recomputed from the
    ''' current UtilityDirectory.
    ''' </summary>
    Friend Sub ReSetPointerForUtilityDatabases()
        'note that creating an instance of new Evvezo.FUTURESApplication will initialise with Nothing for the two properties below
        m_DbForUndoChanges = Nothing
        m_DbForNewRuns = Nothing
    End Sub

    Private m_DbForUndoChanges As FUTUREDatabase

    ''' <summary>
    ''' Seamless access by the program to a FUTUERDatabase designated for user history of undo/redo changes and session log
    ''' </summary>
    Public ReadOnly Property DBForUndoChanges As FUTUREDatabase
        Get

            ' Created on first read; later reads return the cached reference.
            If m_DbForUndoChanges Is Nothing Then

                Try
                    ' The lock guards only the existence check and file creation, because
                    ' CreateFtrsDatabase raises an error if the file already exists;
                    ' FutureDatabaseFromAddress takes its own lock.
                    SyncLock m_LockObjectForCreationOfNewUndoDatabase
                        If Not My.Computer.FileSystem.FileExists(DBForUndoChanges_Address) Then
                            CreateFtrsDatabase(DBForUndoChanges_Address)
                        End If
                    End SyncLock
                    ' A failed connection returns Nothing without raising an exception, in which
                    ' case the fallback below is not entered and the getter returns Nothing.
                    m_DbForUndoChanges = FutureDatabaseFromAddress(DBForUndoChanges_Address)
                Catch ex As Exception
                    'If the process was terminated, then the DB remains in exclusive mode. 
                    'So create another database with a different name
                    Dim CreatedNewDatabase As Boolean = False
                    Dim CountOfAttempts As Integer = 0
                    Dim BackupPath As String
                    ' Tries FutureUndoChangesAndSessionLog_1.ftrs, _2 and so on, taking the first
                    ' name with no existing file; names 1 to 100 are tried before giving up.
                    Do
                        CountOfAttempts += 1
                        BackupPath = UtilityDirectory & "\FutureUndoChangesAndSessionLog_" & CountOfAttempts.ToString & ".ftrs"
                        If Not My.Computer.FileSystem.FileExists(BackupPath) Then
                            CreatedNewDatabase = True
                            ' CreateFtrsDatabase also opens and caches the new file; an exception
                            ' thrown here leaves the getter, since it is raised inside the Catch
                            ' block.
                            CreateFtrsDatabase(BackupPath)
                        End If
                    Loop Until CreatedNewDatabase Or CountOfAttempts >= 100
                    If CreatedNewDatabase Then
                        m_DbForUndoChanges = FutureDatabaseFromAddress(BackupPath)
                    Else
                        ' Reached only when all 100 numbered names already exist.
                        Throw New ApplicationException("Unable to create the utility database '" & DBForUndoChanges_Address & "'. It is recommended that you close FUTURE, then use Windows Task Manager to close any remaining FUTURES processes, then restart FUTURE.")
                    End If
                End Try


            End If

            Return m_DbForUndoChanges

        End Get
    End Property

#End Region

#Region " Utility database for new runs "

    Private ReadOnly Property DBForNewRuns_Address() As String
        Get
            Return UtilityDirectory & "\NewRuns.ftrs"
        End Get
    End Property

    Private m_DbForNewRuns As FUTUREDatabase

    ''' <summary>
    ''' Seamless access by the program to a FUTUREDatabase designated for user new forecast runs
    ''' </summary>
    Public ReadOnly Property DBForNewRuns As FUTUREDatabase
        Get
            ' Same open-or-create-then-fall-back scheme as DBForUndoChanges, with NewRuns.ftrs and
            ' its own lock object, so creating one utility database does not wait on the other.
            If m_DbForNewRuns Is Nothing Then

                Try
                    SyncLock m_LockObjectForCreationOfNewRunDatabase
                        If Not My.Computer.FileSystem.FileExists(DBForNewRuns_Address) Then
                            CreateFtrsDatabase(DBForNewRuns_Address)
                        End If
                    End SyncLock
                    m_DbForNewRuns = FutureDatabaseFromAddress(DBForNewRuns_Address)
                Catch ex As Exception
                    'If the process was terminated, then the DB remains in exclusive mode. 
                    'So create another database with a different name
                    Dim CreatedNewDatabase As Boolean = False
                    Dim CountOfAttempts As Integer = 0
                    Dim BackupPath As String
                    Do
                        CountOfAttempts += 1
                        ' Fallback names run from NewRuns_1.ftrs to NewRuns_100.ftrs.
                        BackupPath = UtilityDirectory & "\NewRuns_" & CountOfAttempts.ToString & ".ftrs"
                        If Not My.Computer.FileSystem.FileExists(BackupPath) Then
                            CreatedNewDatabase = True
                            CreateFtrsDatabase(BackupPath)
                        End If
                    Loop Until CreatedNewDatabase Or CountOfAttempts >= 100
                    If CreatedNewDatabase Then
                        m_DbForNewRuns = FutureDatabaseFromAddress(BackupPath)
                    Else
                        Throw New ApplicationException("Unable to access the database used by new Models, '" & DBForNewRuns_Address & "'. It is recommended that you close FUTURE, then use Windows Task Manager to close any remaining FUTURES processes, then restart FUTURE.")
                    End If
                End Try

            End If
            Return m_DbForNewRuns

        End Get
    End Property
#End Region

#End Region

#Region " User name "

    Private m_UserName As String

    ''' <summary>
    ''' the UserName of the FUTURES Application
    ''' </summary>
    Public ReadOnly Property UserName() As String
        Get
            ' Filled from the operating-system user name on first read; a VB string comparison
            ' treats Nothing as equal to "", so an unset field triggers the lookup.
            If m_UserName = "" Then m_UserName = Environment.UserName
            Return m_UserName
        End Get
    End Property

#End Region

#Region " ModelS Enumeration "


    ''' <summary>
    ''' Splits a backslash-separated path into its parts in order: "A\B\C" gives A, B and C. A
    ''' leading backslash or two in a row add empty entries, and a single trailing backslash adds
    ''' nothing after the last name. The Collection returned is 1-based.
    ''' </summary>
    Private Function ExtractNamesFromRunPath(ByVal RunPath As String) As Collection
        Dim myCollection As New Collection
        Dim myPosition As Integer
        Dim TotalRunPathLength As Integer = Len(RunPath)
        Do While TotalRunPathLength > 0
            myPosition = InStr(RunPath, "\", CompareMethod.Text)
            If myPosition > 0 Then
                myCollection.Add(Left(RunPath, myPosition - 1))
                ' Right keeps everything after the separator, because the count taken is the old
                ' length minus the separator's position.
                RunPath = Right(RunPath, TotalRunPathLength - myPosition)
                TotalRunPathLength = Len(RunPath)
            Else
                myCollection.Add(RunPath)
                TotalRunPathLength = 0
            End If
        Loop
        Return myCollection
    End Function

    ''' <summary>
    ''' returns a reference to the Collection of Models currently in use
    ''' </summary>
    Public ReadOnly Property Models As List(Of Model)
        Get
            ' Returns the live list itself rather than a copy, so changes made by one caller are
            ' seen by every other user of Models.
            Return m_Models
        End Get
    End Property

#End Region

#Region " ACTIVE Model "

    ''' <summary>
    ''' The Model atually selected within the ModelExplorer [or Nothing]
    ''' </summary>
    Public ReadOnly Property ActiveModel() As Model
        Get
            ' Read from the main form on every access, so it is usable only when a main form
            ' exists (UseGUI is True).
            Return fMainForm.GetActiveModel(True)
        End Get
    End Property

#End Region

#Region " ACTIVE ForecastRun "

    ''' <summary>
    ''' Linear search through every run of every in-memory model, returning the first whose ID
    ''' matches exactly, or Nothing when no loaded run matches; the database is not consulted.
    ''' </summary>
    Public Function GetForecastRunFromMemory(ForecastId As String) As ForecastRun
        For Each Model In Models
            For Each FRun In Model.GetAllForecastRuns
                If FRun.ID = ForecastId Then
                    Return FRun
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same first-match search over Models, comparing model IDs exactly.
    ''' </summary>
    Public Function GetModelFromID(ModelId As String) As Model
        For Each Model In Models
            If Model.ID = ModelId Then
                Return Model
            End If
        Next
        Return Nothing
    End Function

#End Region

#Region " EntityInModelWithForecastProfiles, DatabaseProductionProfile "

    ''' <summary>
    ''' Each lookup step returns Nothing rather than throwing when the model or entity is not in
    ''' memory.
    ''' </summary>
    Public Function GetHistoricalProfileFromMemory(ModelId As String, EntityName As String) As DatabaseProductionProfile
        Dim myModel = GetModelFromID(ModelId)
        If myModel Is Nothing Then
            Return Nothing
        End If

        Dim entityWithProfile = myModel.EntityWithProfileFoundFromName(EntityName)
        If entityWithProfile Is Nothing Then
            Return Nothing
        End If
        Return entityWithProfile.HistoricalProductionProfile
    End Function

    ''' <summary>
    ''' Gets the DatabaseProductionProfile object, from the forecast run, LOOKING ONLY IN MEMORY for the forecast run.  Does not check the database. Used to delete forecast run profiles on partial deletion of profiles.
    ''' </summary>
    Private Function GetDatabaseProfileFromMemory(ForecastId As String, EntityName As String) As DatabaseProductionProfile
        Dim myForecastRun As ForecastRun
        myForecastRun = GetForecastRunFromMemory(ForecastId)
        If myForecastRun Is Nothing Then Return Nothing

        Dim ReturnProfile As DatabaseProductionProfile = Nothing
        Dim EntityWithProfile As EntityInModelWithForecastProfile = _
                myForecastRun.EntityWithProfileFoundFromName(EntityName)
        ' An entity with forecast profiles is preferred; only when the name matches none is it
        ' looked up as a spreadsheet output.
        If EntityWithProfile IsNot Nothing Then
            ' Entities flagged to use the sum of wells have their reporting profile built from the
            ' wells rather than read from the stored one.
            If EntityWithProfile.UsesSumOfWellsForProfiles Then
                ReturnProfile = EntityWithProfile.GetReportingProfileFromSumOfWells()
            Else
                ReturnProfile = EntityWithProfile.ReportingProfile
            End If
        Else
            Dim SO = myForecastRun.SpreadsheetOutputFoundFromName(EntityName, False)
            If SO IsNot Nothing Then
                ReturnProfile = SO.GetReportingProfile
            End If
        End If
        Return ReturnProfile
    End Function

    Public Function GetDatabaseProfile(DbRun As DatabaseRun, EntityName As String, _
                                       ByVal IsPossiblyForecastInMemory As Boolean) As DatabaseProductionProfile
        Dim DBP As DatabaseProductionProfile = Nothing
        ' Memory is searched only when the caller allows it and a run is supplied; otherwise the
        ' lookup goes straight to the database run.
        If IsPossiblyForecastInMemory AndAlso DbRun IsNot Nothing Then
            DBP = FutureApp.GetDatabaseProfileFromMemory(DbRun.ID, EntityName)
        End If
        If DBP IsNot Nothing Then
            ' The profile found in memory is given the DbRun passed in as its ParentRun, so
            ' callers see the same parent whichever source supplied it.
            DBP.ParentRun = DbRun
            Return DBP
        ElseIf DbRun IsNot Nothing Then
            Return DbRun.GetDatabaseProfile(EntityName)
        Else
            ' With no run at all, a new profile is built with Nothing as its run and the requested
            ' entity name.
            Return New DatabaseProductionProfile(DbRun, EntityName)
        End If

    End Function

#End Region

#Region " ConvertNameToExcelSpecification "

    ''' <summary>
    ''' Makes a string usable as a worksheet name: each of the seven characters : \ / ? * [ ] is
    ''' removed wherever it occurs, an empty result becomes a random name, and anything over 31
    ''' characters is cut to its first and last 14 characters around "...". The value returned is
    ''' always a String, though typed as Object.
    ''' </summary>
    Public Function ConvertNameToExcelSpecification(ByVal Name As String) As Object
        'Removes any characters that would not be accepted as a worksheet name
        'Also shortens name to be less than 31 characters (limit for worksheet name)

        Dim myLeft, myRight As String

        ' Element 0 is left empty; the loop below uses indices 1 to 7 only.
        Dim IllegalChar(7) As String
        IllegalChar(1) = ":"
        IllegalChar(2) = "\"
        IllegalChar(3) = "/"
        IllegalChar(4) = "?"
        IllegalChar(5) = "*"
        IllegalChar(6) = "["
        IllegalChar(7) = "]"

        Dim myPosition As Integer
        For i As Integer = 1 To 7
            myPosition = InStr(1, Name, IllegalChar(i), CompareMethod.Text)
            ' Removes occurrences one at a time, searching again after each cut: "Q1/Q2: [Oil]"
            ' becomes "Q1Q2 Oil".
            Do While myPosition > 0
                myLeft = Left(Name, myPosition - 1)
                myRight = Right(Name, Len(Name) - myPosition)
                Name = myLeft & myRight
                myPosition = InStr(1, Name, IllegalChar(i), CompareMethod.Text)
            Loop
        Next i

        If Name = "" Then
            ' Three random whole numbers, each in 0 to 10000, are concatenated after the fixed
            ' prefix.
            Name = "Unknown - random ID = " & CShort(10000 * Rnd()) & CShort(10000 * Rnd()) & CShort(10000 * Rnd())
        End If

        If Len(Name) > 31 Then
            ' 14 + 3 + 14 gives exactly 31 characters; a 40-character name keeps characters 1 to
            ' 14 and 27 to 40.
            Name = Left(Name, 14) & "..." & Right(Name, 14)
        End If

        Return Name
    End Function

#End Region

#Region " CREATION OF DATABASES "


    ''' <summary>
    ''' Creates an empty SQLite .ftrs file and registers it in the open-database cache; the ByRef
    ''' parameter is not changed.
    ''' </summary>
    Public Sub CreateFtrsDatabase(ByRef DBaddress As String)
        'Creates a new .ftrs format database

        'if file already exists, then no need to create afresh, or overwrite it...
        If My.Computer.FileSystem.FileExists(DBaddress) Then
            ' Raises a VB error (vbObjectError + 7200) instead of overwriting, so callers that may
            ' meet an existing file, like the utility database getters, check for it first.
            Err.Raise(vbObjectError + 7200, _
                      "Application.CreateDatabase", _
                      "There already exists a file called " & DBaddress)
        End If

        Dim FI As System.IO.FileInfo
        With My.Computer.FileSystem
            FI = .GetFileInfo(DBaddress)
            ' Missing parent folders are created first, since opening the SQLite connection does
            ' not create directories.
            If .DirectoryExists(FI.DirectoryName) = False Then
                .CreateDirectory(FI.DirectoryName)
            End If
        End With

        Dim c As New SQLiteConnection
        With c
            ' FailIfMissing=False lets Open create the file; opening and at once closing the
            ' connection leaves an empty database file on disk.
            .ConnectionString = "Data Source=" & DBaddress & ";FailIfMissing=False; License Key = " & _
                                FUTUREDatabase.DevartSQLiteLicenseKey()
            .Open()
            .Close()
            .Dispose()
        End With

        ' Opening through the cache runs Initialise on the new file and keeps the instance cached
        ' for later lookups; the reference returned is not kept here.
        FutureDatabaseFromAddress(DBaddress)

    End Sub

    ''' <summary>
    ''' Creates a .ftrx database by copying an empty skeleton file kept in the "FTR files" folder
    ''' under the application directory, then opens it through the cache.
    ''' </summary>
    Public Sub CreateFtrxDatabase(ByRef DBaddress As String)

        'if file already exists, then no need to create afresh, or overwrite it...
        If My.Computer.FileSystem.FileExists(DBaddress) Then
            Err.Raise(vbObjectError + 7200, _
                      "Application.CreateDatabase", _
                      "There already exists a file called " & DBaddress)
        End If

        Dim FI As System.IO.FileInfo
        With My.Computer.FileSystem
            FI = .GetFileInfo(DBaddress)
            ' The network-drive check runs before any folder is created, so a rejected path leaves
            ' nothing behind on disk.
            If .GetDriveInfo(DBaddress).DriveType = IO.DriveType.Network Then
                Throw New ApplicationException("Because of restrictions built in Microsoft SqlServerCe, " & _
                                               ".ftrx databases must be created and used on local drives, " & _
                                               "not network drives.")
            Else
                If .DirectoryExists(FI.DirectoryName) = False Then
                    .CreateDirectory(FI.DirectoryName)
                End If
            End If
        End With


        'currently, there appears to be no method of creating an empty SQL Server compact
        'edition database.  However, it seems to work if we initialise a database
        'using an existing one that has been created on another computer and is empty
        'This skeleton .ftrx database is in anasmbly directory called "FTR Files"

        Dim SkeletonFilePath As String = My.Application.Info.DirectoryPath _
                                                                  & "\FTR files\SkeletonFtrxFile.ftrx"
        ' CopyFile throws if the skeleton file is absent from the application folder, and nothing
        ' is cached in that case.
        My.Computer.FileSystem.CopyFile(SkeletonFilePath, DBaddress)

        FutureDatabaseFromAddress(DBaddress)

    End Sub

#End Region

#Region " CONVERSION FROM MOLE PERCENT TO SPECIFIC GRAVITY "

    ''' <summary>
    ''' Every Correlation value, listed or not, is handled by the same correlation, which returns an
    ''' 8-element array whose elements 1 to 7 hold the gas composition.
    ''' </summary>
    Friend Function GasCompositionFunction(ByRef SpecGravity As Double, _
                              Optional ByRef CO2_MoleFrac As Double = 0.0, _
                              Optional ByRef N2_MoleFrac As Double = 0.0, _
                              Optional ByRef H2S_ppm As Double = 0.0, _
                              Optional ByRef Correlation As GasCompositionCorrelation = _
                                         GasCompositionCorrelation.ft2004AddaxOML123 _
                                       ) As Double()

        Select Case Correlation
            Case GasCompositionCorrelation.ft2004AddaxOML123
                Return GasComp_2004MeltarixOML123(SpecGravity, CO2_MoleFrac, N2_MoleFrac, H2S_ppm)
            Case Else
                Return GasComp_2004MeltarixOML123(SpecGravity, CO2_MoleFrac, N2_MoleFrac, H2S_ppm)
        End Select
    End Function

    ''' <summary>
    ''' The ByRef arguments are only read, never assigned, so callers' variables are left unchanged.
    ''' </summary>
    Private Function GasComp_2004MeltarixOML123(ByRef SpecGravity As Double, _
                              Optional ByRef CO2_MoleFrac As Double = 0.0, _
                              Optional ByRef N2_MoleFrac As Double = 0.0, _
                              Optional ByRef H2S_ppm As Double = 0.0) As Double()
        ' Note: This routine comes from the 2004 FUTURES Meltarix project
        ' The following is fitted from 3 models: 0.55 oil
        ' 0.70 gas with no condensate and 0.70 gas with 35% condensate

        Dim i As Integer
        Dim j, mj As Double
        Dim mx, myArray As Double
        Dim sp(7) As Double
        Dim FractionForSumOfHCs As Double

        'The next 5 statements convert From H2S, ppm and mole fractions to weight fraction
        mx = H2S_ppm / 1000000.0

        ' Whatever is not CO2, N2 or H2S counts as hydrocarbon; H2S was first turned from parts
        ' per million into a fraction, so 50 ppm gives 0.00005.
        FractionForSumOfHCs = 1.0 - CO2_MoleFrac - N2_MoleFrac - mx

        ' j is the part of the specific gravity contributed by the non-hydrocarbons, using the
        ' fixed per-component factors shown.
        j = (CO2_MoleFrac * 44.01) / 18.97 + (N2_MoleFrac * 18.01) / 18.97 + (mx * 34.07) / 18.97

        ' mj is the specific gravity of the hydrocarbon part alone. With gravity 0.7 and no CO2,
        ' N2 or H2S, j is 0 and mj is 0.7.
        mj = (SpecGravity - j) / FractionForSumOfHCs

        'The next 7 statements perform the gas composition correlation
        myArray = 0.22572 * mj - 0.13273
        ' Each linear fit gives a cumulative fraction; each component is that total minus the
        ' components already set, clamped so it is not negative and the running sum stays at most
        ' 1. For mj 0.7, sp(5) is about 0.0253.
        sp(5) = myArray
        If sp(5) < 0.0 Then
            sp(5) = 0.0
        End If
        If sp(5) > 1.0 Then
            sp(5) = 1.0
        End If
        myArray = 0.38531 * mj - 0.22222
        ' For mj 0.7 the cumulative value is about 0.0475, so sp(4) is about 0.0222.
        sp(4) = myArray - sp(5)
        If sp(4) < 0.0 Then
            sp(4) = 0.0
        End If
        If (sp(4) + sp(5)) > 1.0 Then
            sp(4) = 1.0 - sp(5)
        End If
        myArray = 0.5605 * mj - 0.3122
        ' For mj 0.7 the cumulative value is about 0.0802, so sp(3) is about 0.0327.
        sp(3) = myArray - sp(5) - sp(4)
        If sp(3) < 0.0 Then
            sp(3) = 0.0
        End If
        If (sp(3) + sp(4) + sp(5)) > 1.0 Then
            sp(3) = 1.0 - sp(5) - sp(4)
        End If
        myArray = -1.4425 * mj * mj + 2.6025 * mj - 0.99328
        ' The quadratic fit for mj 0.7 gives about 0.1216 cumulative, so sp(2) is about 0.0415.
        sp(2) = myArray - sp(5) - sp(4) - sp(3)
        If sp(2) < 0.0 Then
            sp(2) = 0.0
        End If
        If (sp(2) + sp(3) + sp(4) + sp(5)) > 1.0 Then
            sp(2) = 1.0 - sp(5) - sp(4) - sp(3)
        End If
        myArray = 1.0 - sp(2) - sp(3) - sp(4) - sp(5)
        ' The remainder goes to sp(1), so elements 1 to 5 sum to 1; the clamps keep it
        ' non-negative, and for mj 0.7 it is about 0.8784.
        sp(1) = myArray

        'The next 3 statements convert from the ratios (of water & wax) to CO2 into weight fractions
        sp(7) = 0.294 * sp(5)
        ' sp(5) is overwritten last, after sp(6) and sp(7) have read its original value; the
        ' factors 0.294, 0.274 and 0.432 sum to 1, so the total stays 1. For mj 0.7 elements 5, 6
        ' and 7 become about 0.0109, 0.0069 and 0.0074.
        sp(6) = 0.274 * sp(5)
        sp(5) = 0.432 * sp(5)

        'The next 8 lines convert the hydrocarbon mole fractions into mole fractions of the gas
        'taking account of the fact the CO2, N2 and H2S fractions have been specified 
        'Indeed the gas composition includes CO2, N2 and H2S, and for a total 'dry gas' mole fraction of 1.0
        For i = 1 To 7
            ' Scaling by the hydrocarbon fraction makes elements 1 to 7 sum to that fraction,
            ' leaving the rest for CO2, N2 and H2S; with 5% CO2 and nothing else they sum to 0.95.
            sp(i) = sp(i) * FractionForSumOfHCs
        Next i

        ' Element 0 of the returned array stays 0.
        Return sp

    End Function

#End Region

#Region " FluidSets used here "

    ''' <summary>
    ''' Set once in the constructor to a read-only wrapper over a FluidSet whose values all start
    ''' False, so one instance can be shared.
    ''' </summary>
    Private m_AllNegativeReadOnlyBooleanFluidSet As ReadOnlyWrapperForFluidSet(Of Boolean)
    Friend ReadOnly Property AllNegativeReadOnlyBooleanFluidSet As ReadOnlyWrapperForFluidSet(Of Boolean)
        Get
            Return m_AllNegativeReadOnlyBooleanFluidSet
        End Get
    End Property

    Private m_FluidSetIndicesUsedForPowerConsumption As New List(Of Int32)
    ''' <summary>
    ''' AsReadOnly gives a read-only view over the private list, so callers see the indices the
    ''' constructor added but cannot change them.
    ''' </summary>
    Friend ReadOnly Property FluidSetIndicesUsedForPowerConsumption As ReadOnlyCollection(Of Integer)
        Get
            Return m_FluidSetIndicesUsedForPowerConsumption.AsReadOnly
        End Get
    End Property

#End Region

#Region " New "
    Public Sub New()
        Try
            ' A FluidSet created with False and wrapped read-only serves as the shared all-False
            ' set.
            Dim BooleanFluidSet As New FluidSet(Of Boolean)(False)
            m_AllNegativeReadOnlyBooleanFluidSet = New ReadOnlyWrapperForFluidSet(Of Boolean)(BooleanFluidSet)

            ' One example instance of every concrete type deriving from Entity in this assembly is
            ' created by reflection, using each type's parameterless constructor; a type without
            ' one makes CreateInstance throw, which ends start-up through the Catch below.
            For Each t As Type In System.Reflection.Assembly.GetExecutingAssembly.GetTypes
                If GetType(Entity).IsAssignableFrom(t) And t.IsAbstract = False Then
                    m_EntityExampleInstances.Add(DirectCast(Activator.CreateInstance(t), Entity))
                End If
            Next

            ' Index 3 is left out of the indices used for power consumption.
            With m_FluidSetIndicesUsedForPowerConsumption
                .Add(0)
                .Add(1)
                .Add(2)
                .Add(4)
                .Add(5)
                .Add(6)
            End With

            ' Publishes this instance as FutureApp before the security check, because the licence
            ' code below calls FutureApp.FutureDatabaseFromAddress and FutureApp.NameToID.
            FutureApp = Me
            ' Names the thread that constructs the application; .NET allows a thread's Name to be
            ' set only once.
            System.Threading.Thread.CurrentThread.Name = "FuturesMainThread"

            ' Runs after GetFUTURESApp has read the settings and before date formats are set; it
            ' may close the main form when no licence is confirmed.
            Call CheckSecurity()

            ' Must run before any code reads StoredDateFormat, StoredTimeFormat or
            ' StoredDateAndTimeFormat, which hold empty strings until then.
            Call InitializeFUTUREDateAndTimeFormats()

            'delete the temporary db which functions as undo/redo history, if the last shutdown was normal 
            DeleteOldDbForUndoChangesIfLastShutdownWasNormal()

        Catch ex As Exception
            ' Any exception from the steps above is reported in a dialog and the main form is
            ' closed; steps after the failing one in the Try block are skipped.
            Dim HeaderMessage As String = "Error encountered in start up. Error message = " & ex.Message & _
                ControlChars.Cr & ControlChars.Cr & "Please contact Evvezo - tel +44 20 7946 0000 " & _
                "or email support@futures-vendor.example. "
            EvvezoTaskDialog.EvvezoMsgBox(HeaderMessage, Microsoft.VisualBasic.MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
            fMainForm.Close()
        End Try
    End Sub
#End Region

#Region "Security"
    ''' <summary>
    ''' With no licence level from settings, a GUI session asks for a PIN and closes the main form
    ''' unless the dialog reports success; without a main form no prompt is shown and the level
    ''' stays None.
    ''' </summary>
    Private Sub CheckSecurity()
        ReadLicenceLevelFromSettings()
        If LicenceLevelHeld = LicenceLevels.None Then
            If fMainForm IsNot Nothing Then
                Dim frmEnterPIN As New EnterPinForm()
                frmEnterPIN.ShowDialog()
                If Not frmEnterPIN.SecurityOK Then
                    fMainForm.Close()
                End If
                frmEnterPIN.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Before the PIN is evaluated the stored TChartPreferencesRef value is checked, and after
    ''' evaluation it is rewritten and the settings saved.
    ''' </summary>
    Friend Function GetLicenceLevelFromPIN(ByVal PIN As Double, Optional ByVal DatabaseForId As FUTUREDatabase = Nothing) As LicenceLevels
        Dim ComputerId As Double
        Dim LicenseCategory As Integer
        Dim PreferencesRef As Double
        Dim SettingsAreIrregular As Boolean
        Dim ExpiryDate As Double
        Dim Level As LicenceLevels = LicenceLevels.None

        PreferencesRef = MyFutureUserSettings.TChartPreferencesRef
        ' The value DateFromTCetc derives is treated as an OLE Automation date; it counts as
        ' irregular if negative, above 55000, or more than two days after today.
        Dim DateFromPreferences As Double = FutureUtilities.Encryption.DateFromTCetc(PreferencesRef)
        If DateFromPreferences < 0 Then
            SettingsAreIrregular = True
        ElseIf DateFromPreferences > 55000 Then
            SettingsAreIrregular = True
        ElseIf Date.FromOADate(FutureUtilities.Encryption.DateFromTCetc(PreferencesRef)) > Date.FromOADate(Today.ToOADate + 2) Then
            SettingsAreIrregular = True
        End If

        If SettingsAreIrregular Then
            EvvezoTaskDialog.EvvezoMsgBox("Fatal error when accessing TChart. FUTURES will close. Please contact Evvezo on +44 20 7946 0000", MsgBoxStyle.Critical, "Evvezo FUTURES")
            ' After the dialog a FUTUREException is thrown, so no level is returned and the stored
            ' reference is not rewritten.
            Throw New FUTUREException("Fatal error accessing TChart, possibly following irregular changes to user settings")
        End If

        ' The PIN is matched against an id for this machine from NameToID of the computer name,
        ' or, when a licence database is supplied, against that database's DbOrServerId.
        If DatabaseForId Is Nothing Then
            ComputerId = FutureApp.NameToID(My.Computer.Name)
        Else
            ComputerId = DatabaseForId.DbOrServerId
        End If
        LicenseCategory = FutureUtilities.Encryption.CalculatedLicenseCategory(ComputerId, PIN)

        Select Case LicenseCategory
            ' Categories 60 to 100 give Enterprise until a fixed base date plus one quarter-year
            ' (365.25 / 4 days) per category unit; category 80 adds 80 quarters, 7305 days. Once
            ' that date is reached the level stays None.
            Case 60 To 100
                ExpiryDate = New Date(633032064000000000L).ToOADate + LicenseCategory * 365.25 / 4
                If Today < Date.FromOADate(ExpiryDate) Then
                    Level = LicenceLevels.Enterprise
                End If
            ' Categories 101 and 200 give Enterprise and Professional with no expiry check.
            Case 101
                Level = LicenceLevels.Enterprise
            Case 160 To 199
                ' Categories 160 to 199 give Professional, counting quarters from the category
                ' minus 100: 180 adds 80 quarters. Any other category leaves the level at None.
                ExpiryDate = New Date(633032064000000000L).ToOADate + (LicenseCategory - 100) * 365.25 / 4
                If Today < Date.FromOADate(ExpiryDate) Then
                    Level = LicenceLevels.Professional
                End If
            Case 200
                Level = LicenceLevels.Professional
        End Select

        ' Every evaluation that completes, whatever level it yields, rewrites the reference from
        ' today's OLE date and saves the settings.
        MyFutureUserSettings.TChartPreferencesRef = -1364900.0 - 1.3 * Today.ToOADate
        MyFutureUserSettings.Save()
        Return Level
    End Function

    ''' <summary>
    ''' Sets m_LicenceLevelHeld: the community flag skips the PIN entirely, otherwise the code comes
    ''' from the licence database named in settings or from the stored authorisation code and is
    ''' evaluated by GetLicenceLevelFromPIN.
    ''' </summary>
    Friend Sub ReadLicenceLevelFromSettings()
        Dim LicenseCode As Double
        Dim LicenseDb As FUTUREDatabase = Nothing
        Dim Level As LicenceLevels = LicenceLevels.None
        If MyFutureUserSettings.IsUsingCommunityLicence Then
            Level = LicenceLevels.Community
        Else
            If MyFutureUserSettings.AuthorisationFromDatabase Then
                Try
                    ' If opening the database throws, the error is shown and LicenseDb is cleared,
                    ' so the code keeps its default value and the computer name supplies the id.
                    LicenseDb = FutureApp.FutureDatabaseFromAddress(MyFutureUserSettings.DatabaseForLicenseAuthorisation)
                Catch ex As Exception
                    EvvezoTaskDialog.EvvezoMsgBox("Error encountered when trying to log on to database with license authorisation code. Error message = " & ex.Message & _
                        ControlChars.Cr & ControlChars.Cr & "If this problem persists, you will need to use another database or license authoristion per machine", MsgBoxStyle.Critical, "Evvezo FUTURES")
                    LicenseDb = Nothing
                End Try
                ' FutureDatabaseFromAddress also returns Nothing for a missing file or a failed
                ' connection, with the same effect.
                If LicenseDb IsNot Nothing Then
                    LicenseCode = LicenseDb.LicenseCode
                End If
            Else
                LicenseCode = MyFutureUserSettings.AuthorisationCode
            End If
            Level = GetLicenceLevelFromPIN(LicenseCode, LicenseDb)
        End If
        m_LicenceLevelHeld = Level
    End Sub

    Private m_LicenseIsValid As TriState = TriState.UseDefault
    ''' <summary>
    ''' Members after None take 1, 2 and 3 in declaration order.
    ''' </summary>
    Public Enum LicenceLevels
        None = 0
        Community
        Professional
        Enterprise
    End Enum

    ''' <summary>
    ''' Starts at None and is set by ReadLicenceLevelFromSettings; being Friend, other code in the
    ''' assembly can also assign it.
    ''' </summary>
    Friend m_LicenceLevelHeld As LicenceLevels = LicenceLevels.None
    Public ReadOnly Property LicenceLevelHeld As LicenceLevels
        Get
            Return m_LicenceLevelHeld
        End Get
    End Property

    ''' <summary>
    ''' Returns True for any non-Nothing run unless the level is Community, which caps each of
    ''' wells, changes, curbs, non-well nodes, projects and reservoirs at 25.
    ''' </summary>
    Friend Function IsLicenseValidToOpenDatabaseRun(ByVal dbRunToOpen As DatabaseRun) As Boolean
        If dbRunToOpen Is Nothing Then Return False

        If LicenceLevelHeld = LicenceLevels.Community Then
            Dim MaxNumbers As Integer = 25
            With dbRunToOpen
                ' Wells are subtracted from the node count: 20 wells among 50 nodes leaves 30
                ' other nodes, which exceeds 25 and blocks opening even though the wells alone are
                ' under the cap.
                If .NumberOfWells > MaxNumbers OrElse
                    .NumberOfChanges > MaxNumbers OrElse
                    .NumberOfCurbs > MaxNumbers OrElse
                    (.NumberOfNodes - .NumberOfWells) > MaxNumbers OrElse
                    .NumberOfProjects > MaxNumbers OrElse
                    .NumberOfReservoirs > MaxNumbers Then

                    EvvezoTaskDialog.EvvezoMessageBox.Show("With a FUTURES 'Community' Licence, it is not possible to open Models with more than " & MaxNumbers.ToString & " Wells or Nodes or Reservoirs, Projects etc." & _
                                                        " Please contact Evvezo - tel +44 20 7946 0000" & _
                                                        " or email support@futures-vendor.example. ",
                                                        "Model size exceeds licence restrictions",
                                                        MessageBoxButtons.OK,
                                                        MessageBoxIcon.Exclamation)
                    Return False
                End If
            End With
        End If
        Return True
    End Function

    Public ReadOnly Property UseGUI As Boolean
        Get
            ' True only when a main form exists; CheckSecurity uses the same test to decide
            ' whether to prompt for a PIN.
            Return (fMainForm IsNot Nothing)
        End Get
    End Property

#Region "EntityExampleInstances"


    ''' <summary>
    ''' Filled once by the constructor with one instance per concrete Entity type.
    ''' </summary>
    Private m_EntityExampleInstances As New List(Of Entity)
    Friend ReadOnly Property EntityExampleInstances As List(Of Entity)
        Get
            Return m_EntityExampleInstances
        End Get
    End Property

    ''' <summary>
    ''' Exact type match: asking for a base type does not return an instance of a derived type.
    ''' Returns Nothing when no example of that type was created.
    ''' </summary>
    Friend Function GetExampleInstance(ForEntityType As Type) As Entity
        For Each e In EntityExampleInstances
            If e.GetType Is ForEntityType Then
                Return e
            End If
        Next
        Return Nothing 'if not found
    End Function

#End Region

    ''' <summary>
    ''' Separate lock objects so that creating the undo database and the new-runs database do not
    ''' wait on each other.
    ''' </summary>
    Private m_LockObjectForCreationOfNewUndoDatabase As New Object
    Private m_LockObjectForCreationOfNewRunDatabase As New Object

    Public WriteFullDebugInfo As Boolean = False

    Public DisableBatchWritingToAllDatabases As Boolean = False
    Public AllowOpeningOfPossiblyDamagedModels As Boolean = False
    Public OmitChecksWhenDeletingDbItems As Boolean = False

    ''' <summary>
    ''' Empty until InitializeFUTUREDateAndTimeFormats runs from the constructor.
    ''' </summary>
    Private m_StoredDateFormat As String = String.Empty
    Private m_StoredTimeFormat As String = String.Empty
    Private m_StoredDateAndTimeFormat As String = String.Empty

    Public AutoScaleDeclineChartsOnChangeOfWell As Boolean = True
    Public SwapDeclineCurvesWithScenarioChange As Boolean = True

    Friend Sub DisposeOfAllFutureDatabasesInUse()
        ' Only databases of type ftMicrosoftSQLServer or ftOracle are disposed; the index loop
        ' from the end tolerates entries being removed while it runs.
        For i As Integer = FutureDatabasesInUse.Count - 1 To 0 Step -1
            Dim Db As FUTUREDatabase = FutureDatabasesInUse(i)
            If Db.DatabaseType = DatabaseType.ftMicrosoftSQLServer Or Db.DatabaseType = DatabaseType.ftOracle Then
                Db.Dispose()
            End If
        Next
    End Sub

    Public Sub ShutDown()
        ' ToList takes a snapshot, so the loop is unaffected if Delete removes the model from
        ' Models.
        For Each M In Models.ToList
            M.Delete()
        Next
        ' Databases are disposed only after every model has been deleted.
        DisposeOfAllFutureDatabasesInUse()
    End Sub

    Friend Shared Function IsOnCitrix() As Boolean
        ' Reads the SessionName environment variable and compares its first three characters,
        ' upper-cased, with "ICA"; a missing variable gives False.
        Dim SessionName As String = Environment.GetEnvironmentVariable("SessionName")
        If SessionName IsNot Nothing AndAlso SessionName.ToUpper.Substring(0, 3) = "ICA" Then
            Return True
        Else
            Return False
        End If
    End Function

    Friend Shared Sub PromptForUninstallAtEndOfCitrixSession()
        ' Looks up this product's uninstall command in the registry; an empty result means none
        ' was found, and then nothing is shown or started.
        Dim UninstallString As String = GetUninstallString(GetPublicKeyToken())
        If UninstallString.Length > 0 Then
            ' The first 12 characters are taken as the program and everything after the 13th as
            ' its arguments; the character at index 12, the separator, is dropped.
            Dim UninstallCommand As String = UninstallString.Substring(0, 12)
            Dim UninstallArguments As String = UninstallString.Substring(13)
            EvvezoTaskDialog.EvvezoMsgBox("You have run FUTURES in a Citrix environment. To prevent Citrix from being cluttered by individual FUTURES installation files, you will be requested to 'OK' the removal of your individual FUTURES installation files. This will not cause the loss of any data and you will still be able to re-run FUTURES in Citrix whenever you need to. " & _
                ControlChars.Lf & ControlChars.Lf & "Please 'OK' the 'FUTURE maintenance - Remove' dialog that will now be shown.", MsgBoxStyle.ApplicationModal, "Requesting user to 'OK' removal of individual FUTURES installation files")
            ' The dialog above is modal, so the uninstall process starts only after the user
            ' dismisses it.
            Process.Start(UninstallCommand, UninstallArguments)
        End If
    End Sub

    Public Shared Function GetPublicKeyToken() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Scans each subkey of the current user's Uninstall registry key for one whose DisplayName
    ''' equals this application's product name and whose UninstallString contains the given token.
    ''' </summary>
    Public Shared Function GetUninstallString(ByVal PublicKeyToken As String) As String
        Dim UninstallString As String = Nothing
        Dim UninstallKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall")
        Dim SubKeyNames As String() = UninstallKey.GetSubKeyNames()
        Dim DisplayName, ProductName As String
        Dim Found As Boolean = False
        ProductName = My.Application.Info.ProductName
        For Each SubKeyName As String In SubKeyNames
            Dim SubKey As RegistryKey = UninstallKey.OpenSubKey(SubKeyName)
            UninstallString = SubKey.GetValue("UninstallString", String.Empty).ToString
            DisplayName = SubKey.GetValue("DisplayName", String.Empty).ToString
            ' Each subkey is closed after its two values are read, before the match test.
            SubKey.Close()
            ' Found is needed because UninstallString keeps the last subkey's value after the loop
            ' even when nothing matched.
            If UninstallString.Contains(PublicKeyToken) AndAlso DisplayName = ProductName Then
                Found = True
                Exit For
            End If
        Next
        UninstallKey.Close()
        If Found Then
            Return UninstallString
        Else
            Return String.Empty
        End If
    End Function

    Public ReadOnly Property IsSystemDateFormatUsed As Boolean
        Get
            Return m_IsSystemDateFormatUsed
        End Get
    End Property
    ''' <summary>
    ''' Starts True and is updated by InitializeFUTUREDateAndTimeFormats: True when the culture's
    ''' short patterns are in use, False for user-chosen formats.
    ''' </summary>
    Private m_IsSystemDateFormatUsed As Boolean = True

    ''' <summary>
    ''' called on start
    ''' sets stored formats user has selected, or if no formats stored, then selects system date/time formats
    ''' </summary>
    Public Sub InitializeFUTUREDateAndTimeFormats()
        Dim DateFormat As String
        Dim TimeFormat As String

        'if user has not selected any date/time format, then use the system default
        If String.IsNullOrWhiteSpace(MyFutureUserSettings.MyDateFormat) Then
            ' Without a user date format, the current culture's short date and time patterns are
            ' used together.
            Dim Info As Globalization.DateTimeFormatInfo = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
            DateFormat = Info.ShortDatePattern
            TimeFormat = Info.ShortTimePattern

            m_IsSystemDateFormatUsed = True 'reset, as we have no yet managed to deal with e.g. dates like 2030/09/13
        Else
            DateFormat = MyFutureUserSettings.MyDateFormat
            TimeFormat = MyFutureUserSettings.MyTimeFormat
            m_IsSystemDateFormatUsed = False
        End If

        'Always ensure >=4 y's
        If Not DateFormat.Contains("yyyy") Then
            ' Two-digit years are widened: "dd/MM/yy" becomes "dd/MM/yyyy". A pattern that already
            ' has "yyyy" is left as is.
            DateFormat = DateFormat.Replace("yy", "yyyy")
        End If

        m_StoredDateFormat = DateFormat
        m_StoredTimeFormat = TimeFormat
        ' The combined format is the date pattern, one space, then the time pattern, for example
        ' "dd/MM/yyyy HH:mm".
        m_StoredDateAndTimeFormat = DateFormat & " " & TimeFormat
    End Sub

    Public ReadOnly Property StoredTimeFormat As String
        Get
            Return m_StoredTimeFormat
        End Get
    End Property

    Public ReadOnly Property StoredDateFormat As String
        Get
            Return m_StoredDateFormat
        End Get
    End Property

    Public ReadOnly Property StoredDateAndTimeFormat As String
        Get
            Return m_StoredDateAndTimeFormat
        End Get
    End Property

    ''' <summary>
    ''' Reads the user settings before constructing, because the constructor reads
    ''' MyFutureUserSettings for the licence check, the date formats and the SafeStart test.
    ''' </summary>
    Public Shared Function GetFUTURESApp(usersettingsFile As String) As FUTUREApplication
        ReadUserSettings(usersettingsFile)
        Dim f As New FUTUREApplication
        Return f
    End Function

    Private Shared Sub ReadUserSettings(userSettingsFullPath As String)
        ' Replaces the shared settings object with one read from the given file.
        MyFutureUserSettings = FuturesUserSettings.ReadFromFile(userSettingsFullPath)
    End Sub

    Public Shared Function GetAssemblyPath() As String
        ' Full path of the assembly file containing this code, including the file name.
        Dim path As String = Assembly.GetExecutingAssembly().Location
        Return path

    End Function

#End Region

End Class

#Region "MDI Window List"

    ''' <summary>
    ''' Each member carries a Description attribute with display text; the values are fixed
    ''' explicitly at 0 to 3, so they do not shift if members are reordered.
    ''' </summary>
    Public Enum ParameterSpecification As Integer
        <Description("User specified")> UserSpecified = 0
        <Description("Honor last prior historical")> HonorLastPriorHistorical = 1
        <Description("Honor last prior well-test")> HonorLastPriorWellTest = 2
        <Description("Fitted to historic data")> FittedToHistoricData = 3
    End Enum
#End Region
