' Snapshots and restores the liquid-rate and GOR trend text boxes, and handles two well-form
' controls. The nested class copies the four box texts when it is built and writes them back
' later. The checkbox stores its state in a FutureApp setting. The button sets the historical join
' value, then raises completion events. Both handlers send errors to Utilities.ErrorsFromGUI.
Partial Friend Class EditWellForm

    Inherits EditRunEntityForm

    Private Class MaintainingLiquidAndGorTrendStrings
        Public LiquidRateAtStartText As String
        Public LiquidRateAtEndText As String
        Public GorAtStartText As String
        Public GorAtEndText As String
        Private m_ParentWellForm As EditWellForm

        Public Sub New(ParentForm As EditWellForm)
            m_ParentWellForm = ParentForm

            LiquidRateAtStartText = m_ParentWellForm.LiquidRateAtStartTextBox.Text
            LiquidRateAtEndText = m_ParentWellForm.LiquidRateAtEndTextBox.Text
            GorAtStartText = m_ParentWellForm.gorAtStartTextBox.Text
            GorAtEndText = m_ParentWellForm.gorAtEndTextBox.Text
        End Sub

        ''' <summary>
        ''' Each pair is written back before its validating handler runs, so the handler sees both
        ''' restored values; it is called with Nothing for sender and args.
        ''' </summary>
        Public Sub RestoreValues()
            m_ParentWellForm.LiquidRateAtStartTextBox.Text = LiquidRateAtStartText
            m_ParentWellForm.LiquidRateAtEndTextBox.Text = LiquidRateAtEndText
            m_ParentWellForm.LiquidRateTrendTextBox_Validating(Nothing, Nothing)
            m_ParentWellForm.gorAtStartTextBox.Text = GorAtStartText
            m_ParentWellForm.gorAtEndTextBox.Text = GorAtEndText
            m_ParentWellForm.GorTextBox_Validating(Nothing, Nothing)
        End Sub
    End Class

    Private Sub SwapCurvesWithScenarioCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SwapCurvesWithScenarioCheckBox.CheckedChanged
        Try
            ' This skips check changes made while the form is being filled in code, so only user
            ' clicks update the setting.
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub

            FutureApp.SwapDeclineCurvesWithScenarioChange = SwapCurvesWithScenarioCheckBox.Checked
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub SetJoinHistToPredStartButton_Click(sender As Object, e As EventArgs) Handles SetJoinHistToPredStartButton.Click
        Try

            With DataWellSegment.ProductionModel.TableFromProfile
                ' This takes the cumulative at prediction start from the same profile table and
                ' stores it as the historical join value.
                .JoinHistoricalCumulative = .GetHistCumAtPredStart
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

End Class
