Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The work sequence job: a work sequence added as Add New adds it, its schedule imported in its
''' edit form from an .xlsx, and the model's Work Sequences view listing it.
''' </summary>
Public Class WorkSequenceTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder, so the workbooks it writes cannot clash
    ''' with another test's, and Dispose passes the same folder to CloseWhatWasOpened.
    ''' </summary>
    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(m_Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(m_Folder)
    End Sub

    <Fact>
    Public Sub AddedWorkSequenceImportsItsScheduleFromAnXlsx()
        TestProgram.Run(
            Sub()
                Dim model = fMainForm.CreateNewModel("Sequences")
                ' The workbook's first row is empty, then one row per work item: name, an empty
                ' second column and duration; the durations 10 and 5 are read back below as each
                ' item's Duration.
                Dim file = NewWorkbook(m_Folder, "schedule", {}, {"Drill", Nothing, 10}, {"Complete", Nothing, 5})

                ' The user: Import in the edit form, the workbook given in its dialog, OK there once (the
                ' dialog is done with it), then OK.
                Dim added As WorkSequence = Nothing
                ' One handler answers both windows the user sees: the sequence's edit form and the
                ' LoadWorkSequenceFromExcel dialog that its Import button opens; the type check
                ' and early Return keep the edit form from being cast to the dialog.
                AsUser(Sub() added = fMainForm.GUIAddNewEntity(GetType(WorkSequence), model, True),
                    Sub(f)
                        If TypeOf f Is EditWorkSequenceForm Then
                            DirectCast(f, EditWorkSequenceForm).ImportButton.PerformClick()
                            ' OK is pressed only after the import has filled the sequence, so the
                            ' items are saved with it.
                            DirectCast(f, EditWorkSequenceForm).OK_Button.PerformClick()
                            Return
                        End If
                        With DirectCast(f, LoadWorkSequenceFromExcel)
                            .WorkbookTextBox.Text = file
                            .OKButton.PerformClick()
                            ' A DialogResult of OK shows that the dialog accepted the workbook and
                            ' closed.
                            Assert.Equal(DialogResult.OK, .DialogResult)
                        End With
                    End Sub)
                ' The model must hold exactly one work sequence, the one added through the form.
                Assert.Equal({added}, model.WorkSequences)
                Dim items = DirectCast(added.EntityInActiveScenario, WorkSequenceProperties).WorkItems
                Assert.Equal({"Drill", "Complete"}, items.Select(Function(i) i.Name))
                Assert.Equal({10.0, 5.0}, items.Select(Function(i) i.Duration))
                Dim modelGUI = fMainForm.GetActiveModelGUI(True)
                Assert.Same(model, modelGUI.ModelRepresented)
                ' Single fails if the Work Sequences grid is missing or appears more than once in
                ' the model's view.
                Dim view = modelGUI.Controls.Find("WorkSequencesDataGridView", True).Single
                Assert.Equal({added.Name}, DirectCast(view, DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
            End Sub)
    End Sub

    ''' <summary>
    ''' A second import of the schedule into the same sequence, with Append chosen in its dialog,
    ''' puts its items after those already there.
    ''' </summary>
    <Fact>
    Public Sub ScheduleImportedAgainWithAppendFollowsTheItemsThere()
        TestProgram.Run(
            Sub()
                Dim model = fMainForm.CreateNewModel("Appended")
                Dim file = NewWorkbook(m_Folder, "schedule", {}, {"Drill", Nothing, 10}, {"Complete", Nothing, 5})
                ' Counts how many times the import dialog has opened, so that only the second
                ' import changes its option.
                Dim importCount As Integer = 0
                Dim added As WorkSequence = Nothing
                AsUser(Sub() added = fMainForm.GUIAddNewEntity(GetType(WorkSequence), model, True),
                    Sub(f)
                        If TypeOf f Is EditWorkSequenceForm Then
                            DirectCast(f, EditWorkSequenceForm).ImportButton.PerformClick()
                            DirectCast(f, EditWorkSequenceForm).ImportButton.PerformClick()
                            DirectCast(f, EditWorkSequenceForm).OK_Button.PerformClick()
                            Return
                        End If
                        With DirectCast(f, LoadWorkSequenceFromExcel)
                            .WorkbookTextBox.Text = file
                            importCount += 1
                            ' The first import keeps the dialog's default option; only the second
                            ' chooses Append.
                            If importCount = 2 Then .optionAppend.Checked = True
                            .OKButton.PerformClick()
                            Assert.Equal(DialogResult.OK, .DialogResult)
                        End With
                    End Sub)
                Dim items = DirectCast(added.EntityInActiveScenario, WorkSequenceProperties).WorkItems
                ' The appended items keep their order after the existing ones, with names that
                ' already exist given a "_Copy-1" suffix and their durations unchanged.
                Assert.Equal({"Drill", "Complete", "Drill_Copy-1", "Complete_Copy-1"}, items.Select(Function(i) i.Name))
                Assert.Equal({10.0, 5.0, 10.0, 5.0}, items.Select(Function(i) i.Duration))
            End Sub)
    End Sub

End Class
