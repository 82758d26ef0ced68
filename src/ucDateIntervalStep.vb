''' <summary>
''' Edits a set of time-step specifications as a table: each row is an interval from its start
''' date to its end date, stepped by a primary step length in days, months or years, each primary
''' step split into substeps. A row starts where the previous row ends, so only the first start
''' date can be typed (when its cell is made editable). ActualSetOfTimespecification builds the
''' set from the rows.
''' </summary>
Public Class ucDateIntervalStep

    Private Const StartDateColumnIndex As Integer = 0
    Private Const EndDateColumnIndex As Integer = 1
    Private Const StepLengthColumnIndex As Integer = 2
    Private Const StepUnitColumnIndex As Integer = 3
    Private Const SubstepsColumnIndex As Integer = 4

    Private m_Updating As Boolean

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' One interval to start with: fifteen years of monthly steps from the first of this month.
        Dim firstOfMonth As New Date(Today.Year, Today.Month, 1)
        AddIntervalRow(firstOfMonth, DateAdd(DateInterval.Year, 15, firstOfMonth), 1, DateInterval.Month, 1)
    End Sub

#Region "Rows"

    Private Shared Function UnitName(ByVal unit As DateInterval) As String
        Select Case unit
            Case DateInterval.Day : Return "Day"
            Case DateInterval.Year : Return "Year"
            Case Else : Return "Month"
        End Select
    End Function

    Private Shared Function UnitFromName(ByVal name As Object) As DateInterval
        Select Case CStr(name)
            Case "Day" : Return DateInterval.Day
            Case "Year" : Return DateInterval.Year
            Case Else : Return DateInterval.Month
        End Select
    End Function

    Private Sub AddIntervalRow(ByVal startDate As Date, ByVal endDate As Date, ByVal stepLength As Double,
                               ByVal stepUnit As DateInterval, ByVal substeps As Integer)
        Dim rowIndex As Integer = dgvTimeStepCollection.Rows.Add(startDate, endDate, stepLength, UnitName(stepUnit), substeps)
        dgvTimeStepCollection(StartDateColumnIndex, rowIndex).ReadOnly = True
    End Sub

    ''' <summary>
    ''' Every start date after the first is the end date of the row above.
    ''' </summary>
    Private Sub ChainStartDates()
        m_Updating = True
        Try
            For i As Integer = 1 To dgvTimeStepCollection.Rows.Count - 1
                Dim row As DataGridViewRow = dgvTimeStepCollection.Rows(i)
                If row.IsNewRow Then Continue For
                row.Cells(StartDateColumnIndex).Value = dgvTimeStepCollection(EndDateColumnIndex, i - 1).Value
                row.Cells(StartDateColumnIndex).ReadOnly = True
            Next
        Finally
            m_Updating = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows the intervals of an existing set, one row per specification.
    ''' </summary>
    Public Sub PopulateFromExistingSetOfTimeSpecifications(ByVal existingSet As SetOfTimeStepsSpecifications)
        m_Updating = True
        Try
            dgvTimeStepCollection.Rows.Clear()
            Dim startDate As Date = existingSet.StartDate
            For Each spec As SetOfTimeStepsSpecifications.TimeStepsSpecification In existingSet.Specifications
                AddIntervalRow(startDate, spec.EndDate, spec.PrimaryStepLength, spec.StepLengthUnit, spec.NumberOfSubstepsPerPrimaryStep)
                startDate = spec.EndDate
            Next
        Finally
            m_Updating = False
        End Try
    End Sub

    ''' <summary>
    ''' A new set built from the rows, with the dates of all its steps worked out.
    ''' </summary>
    Public ReadOnly Property ActualSetOfTimespecification As SetOfTimeStepsSpecifications
        Get
            dgvTimeStepCollection.EndEdit()
            Dim newSet As New SetOfTimeStepsSpecifications()
            newSet.Specifications.Clear()
            For Each row As DataGridViewRow In dgvTimeStepCollection.Rows
                If row.IsNewRow Then Continue For
                If row.Index = 0 Then newSet.StartDate = CDate(row.Cells(StartDateColumnIndex).Value)
                Dim spec As New SetOfTimeStepsSpecifications.TimeStepsSpecification(newSet)
                spec.EndDate = CDate(row.Cells(EndDateColumnIndex).Value)
                spec.PrimaryStepLength = CDbl(row.Cells(StepLengthColumnIndex).Value)
                spec.StepLengthUnit = UnitFromName(row.Cells(StepUnitColumnIndex).Value)
                spec.NumberOfSubstepsPerPrimaryStep = CInt(row.Cells(SubstepsColumnIndex).Value)
                newSet.EndDate = spec.EndDate
            Next
            newSet.CreateArraysOfAllStepDates()
            Return newSet
        End Get
    End Property

#End Region

#Region "Events"

    Private Sub dgvTimeStepCollection_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTimeStepCollection.CellValueChanged
        If m_Updating OrElse e.RowIndex < 0 Then Return
        If e.ColumnIndex = EndDateColumnIndex Then ChainStartDates()
    End Sub

    ''' <summary>
    ''' A row added by the user starts at the previous end date and copies its step settings.
    ''' </summary>
    Private Sub dgvTimeStepCollection_UserAddedRow(sender As Object, e As DataGridViewRowEventArgs) Handles dgvTimeStepCollection.UserAddedRow
        Dim newIndex As Integer = e.Row.Index - 1
        If newIndex < 1 Then Return
        Dim previousRow As DataGridViewRow = dgvTimeStepCollection.Rows(newIndex - 1)
        Dim newRow As DataGridViewRow = dgvTimeStepCollection.Rows(newIndex)
        m_Updating = True
        For Each col As Integer In {StepLengthColumnIndex, StepUnitColumnIndex, SubstepsColumnIndex}
            If newRow.Cells(col).Value Is Nothing Then newRow.Cells(col).Value = previousRow.Cells(col).Value
        Next
        m_Updating = False
        ChainStartDates()
    End Sub

    Private Sub dgvTimeStepCollection_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvTimeStepCollection.DataError
        EvvezoTaskDialog.EvvezoMessageBox.Show("'" & dgvTimeStepCollection.EditingControl?.Text & "' is not a valid " &
                                               dgvTimeStepCollection.Columns(e.ColumnIndex).HeaderText.ToLower & ".",
                                               "Time Steps", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        e.Cancel = True
    End Sub

#End Region

End Class
