' Displays progress of a Model calculation. The constructor fixes the total as enabled cases times
' primary report steps, and each ReportTimeStepStarted or CalculationCaseStarted event advances
' one shared counter. About once a second the handler marshals UpdateProgress through Invoke to
' refresh the bar, the message and a remaining-time estimate. Closing the form drops the model
' reference, and Cancel asks the model to stop and then closes.
Imports System.ComponentModel

Public Class CalculationProgress
    Private m_NumberOfCases As Integer
    Private m_ReportStepsPerCase As Integer
    Private m_Cases_X_ReportSteps As Double
    Private m_CaseReportStepsStarted As Double
    Private m_TimeAtStartOfFirstReportStep As Date
    Private WithEvents m_MultiScenarioRunBeingCalculated As Model
    Public TimeRemainingAtMostRecentReportStepEvent As TimeSpan
    Private myPointerToUpdateProgressForm As PointerToCalculationProgressFormUpdateProgress
    Private timeOfLastUpdate As Date
    ''' <summary>
    ''' The first event stamps the start time used by the estimate. Updates are throttled to one per
    ''' second, and because timeOfLastUpdate starts at Date.MinValue the first event always triggers
    ''' one.
    ''' </summary>
    Private Sub ReportTimeStepStarted(sender As Object, e As FutureEventArgs) Handles m_MultiScenarioRunBeingCalculated.ReportTimeStepStarted, m_MultiScenarioRunBeingCalculated.CalculationCaseStarted
        If Me.IsDisposed Then Exit Sub
        If m_CaseReportStepsStarted < 1 Then m_TimeAtStartOfFirstReportStep = Now
        m_CaseReportStepsStarted += 1
        If myPointerToUpdateProgressForm IsNot Nothing Then
            If (Now - timeOfLastUpdate).TotalSeconds > 1 Then
                timeOfLastUpdate = Now
                Me.Invoke(myPointerToUpdateProgressForm, e.Message)
            End If
        End If
        Exit Sub
    End Sub
    Public Sub New(MsRunBeingCalculated As Model)
        m_MultiScenarioRunBeingCalculated = MsRunBeingCalculated
        With m_MultiScenarioRunBeingCalculated
            m_NumberOfCases = .NumberOfEnabledCalculationCases
            m_ReportStepsPerCase = .TimeSteps.NumberOfPrimarySteps
            m_Cases_X_ReportSteps = m_NumberOfCases * m_ReportStepsPerCase
        End With
        ' The delegate lets the handler pass UpdateProgress to Invoke; the totals above are read
        ' once here and are not reread later.
        myPointerToUpdateProgressForm = AddressOf Me.UpdateProgress
        ' This call is required by the designer.
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Public Sub UpdateProgress(ByVal message As String)
        ' called from a background thread
        If Threading.Thread.CurrentThread.Name = "FuturesMainThread" Then
            ' Example: 4 cases of 10 steps give 40; after 20 events statusVal is 0.5, and a bar
            ' from 0 to 100 shows 50.
            Dim statusVal As Double = m_CaseReportStepsStarted / m_Cases_X_ReportSteps
            If statusVal >= 1.0 Then statusVal = 0.99
            ' make sure calculations still going so we are not updating progress bar for final time
            ProgressBar1.Value = CInt(statusVal * (ProgressBar1.Maximum - ProgressBar1.Minimum)) + ProgressBar1.Minimum
            lblMessage.Text = "Report Step " & m_CaseReportStepsStarted & " of " & m_Cases_X_ReportSteps & " " & message
            ' The estimate starts only after 5% progress and more than two events per case.
            ' Remaining time is elapsed × remaining ÷ done, so 60 s elapsed at 0.5 gives 60 s.
            If statusVal > 0.05 And m_CaseReportStepsStarted > (2 * m_NumberOfCases) Then
                Dim TimeSoFar As TimeSpan = Now - m_TimeAtStartOfFirstReportStep
                Dim fractionRemaining As Double = 1 - statusVal
                TimeRemainingAtMostRecentReportStepEvent = TimeSpan.FromTicks(CLng(TimeSoFar.Ticks * fractionRemaining / statusVal))
                lblMessage.Text &= vbLf & "Time remaining = " & FutureApp.LongFormatTimeSpan(TimeRemainingAtMostRecentReportStepEvent)
            End If
        End If
        Exit Sub
    End Sub
    Private Delegate Sub PointerToCalculationProgressFormUpdateProgress(message As String)
    Private Sub CalculationProgress_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Setting a WithEvents field to Nothing detaches its Handles subscriptions, so the closed
        ' form stops receiving model events.
        m_MultiScenarioRunBeingCalculated = Nothing
    End Sub

    Private Sub cancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBtn.Click
        ' A failure to cancel is reported through Utilities.ErrorsFromGUI, and the form closes in
        ' either case; an error from Close itself is ignored.
        Try
            m_MultiScenarioRunBeingCalculated.CancelCalculationsInProgress()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            Try
                Me.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
End Class
