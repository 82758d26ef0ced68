''' <summary>
''' Writes the compressed profile arrays of a Model's forecasts (or of one forecast) also as rows of
''' CumulativesandPressures, one per date as an uncompressed forecast writes them, so external SQL
''' queries can read them. Entities that already have rows there are skipped.
''' </summary>
Public Class UncompressProfilesForm

    Private m_Run As DatabaseRun

    Public Sub New()
        InitializeComponent()
        If FutureApp.ActiveModel IsNot Nothing Then SetRun(FutureApp.ActiveModel.DatabaseRunOpenedFrom)
    End Sub

    Private Sub SetRun(ByVal Run As DatabaseRun)
        m_Run = Run
        RunTextBox.Text = If(Run Is Nothing, "", Run.LongName)
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        BrowseForModelRun(Me, AddressOf SetRun)
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            If m_Run Is Nothing Then Exit Sub
            SetMicePointers(Cursors.WaitCursor)
            Dim ProfilesWritten As Integer
            Dim Forecasts As List(Of DatabaseRun) = If(m_Run.RunType = DatabaseRun.RunTypes.Forecast, New List(Of DatabaseRun) From {m_Run}, m_Run.GetProfileRuns)
            For Each Forecast As DatabaseRun In Forecasts
                If Not Forecast.UseCompressedProfiles Then Continue For
                Dim AlreadyUncompressed As HashSet(Of String) = Forecast.GetEntitiesWithUncompressedProfiles()
                For Each NameAndProfile In Forecast.GetAllDatabaseProductionProfiles()
                    If AlreadyUncompressed.Contains(NameAndProfile.Key) Then Continue For
                    NameAndProfile.Value.WriteToCumulativesAndPressuresTableWithTimestepMerging(Forecast.Database, Forecast.ID, 0)
                    ProfilesWritten += 1
                Next
            Next
            EvvezoTaskDialog.EvvezoMessageBox.Show(ProfilesWritten & " profiles written uncompressed.", "Uncompress Profiles", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            SetMicePointers(Cursors.Default)
        End Try
    End Sub

End Class
