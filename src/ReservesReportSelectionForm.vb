''' <summary>
''' Reserves summary for chosen entities: picks a Model run (the active Model's by default), the
''' fluid and the entities, and opens the report in the reports dock. With a base Model run also
''' picked, the report is the difference of the two (Model run less base).
''' </summary>
Public Class ReservesReportSelectionForm

    Private m_Run As DatabaseRun
    Private m_BaseRun As DatabaseRun

    Public Sub New()
        InitializeComponent()
        If FutureApp.ActiveModel IsNot Nothing Then SetRun(FutureApp.ActiveModel.DatabaseRunOpenedFrom)
    End Sub

    Private Sub SetRun(ByVal Run As DatabaseRun)
        m_Run = Run
        RunTextBox.Text = If(Run Is Nothing, "", Run.LongName)
        EntitiesSelection.FillTable(Run)
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        BrowseForModelRun(Me, AddressOf SetRun)
    End Sub

    Private Sub SetBaseRun(ByVal Run As DatabaseRun)
        m_BaseRun = Run
        BaseRunTextBox.Text = If(Run Is Nothing, "", Run.LongName)
    End Sub

    Private Sub BaseButton_Click(sender As Object, e As EventArgs) Handles BaseButton.Click
        BrowseForModelRun(Me, AddressOf SetBaseRun)
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            If m_Run Is Nothing Then Exit Sub
            SetMicePointers(Cursors.WaitCursor)
            Dim Fluid As ReportViewer.DisplayFluids = If(OilRadioButton.Checked, ReportViewer.DisplayFluids.Oil, If(GasRadioButton.Checked, ReportViewer.DisplayFluids.Gas, ReportViewer.DisplayFluids.Both))
            Dim Viewer As New ReportViewer(m_Run, Fluid, If(m_BaseRun Is Nothing, ReportViewer.ReportTypes.ReservesForSelection, ReportViewer.ReportTypes.ReservesDifference))
            Viewer.BaseRun = m_BaseRun
            Viewer.EntityAndTypeNames = EntitiesSelection.GetChosenEntityAndTypeNames
            If Viewer.IsDataPresent Then
                Viewer.UpdateDisplayedReport()
                Viewer.ShowOnMainForm(fMainForm.ReportsDockPage)
            End If
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            SetMicePointers(Cursors.Default)
        End Try
    End Sub

End Class
