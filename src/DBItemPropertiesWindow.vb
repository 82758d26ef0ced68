''' <summary>
''' Shows the properties of a database item and lets a user with write permission rename it.
''' </summary>
Public Class DBItemPropertiesWindow

    ''' <summary>
    ''' Kept so that OK can compare the edited name with the item's own name and rename the item.
    ''' </summary>
    Private ReadOnly m_Item As DatabaseItem

    Public Sub New(ByVal Item As DatabaseItem)
        InitializeComponent()
        m_Item = Item
        Me.Text = "Properties - " & Item.Name
        NameTextBox.Text = Item.Name
        ' The read-only flag also serves as the write-permission test in OK_Button_Click.
        NameTextBox.ReadOnly = Not Item.WritePermission
        ' Each line pairs a label with its value, separated by a tab.
        Dim Lines As New List(Of String) From {
            "Type:" & vbTab & Item.DatabaseItemType,
            "Location:" & vbTab & Item.LongName,
            "Database:" & vbTab & Item.Database.Address,
            "ID:" & vbTab & Item.ID,
            "Created:" & vbTab & Item.DateCreated.ToString,
            "Modified:" & vbTab & Item.DateLastModified.ToString & " by " & Item.LastModifiedBy,
            "Size:" & vbTab & Item.GetSizeAsString_InKB(),
            "Permission:" & vbTab & If(Item.WritePermission, "Read and write", If(Item.ReadPermission, "Read only", "None"))}
        ' Runs also show their period, and who froze or locked them when they are frozen or
        ' locked.
        Dim Run As DatabaseRun = TryCast(Item, DatabaseRun)
        If Run IsNot Nothing Then
            Lines.Add("Period:" & vbTab & Run.StartDate.ToShortDateString & " - " & Run.EndDate.ToShortDateString)
            If Run.Frozen Then Lines.Add("Frozen:" & vbTab & "by " & Run.ApprovedAndFrozenBy & " " & Run.DescriptionOfApproval)
            If Run.Locked Then Lines.Add("Locked:" & vbTab & "by " & Run.NameOfUserLockingRun & " since " & Run.DateTimeRunLocked.ToString)
        End If
        PropertiesTextBox.Lines = Lines.ToArray
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            ' The text is trimmed before it is compared, so a name changed only by surrounding
            ' spaces is not renamed.
            If Not NameTextBox.ReadOnly AndAlso Trim(NameTextBox.Text) <> m_Item.Name Then
                m_Item.Rename(NameTextBox.Text, True)
            End If
            ' This runs only after a rename succeeds; when Rename throws, the error is shown and
            ' the dialog stays open.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
