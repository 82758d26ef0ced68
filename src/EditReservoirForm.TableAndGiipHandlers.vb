' Event handlers for the reservoir edit form's table-driven production model and its gas-in-place
' inputs. The table handlers copy control values into
' DataReservoir.ProductionModel.TableFromProfile and then call
' MyModelEntity.RaiseUserActionCompletionEvents. Several of them return at once while
' m_initialising or m_ReadingFormDataFromEntity is set, so that loading the controls from the
' entity does not write back into it. Errors go to ErrorsFromGUI, and some handlers then still
' raise the completion events through the _WithExceptionHandling variant. The GIIP handler only
' works out display values from the material-balance boxes and stores nothing in the model.
Imports FutureUtilities
Imports System.ComponentModel

Partial Class EditReservoirForm
    Inherits EditRunEntityForm

    ''' <summary>
    ''' Switching the run refills the entity list and then picks an entity: the previous name if the
    ''' new run still has it, otherwise the reservoir's own name, otherwise nothing.
    ''' </summary>
    Private Sub tableRunNameBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles tableRunNameBox.TextChanged

        Try
            If m_initialising Or m_ReadingFormDataFromEntity Then Exit Sub

            'these next lines are to re-assign the correct EntityName (combo text) since the underlying lists change when the spectre changes
            Dim lastEntityName As String = Trim(resEntityNameCombo.Text)

            'next line changes combo items!
            If String.IsNullOrWhiteSpace(tableRunNameBox.Text) = False Then
                ' A blank or whitespace run name clears the list instead of querying the database.
                FillEntityNameComboBox(MyModelEntity.ParentModel.Database.Address, resEntityNameCombo.Items, tableRunNameBox.Text)
            Else
                resEntityNameCombo.Items.Clear()
            End If

            DataReservoir.ProductionModel.TableFromProfile.SpecifyRunFromLongName(tableRunNameBox.Text)
            ' Completion events are raised only when an entity name survives. In the last branch
            ' the model's EntityName is cleared without raising them.
            If String.IsNullOrWhiteSpace(lastEntityName) = False AndAlso resEntityNameCombo.Items.Contains(lastEntityName) Then
                resEntityNameCombo.SelectedItem = lastEntityName
                MyModelEntity.RaiseUserActionCompletionEvents(Me)
            ElseIf resEntityNameCombo.Items.Contains(GUIReservoir.Name) Then   'Changing default assumption to be that the Resrvoir name might be the same.
                resEntityNameCombo.Text = GUIReservoir.Name
                MyModelEntity.RaiseUserActionCompletionEvents(Me)
            Else
                resEntityNameCombo.Text = ""
                DataReservoir.ProductionModel.TableFromProfile.EntityName = ""

            End If

        Catch ex As Exception
            ' On failure only the combo text is blanked; SpecifyRunFromLongName may already have
            ' run.
            ErrorsFromGUI(True, ex, "", Nothing)
            resEntityNameCombo.Text = ""
        End Try

    End Sub

    Private Sub tableBrowse_Click(sender As System.Object, e As System.EventArgs) Handles tableBrowse.Click

        Try
            ' The database address comes from FutureApp.ActiveModel, whereas the other handlers
            ' use MyModelEntity.ParentModel.
            ShowOpenRunDialog(tableRunNameBox, FutureApp.ActiveModel.Database.Address, FUTUREDatabase.RecentFolderTypes.OpenSpectre,
                                    EvvezoBrowser.TypesToOpen.Spectres, False)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub


    ''' <summary>
    ''' One handler serves both radio buttons, and each text box is enabled exactly when its own
    ''' option is checked. The enabled box is the input, and the GIIP calculation overwrites the
    ''' other box.
    ''' </summary>
    Private Sub inputFGIIPoption_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles inputFGIIPoption.CheckedChanged, inputGIIPoption.CheckedChanged

        Try
            FGIIPTextBox.Enabled = inputFGIIPoption.Checked
            GIIPTextBox.Enabled = inputGIIPoption.Checked
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Writing GIIPTextBox or FGIIPTextBox below raises this handler again. The rerun reads the
    ''' same checked input box, so it recomputes the same values.
    ''' </summary>
    Private Sub CalculateGIIPsWhenTextBoxesChanged(sender As System.Object, e As System.EventArgs) _
        Handles matbalgor.TextChanged, matbaloil.TextChanged, matBalCgr.TextChanged, GIIPTextBox.TextChanged, FGIIPTextBox.TextChanged
        Try

            If m_initialising Or m_ReadingFormDataFromEntity Then Exit Sub

            ' Any non-numeric box ends the calculation silently, leaving the derived boxes and
            ' label as they were.
            If IsNumeric(matbaloil.Text) = False Then Exit Sub
            ' Oil and gas volumes are multiplied by 1e6 after conversion, and every displayed
            ' result is divided by 1e6 before conversion back.
            Dim oilTank As Double = 1000000.0 * ConvertFromGuiStringToFieldUnits(matbaloil.Text, PhysicalQuantityList.ftVolume, 1.0, 1.0)
            If IsNumeric(matbalgor.Text) = False Then Exit Sub
            Dim gor As Double = ConvertFromGuiStringToFieldUnits(matbalgor.Text, PhysicalQuantityList.ftGas_OilRatio, 1.0, 1.0)
            If IsNumeric(matBalCgr.Text) = False Then Exit Sub
            Dim bg As Double = ConvertFromGuiStringToFieldUnits(matBalCgr.Text, PhysicalQuantityList.ftFgvf, 0.001, 0.001)

            Dim SGIIP As Double = oilTank * gor

            If inputGIIPoption.Checked = True Then

                If IsNumeric(GIIPTextBox.Text) = False Then Exit Sub
                Dim GIIPusr As Double = 1000000.0 * ConvertFromGuiStringToFieldUnits(GIIPTextBox.Text, PhysicalQuantityList.ftGasCumulative, 1000.0, 1.0)

                ' In total-gas mode, solution gas comes from MatBal.SolutionGasFromOilAndGas. Free
                ' gas is the remainder of the total.
                SGIIP = MatBal.SolutionGasFromOilAndGas(oilTank, GIIPusr, gor, bg)

                FGIIPTextBox.Text = ConvertFromFieldToGuiUnitsString((GIIPusr - SGIIP) / 1000000.0, PhysicalQuantityList.ftGasCumulative, 0.001, 1.0)

            Else

                If IsNumeric(FGIIPTextBox.Text) = False Then Exit Sub
                Dim FGIIPusr As Double = 1000000.0 * ConvertFromGuiStringToFieldUnits(FGIIPTextBox.Text, PhysicalQuantityList.ftGasCumulative, 1000.0, 1.0)

                ' In free-gas mode, free gas times bg is taken off the oil figure and the rest is
                ' multiplied by gor. For example, oilTank 2,000,000, FGIIP 1,000,000,000 and bg
                ' 0.001 leave 1,000,000; with gor 500 that gives SGIIP 500,000,000 and a total of
                ' 1.5e9, shown as 1500 before unit conversion.
                Dim initialSolutionGas As Double = oilTank - FGIIPusr * bg
                ' If free gas times bg exceeds the oil figure, solution gas is zero and the total
                ' equals FGIIP.
                If initialSolutionGas < 0.0 Then initialSolutionGas = 0.0
                SGIIP = initialSolutionGas * gor

                GIIPTextBox.Text = ConvertFromFieldToGuiUnitsString((SGIIP + FGIIPusr) / 1000000.0, PhysicalQuantityList.ftGasCumulative, 0.001, 1.0)

            End If

            SGIIPvalueLabel.Text = ConvertFromFieldToGuiUnitsString(SGIIP / 1000000.0, PhysicalQuantityList.ftGasCumulative, 0.001, 1.0)

        Catch ex As Exception
            ' Unlike the other handlers, this one passes False as ErrorsFromGUI's first argument.
            ErrorsFromGUI(False, ex, "", Nothing)
        End Try

    End Sub

    Private Sub AddFieldButton_Click(sender As System.Object, e As System.EventArgs) Handles AddFieldButton.Click

        Try

            ' A Nothing or deleted result leaves the field combo untouched.
            Dim newField As HCField = fMainForm.GUIAddNewEntity(GetType(HCField), MyModelEntity.ParentModel, True)

            If newField IsNot Nothing AndAlso newField.IsDeleted = False Then
                SetupHCFieldsComboBox()
                HCFieldComboBox.Text = newField.Name
                ' Swaps the order of the two most recent entries in UserEdits.
                MyModelEntity.ParentModel.UserEdits.Reverse(MyModelEntity.ParentModel.UserEdits.Count - 2, 2)
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub viewChartButton_Click(sender As System.Object, e As System.EventArgs) Handles viewChartButton.Click

        ' This check sits outside the Try and stops before any database lookup.
        If String.IsNullOrWhiteSpace(tableRunNameBox.Text) OrElse String.IsNullOrWhiteSpace(resEntityNameCombo.Text) Then
            EvvezoTaskDialog.ShowInformationMessage(Me, "Please specify Spectre and entity name to view the chart.", "", "", "")
            Exit Sub
        End If

        Try

            Dim resDbRun As DatabaseRun = MyModelEntity.ParentModel.Database.DatabaseRunFromLongName(tableRunNameBox.Text, True)

            ' The Using block disposes the chart form after the modal dialog closes. The dialog is
            ' shown only when AddProfilesForOneEntity returns True.
            Using frmChart As New frmFutureProfileChart
                frmChart.SingleTypeOfEntities = GetType(Reservoir)
                If frmChart.AddProfilesForOneEntity(resDbRun, resEntityNameCombo.Text) Then
                    frmChart.ShowAsModalDialog(fMainForm)
                End If
            End Using

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Toggling one radio button raises CheckedChanged on both. The rad.Checked test lets only the
    ''' newly checked button write JoinOption and raise events.
    ''' </summary>
    Private Sub TableJointOptions_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles TableJoinSpecifiedRadioButton.CheckedChanged, TableJoinStandardRadioButton.CheckedChanged
        Try
            If m_initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            Dim rad As RadioButton = sender
            If rad.Checked = True Then
                With DataReservoir.ProductionModel.TableFromProfile
                    If rad Is TableJoinStandardRadioButton Then
                        .JoinOption = TableFromDbProfile.TableJoinOptions.StandardJoin
                    ElseIf rad Is TableJoinSpecifiedRadioButton Then
                        .JoinOption = TableFromDbProfile.TableJoinOptions.SpecifyPoints
                    End If
                    MyModelEntity.RaiseUserActionCompletionEvents(Me)
                End With
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' The same handler fills JoinTableCumulative or JoinHistoricalCumulative, chosen by sender.
    ''' The unit conversion depends on the table's IndexVariable: gas cumulative for ftProdGas, raw
    ''' for ftOADate, volume otherwise.
    ''' </summary>
    Private Sub JoinCumText_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles JoinTableCumText.Validating, JoinHistoryCumText.Validating
        Try
            Dim txt As TextBox = sender
            Dim val As Double
            If DataReservoir.ProductionModel.Table.IndexVariable = TableIndexVariables.ftProdGas Then
                val = ConvertFromGuiStringToFieldUnits(ftCDbl(txt.Text), PhysicalQuantityList.ftGasCumulative, 1000000000.0, 1000000.0)
            ElseIf DataReservoir.ProductionModel.Table.IndexVariable = TableIndexVariables.ftOADate Then
                ' An OADate index is stored as typed, with no unit conversion.
                val = ftCDbl(txt.Text)
            Else
                val = ConvertFromGuiStringToFieldUnits(ftCDbl(txt.Text), PhysicalQuantityList.ftVolume, 1000000.0, 1000000.0)
            End If
            If sender Is JoinTableCumText Then
                DataReservoir.ProductionModel.TableFromProfile.JoinTableCumulative = val
            Else
                DataReservoir.ProductionModel.TableFromProfile.JoinHistoricalCumulative = val
            End If
            ' e.Cancel is never set, so after a reported error focus still leaves the box.
            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' A date is stored only for a Table model that is not adjustable and uses SpecifyPoints.
    ''' Completion events are raised in every case that passes the initialisation guard.
    ''' </summary>
    Private Sub JoinTableDateTimePicker_Validating(sender As Object, e As System.EventArgs) Handles JoinTableDateTimePicker.Validating, JoinHistoryDateTimePicker.Validating
        Try
            If m_initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            Dim dtp As DateTimePicker = sender

            With DataReservoir.ProductionModel
                If .ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
                    If .TableIsAdjustable = False Then
                        With .TableFromProfile
                            If .JoinOption = TableFromDbProfile.TableJoinOptions.SpecifyPoints Then
                                ' One second is added to the picker value before it is stored.
                                Dim stime As DateTime = dtp.Value.AddSeconds(1.0)
                                If sender Is JoinTableDateTimePicker Then
                                    .JoinTableDate = stime
                                Else
                                    .JoinHistDate = stime
                                End If
                            End If
                        End With
                    End If
                End If
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub


    Private Sub SetJoinHistToPredStartButton_Click(sender As System.Object, e As System.EventArgs) Handles SetJoinHistToPredStartButton.Click
        Try
            With DataReservoir.ProductionModel.TableFromProfile
                ' The historical join cumulative is replaced by GetHistCumAtPredStart's result.
                .JoinHistoricalCumulative = .GetHistCumAtPredStart()
                MyModelEntity.RaiseUserActionCompletionEvents(Me)
            End With
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub resEntityNameCombo_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles resEntityNameCombo.SelectedIndexChanged

        Try
            'just update the table name variable based on the table name combo 
            'but only if prod model is table
            If m_initialising Or m_ReadingFormDataFromEntity Then Exit Sub
            ' For non-Table models the combo selection is not copied into the model.
            If DataReservoir.ProductionModel.ProductionModelType <> ProductionModel.ProductionModelTypes.Table Then Exit Sub
            DataReservoir.ProductionModel.TableFromProfile.EntityName = resEntityNameCombo.Text
            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

End Class
