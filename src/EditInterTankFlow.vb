''' <summary>
''' Edits an inter-tank flow through its presentation model: the reservoirs it joins, where the
''' calculation starts, the hydrostatic pressure drop and the flow indexes of each phase.
''' </summary>
Friend Class EditInterTankFlow
    Inherits EditRunEntityForm

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)

        ' The name box goes to the base class's EntityName_Validating rather than
        ' ControlValueChanged, and this field hands the remarks box to the base class.
        AddHandler FlowNameTextBox.Validating, AddressOf EntityName_Validating
        m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject = RemarksTextBox

    End Sub

    Private ReadOnly Property FlowPM() As InterTankFlowPresentationModel
        Get
            ' Every read and write below goes through this cast, and CType throws
            ' InvalidCastException if the scenario presentation model is of another type.
            Return (CType(MyScenarioPM, InterTankFlowPresentationModel))
        End Get
    End Property

    ''' <summary>
    ''' The reservoir lists are rebuilt for each entity, since reservoirs may have been added.
    ''' </summary>
    Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
        ' The name box and the two reservoir combos get commonPropertiesColor; the other controls
        ' are not recoloured here.
        FlowNameTextBox.BackColor = commonPropertiesColor
        SourceReservoirComboBox.BackColor = commonPropertiesColor
        EndReservoirComboBox.BackColor = commonPropertiesColor

        ' One name array fills both combos, and each is cleared first so names from an earlier
        ' entity do not pile up; a model with reservoirs A and B gives both lists exactly A, B.
        Dim ReservoirNames As Object() = (From x In ParentModel.Reservoirs Select CObj(x.Name)).ToArray
        SourceReservoirComboBox.Items.Clear()
        SourceReservoirComboBox.Items.AddRange(ReservoirNames)
        EndReservoirComboBox.Items.Clear()
        EndReservoirComboBox.Items.AddRange(ReservoirNames)
    End Sub

    Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()
        With FlowPM
            FlowNameTextBox.Text = .Name
            SourceReservoirComboBox.SelectedItem = .SourceReservoirName
            EndReservoirComboBox.SelectedItem = .EndReservoirName
            StartPointComboBox.SelectedItem = .CalculationStartPoint
            PressureDropTextBox.Text = .HydrostaticPressureDrop
            OilIndexTextBox.Text = .OilFlowIndex
            GasIndexTextBox.Text = .GasFlowIndex
            WaterIndexTextBox.Text = .WaterFlowIndex
        End With
        ' Oil and water share the liquid productivity-index unit, while gas has its own.
        PressureUnitsLabel.Text = UnitsLabel.Pressure
        OilUnitsLabel.Text = UnitsLabel.LiquidProductivityIndex
        GasUnitsLabel.Text = UnitsLabel.GasProductivityIndex
        WaterUnitsLabel.Text = UnitsLabel.LiquidProductivityIndex
    End Sub

    ''' <summary>
    ''' Only the sender's own value is written, so one change never rewrites the others.
    ''' </summary>
    Private Sub ControlValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceReservoirComboBox.SelectionChangeCommitted, EndReservoirComboBox.SelectionChangeCommitted, StartPointComboBox.SelectionChangeCommitted, PressureDropTextBox.Validating, OilIndexTextBox.Validating, GasIndexTextBox.Validating, WaterIndexTextBox.Validating
        Try
            ' Stops writes while the form is being filled from the entity, and does nothing when
            ' no entity is loaded.
            If m_ReadingFormDataFromEntity OrElse MyModelEntity Is Nothing Then Exit Sub

            With FlowPM
                If sender Is SourceReservoirComboBox Then
                    ' With no selection, CStr of Nothing writes Nothing.
                    .SourceReservoirName = CStr(SourceReservoirComboBox.SelectedItem)
                ElseIf sender Is EndReservoirComboBox Then
                    .EndReservoirName = CStr(EndReservoirComboBox.SelectedItem)
                ElseIf sender Is StartPointComboBox Then
                    .CalculationStartPoint = CStr(StartPointComboBox.SelectedItem)
                ElseIf sender Is PressureDropTextBox Then
                    ' The text goes to the presentation model unparsed, and any exception its
                    ' setter throws is reported by the catch below.
                    .HydrostaticPressureDrop = PressureDropTextBox.Text
                ElseIf sender Is OilIndexTextBox Then
                    .OilFlowIndex = OilIndexTextBox.Text
                ElseIf sender Is GasIndexTextBox Then
                    .GasFlowIndex = GasIndexTextBox.Text
                ElseIf sender Is WaterIndexTextBox Then
                    .WaterFlowIndex = WaterIndexTextBox.Text
                End If
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            ' After a failed write the error is shown first, then the exception-handling variant
            ' still notifies the model's listeners.
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

End Class
