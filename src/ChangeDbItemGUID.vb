''' <summary>
''' Gives a spectre a new GUID (DatabaseRun.ChangeGuid), for a spectre stored with a wrong ID. The
''' spectre is named by its long name or its present GUID.
''' </summary>
Public Class ChangeDbItemGUID

    Public Sub New()
        InitializeComponent()
        ' The items are FUTUREDatabase objects, listed by their Address.
        DatabaseComboBox.DisplayMember = "Address"
        For Each Db As FUTUREDatabase In FutureApp.FutureDatabasesInUse.ToList
            DatabaseComboBox.Items.Add(Db)
        Next
        ' When an explorer is active, its database is preselected and, if the selected item is a
        ' spectre, its long name fills the text box.
        Dim ActiveExplorer As Explorer = fMainForm.GetActiveDBExplorer()
        If ActiveExplorer IsNot Nothing Then
            DatabaseComboBox.SelectedItem = ActiveExplorer.Database
            If TypeOf ActiveExplorer.SelectedDBItem Is DatabaseRun Then SpectreTextBox.Text = ActiveExplorer.SelectedDBItem.LongName
        End If
        ' Falls back to the first database when the active explorer's database is not in the list
        ' or there is no explorer.
        If DatabaseComboBox.SelectedIndex < 0 AndAlso DatabaseComboBox.Items.Count > 0 Then DatabaseComboBox.SelectedIndex = 0
        ' A fresh GUID is offered; the user may replace it before pressing OK.
        NewGuidTextBox.Text = Guid.NewGuid.ToString
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            Dim Db As FUTUREDatabase = TryCast(DatabaseComboBox.SelectedItem, FUTUREDatabase)
            If Db Is Nothing Then Exit Sub
            ' The trimmed text is first looked up as an ID and, only when that finds nothing, as a
            ' long name.
            Dim Spectre As DatabaseRun = If(Db.DatabaseRunFromId(Trim(SpectreTextBox.Text)), Db.DatabaseRunFromLongName(Trim(SpectreTextBox.Text)))
            If Spectre Is Nothing Then Throw New ApplicationException("No spectre '" & SpectreTextBox.Text & "' found in " & Db.Address)
            ' The old ID is kept for the message, since ChangeGuid replaces Spectre.ID.
            Dim OldGuid As String = Spectre.ID
            Spectre.ChangeGuid(Trim(NewGuidTextBox.Text))
            ' The parent folder is asked to refresh its contents so its listing shows the new ID.
            Spectre.ParentFolder.RequireRefreshOfContents()
            EvvezoTaskDialog.EvvezoMessageBox.Show("The GUID of '" & Spectre.LongName & "' has been changed from " & OldGuid & " to " & Spectre.ID & ".", "Change GUID", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
