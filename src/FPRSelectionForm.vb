''' <summary>
''' Flow-pressure chart for chosen entities: picks a Model run (the active Model's by default) and
''' the entities with flow-pressure relations, and opens their curves in the charts dock.
''' </summary>
Public Class FPRSelectionForm

    Private m_Run As DatabaseRun

    Public Sub New()
        InitializeComponent()
        If FutureApp.ActiveModel IsNot Nothing Then SetRun(FutureApp.ActiveModel.DatabaseRunOpenedFrom)
    End Sub

    Private Sub SetRun(ByVal Run As DatabaseRun)
        m_Run = Run
        RunTextBox.Text = If(Run Is Nothing, "", Run.LongName)
        ' Only entities with flow-pressure relations are offered for this run.
        EntitiesSelection.FillTable(Run, Nothing, EvvezoFilteredSelectionEntities.ListTypes.EntitiesWithFlowPressure)
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        BrowseForModelRun(Me, AddressOf SetRun)
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            If m_Run Is Nothing Then Exit Sub
            SetMicePointers(Cursors.WaitCursor)
            Dim Chart As New frmFutureFPRChart()
            ' The chart's units follow the run's unit labels.
            Chart.IsMetricUnits = m_Run.UnitLabels.IsMetric
            Dim FoundProfileToPlot As Boolean = False
            For Each EntityName As String In EntitiesSelection.GetChosenEntityAndTypeNames.Keys
                ' Or, not OrElse, is used, so curves are added for every chosen entity even after
                ' one has succeeded.
                FoundProfileToPlot = FoundProfileToPlot Or Chart.AddFlowPressureCurvesForOneEntityAtFirstDate(m_Run, EntityName, False)
            Next
            ' If no entity gave a curve, the unused chart is disposed and the dialog stays open.
            If Not FoundProfileToPlot Then
                Chart.Dispose()
                EvvezoTaskDialog.EvvezoMessageBox.Show("No flow-pressure data found.", "View FPR chart", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' The chart is shown only after at least one curve was found.
            Chart.ShowOnMainForm(fMainForm.ChartsDockPage)
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            SetMicePointers(Cursors.Default)
        End Try
    End Sub

End Class
