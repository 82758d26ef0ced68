' Edits the list of Windows user IDs and their permission flags stored in a FUTURES database's
' UserWindowsIDs table. Choosing a database path, either by default on load, by browsing or by
' typing, opens the database into m_FutureDB and loads its users into the grid. Adding and
' deleting rows only changes the grid. On OK, provided the current user is an administrator on
' that database, the table is emptied and rewritten row by row from the grid.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmUsersAndAdmins
    Inherits FutureBaseModalForm
    ''' <summary>
    ''' Set whenever the path box names an existing file, and Nothing otherwise, so okButton_Click
    ''' refuses to save when the path is not a file.
    ''' </summary>
    Private m_FutureDB As FUTUREDatabase

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
    End Sub
    Private Sub deleteUserButton_Click(eventSender As Object, eventArgs As EventArgs) Handles deleteUserButton.Click
        Try

            ' Only the grid row goes; the database keeps the user until OK rewrites the whole
            ' table.
            dgvUsers.DeleteCurrentRow()

        Catch Ex As Exception

            ErrorsFromGUI(True, Ex, "", Nothing)

        End Try
    End Sub

    Private Sub newUserButton_Click(eventSender As Object, eventArgs As EventArgs) Handles newUserButton.Click
        Try
            Dim sUser As String
            Dim iRow As Integer

            sUser = InputBox("Windows' ID of new user (NB - User IDs are recorded automatically whenever a user accesses a FUTURES database).", "Evvezo FUTURES - Adding to list of users")
            sUser = Trim(sUser)

            ' A blank entry or a cancelled InputBox gives an empty string after Trim, so no row is
            ' added. The permission cells of a new row are left unset until ticked.
            If sUser <> "" Then
                iRow = dgvUsers.Rows.Add()
                dgvUsers("clmUserName", iRow).Value = sUser
            End If

        Catch Ex As Exception

            ErrorsFromGUI(True, Ex, "", Nothing)

        End Try
    End Sub
    Private Sub okButton_Click(eventSender As Object, eventArgs As EventArgs) Handles okButton.Click
        Dim i As Integer
        Try

            If m_FutureDB Is Nothing Then

                EvvezoMsgBox("Unable to find database '" & dbBox.Text & "'", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                Return

            End If

            SetMicePointers(Cursors.WaitCursor)

            ' Checked before the DELETE below, so a non-administrator leaves the existing table
            ' untouched.
            If Not m_FutureDB.Administrator Then
                EvvezoMsgBox("You do not have application administrator privileges on the database '" & dbBox.Text & "'. The changes requested will not be implemented.", MsgBoxStyle.Critical, "Evvezo FUTURES")

                SetMicePointers(Cursors.Default)

                Exit Sub
            End If

            ' Delete current table
            m_FutureDB.Execute("DELETE FROM UserWindowsIDs", True)

            ' Repopulate it from the data in the form
            For i = 0 To dgvUsers.RowCount - 1
                ' Each grid row becomes its own insertion, committed at once, so the rows are
                ' written one at a time after the table was emptied.
                With New SqlInsertion(m_FutureDB) With {
                    .TableName = "UserWindowsIDs"
                }
                ' (over)write the properties of the empty record
                .AddField("FutureUser", dgvUsers("clmUserName", i).Value, FutureDataType.ftString)
                .AddField("Administrator", dgvUsers("clmAdministrator", i).Value, FutureDataType.ftBoolean)
                .AddField("Approver", dgvUsers("clmApprover", i).Value, FutureDataType.ftBoolean)
                .AddField("Endorser", dgvUsers("clmEndorser", i).Value, FutureDataType.ftBoolean)
                .AddField("SubmitWells", dgvUsers("clmSubmitWells", i).Value, FutureDataType.ftBoolean)
                .AddField("SubmitNodes", dgvUsers("clmSubmitNodes", i).Value, FutureDataType.ftBoolean)
                .AddField("SubmitModifications", dgvUsers("clmSubmitMods", i).Value, FutureDataType.ftBoolean)
                .AddField("Calculate", dgvUsers("clmCalculate", i).Value, FutureDataType.ftBoolean)
                ' commit the record
                .SubmitSingleRecordImmediately()
                End With
            Next

            ' Update FutureDB's record of current admin status
            m_FutureDB.UpdateAdminStatus()

            Me.Close()

            SetMicePointers(Cursors.Default)

        Catch Ex As Exception
            ErrorsFromGUI(True, Ex, "", Nothing)
        End Try

    End Sub
    Private Sub browse1_Click(eventSender As Object, eventArgs As EventArgs) Handles browse1.Click
        Dim OFD As FutureOpenFileDialog
        Try

            OFD = New FutureOpenFileDialog

            SetMicePointers(Cursors.WaitCursor)

            With OFD.OFD
                ' Cleared first so that a cancelled dialog leaves FileName empty, which the length
                ' test below treats as "no choice".
                .FileName = ""
                .Title = "Specify database"
                .ShowDialog(fMainForm)
                If Len(.FileName) = 0 Then
                    SetMicePointers(Cursors.Default)
                    Exit Sub
                End If
                ' Setting the text raises DBBox_TextChanged, which opens the chosen database and
                ' reloads the grid.
                dbBox.Text = .FileName
            End With

            OFD = Nothing

            SetMicePointers(Cursors.Default)

        Catch Ex As Exception

            ErrorsFromGUI(True, Ex, "", Nothing)

        End Try
    End Sub

    Private Sub cancelButton_Renamed_Click(eventSender As Object, eventArgs As EventArgs) Handles cancelButton_Renamed.Click
        Try
            Me.Close()
        Catch Ex As Exception
            ErrorsFromGUI(True, Ex, "", Nothing)
        End Try
    End Sub
    Private Sub DBBox_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles dbBox.TextChanged

        Try

            ' Fires on every keystroke as well as on programmatic changes. The database is only
            ' opened once the text names an existing file.
            If My.Computer.FileSystem.FileExists(dbBox.Text) Then

                m_FutureDB = FutureApp.FutureDatabaseFromAddress(dbBox.Text)

                FillUsersTable()
            Else
                m_FutureDB = Nothing

            End If

        Catch Ex As Exception

            ErrorsFromGUI(True, Ex, "", Nothing)

        End Try
    End Sub
    Private Sub FillUsersTable()
        Dim prevUser As String
        Dim rowIndex As Integer

        ' Emptied first so that switching databases never mixes rows from the old and new tables.
        dgvUsers.RowCount = 0

        ' Fill the table from User records
        With m_FutureDB.OpenReadOnlyRecordSet("SELECT DISTINCT * FROM  UserWindowsIDs ORDER BY FutureUser")
            ' The move is guarded so that an empty table simply skips the loop.
            If Not .EOF Then .MoveFirst()
            Do While Not .EOF
                ' The query is sorted by FutureUser, so duplicate names sit next to each other and
                ' only the first record for a name makes a row. For example, rows (ann,
                ' Administrator=True) then (ann, Administrator=False) give one grid row with
                ' Administrator ticked. DISTINCT alone would keep both, because their flags
                ' differ.
                If CStr(.Fields("FutureUser").Value) <> prevUser Then
                    rowIndex = dgvUsers.Rows.Add()
                    dgvUsers("clmUserName", rowIndex).Value = .Fields("FutureUser").Value
                    ' A null flag in the database is shown as unticked, and so it is saved back as
                    ' False on OK.
                    dgvUsers("clmAdministrator", rowIndex).Value = RemoveDBNullsFromBoolean(.Fields("Administrator").Value, False)
                    dgvUsers("clmApprover", rowIndex).Value = RemoveDBNullsFromBoolean(.Fields("Approver").Value, False)
                    dgvUsers("clmEndorser", rowIndex).Value = RemoveDBNullsFromBoolean(.Fields("Endorser").Value, False)
                    dgvUsers("clmSubmitWells", rowIndex).Value = RemoveDBNullsFromBoolean(.Fields("SubmitWells").Value, False)
                    dgvUsers("clmSubmitNodes", rowIndex).Value = RemoveDBNullsFromBoolean(.Fields("SubmitNodes").Value, False)
                    dgvUsers("clmSubmitMods", rowIndex).Value = RemoveDBNullsFromBoolean(.Fields("SubmitModifications").Value, False)
                    dgvUsers("clmCalculate", rowIndex).Value = RemoveDBNullsFromBoolean(.Fields("Calculate").Value, False)
                    prevUser = .Fields("FutureUser").Value
                End If
                .MoveNext()
            Loop
            .Close()
        End With
    End Sub

    Private Sub frmUsersAndAdmins_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        Try

            ' With no active model the path box stays empty and the grid is left unfilled.
            ' Otherwise the assignment below triggers the same load as typing a path.
            If Not FutureApp.ActiveModel Is Nothing Then
                ' Default to current database
                dbBox.Text = FutureApp.ActiveModel.Database.Address

            End If

        Catch Ex As Exception

            ErrorsFromGUI(True, Ex, "", Nothing)

        End Try
    End Sub

End Class
