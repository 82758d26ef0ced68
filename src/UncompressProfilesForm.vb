''' <summary>
''' Writes the compressed profile arrays of a Model's forecasts (or of one forecast) also as rows of
''' CumulativesandPressures, one per date, so external SQL queries can read them. Entities that
''' already have rows there are skipped.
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
                Dim Insert As New SqlInsertStringForProductionProfile(Forecast.Database)
                For Each NameAndProfile In Forecast.GetAllDatabaseProductionProfiles()
                    If AlreadyUncompressed.Contains(NameAndProfile.Key) Then Continue For
                    Dim Table As DataTable = NameAndProfile.Value.CreateDataTableForProfiles()
                    For Each Row As DataRow In Table.Rows
                        Insert.ChangeValue("Run", Forecast.ID)
                        Insert.ChangeValue("Name", NameAndProfile.Key)
                        Insert.ChangeValue("DatePoint", Row("Date"))
                        ' Table columns "OilCumulative", "TotalGasPerCalendarDay" ... become the
                        ' table's "Oil", "GasPerCalendarDay" ...
                        For Each Column As DataColumn In Table.Columns
                            Dim FieldName As String = Column.ColumnName.Replace("TotalGas", "Gas")
                            If FieldName.EndsWith("Cumulative") Then FieldName = FieldName.Substring(0, FieldName.Length - "Cumulative".Length)
                            If Insert.Fields.Contains(FieldName) Then Insert.ChangeValue(FieldName, Row(Column))
                        Next
                        Insert.SubmitCurrentValuesToGroup()
                    Next
                    ProfilesWritten += 1
                Next
                Insert.SubmitGroup()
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
