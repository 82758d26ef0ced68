Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The work sequence job: a work sequence added as Add New adds it, its schedule imported in its
''' edit form from an .xlsx, and the model's Work Sequences view listing it.
''' </summary>
Public Class WorkSequenceTests
    Implements IDisposable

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
                Dim file = Path.Combine(m_Folder, "schedule.xlsx")
                Using engine As New Syncfusion.XlsIO.ExcelEngine
                    Dim book = engine.Excel.Workbooks.Create({"Sheet1"})
                    With book.Worksheets(0)
                        .SetText(2, 1, "Drill") : .SetNumber(2, 3, 10)
                        .SetText(3, 1, "Complete") : .SetNumber(3, 3, 5)
                    End With
                    book.SaveAs(file)
                End Using

                ' The user: Import in the edit form, the workbook given in its dialog, OK there, then OK.
                ' Clicks are posted, as a user's are, so the timer ticks on inside the dialogs they open;
                ' a click lost while a form is still being shown is given again a second later. The edit
                ' form is pressed only once its last click has returned: on Mono a closed dialog's
                ' ShowDialog returns only at the next message, so an OK posted then closed the edit
                ' form under the import still running.
                Dim Pressed As New List(Of String), Unexpected As New List(Of String), Ticks As Integer, Clicking As Boolean
                Dim User As New Timer With {.Interval = 100}
                AddHandler User.Tick,
                    Sub()
                        Ticks += 1
                        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso x.Modal).ToList
                            If TypeOf f Is LoadWorkSequenceFromExcel Then
                                If Ticks Mod 10 <> 1 Then Continue For
                                DirectCast(f, LoadWorkSequenceFromExcel).WorkbookTextBox.Text = file
                                If Not Pressed.Contains("OK in dialog") Then Pressed.Add("OK in dialog")
                                f.BeginInvoke(New MethodInvoker(AddressOf DirectCast(f, LoadWorkSequenceFromExcel).OKButton.PerformClick))
                            ElseIf TypeOf f Is EditWorkSequenceForm Then
                                If Ticks Mod 10 <> 1 OrElse Clicking Then Continue For
                                If Not Pressed.Contains("Import") Then Pressed.Add("Import")
                                Dim Form = DirectCast(f, EditWorkSequenceForm), Button = If(Pressed.Contains("OK in dialog"), Form.OK_Button, Form.ImportButton)
                                Clicking = True
                                f.BeginInvoke(New MethodInvoker(Sub()
                                                                    Button.PerformClick()
                                                                    Clicking = False
                                                                End Sub))
                            Else
                                Unexpected.Add(f.Text)
                                f.Close()
                            End If
                        Next
                    End Sub
                User.Start()
                Dim added As WorkSequence
                Try
                    added = fMainForm.GUIAddNewEntity(GetType(WorkSequence), model, True)
                Finally
                    User.Stop()
                End Try

                Assert.Empty(Unexpected)
                Assert.Equal({"Import", "OK in dialog"}, Pressed)
                Assert.Equal({added}, model.WorkSequences)
                Dim items = DirectCast(added.EntityInActiveScenario, WorkSequenceProperties).WorkItems
                Assert.Equal({"Drill", "Complete"}, items.Select(Function(i) i.Name))
                Assert.Equal({10.0, 5.0}, items.Select(Function(i) i.Duration))
                Dim modelGUI = fMainForm.GetActiveModelGUI(True)
                Assert.Same(model, modelGUI.ModelRepresented)
                Dim view = modelGUI.Controls.Find("WorkSequencesDataGridView", True).Single
                Assert.Equal({added.Name}, DirectCast(view, DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
            End Sub)
    End Sub

End Class
