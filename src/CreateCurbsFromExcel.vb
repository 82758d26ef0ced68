' Builds Curbs from rows of a five-column Excel range, where each row gives a curb name, the
' entity it modifies, an implementation date, a termination date and a remark. Rows with a blank
' name are skipped silently, while rows whose name is taken or whose target entity cannot be found
' are logged, counted and reported in one message after the loop. Created curbs are returned in a
' list, and any exception goes to ErrorsFromGUI, with the curbs created before it still returned.
' The constructor fills the form's default range, workbook path and help text.
Partial Class CreateCurbsFromExcel

    Protected Overrides ReadOnly Property TitleForOpenFileDialog As String
        Get
            Return MyBase.TitleForOpenFileDialog & "Curbs"
        End Get
    End Property

    Protected Overrides Function CreateEntitiesFromDataArray(dataArray(,) As Object) As List(Of EntityInModel)
        Dim TheModel As Model = FUTURE.FutureApp.ActiveModel
        Dim DataColumns As Integer = dataArray.GetLength(1)

        ' Columns are read by fixed position up to index 4, so a narrower range would fail on the
        ' remark column.
        If DataColumns < 5 Then
            Throw New ApplicationException("You need to select five columns of data in Excel")
        End If

        Dim Curb As Curb
        Dim EntityForModification As EntityInModelWithForecastProfile
        Dim Name As String
        Dim NameCheck As String
        Dim EntityName As String
        Dim ProblemMsg As String
        Dim ProblemWithThisLine As Boolean
        Dim ProblemCount As Integer
        Dim iRow As Integer
        Dim DataRows As Integer = dataArray.GetLength(0)

        'Create a list of new Curbs from the Excel data
        Dim EntitiesCreated As New List(Of EntityInModel)
        Dim DateOUt As Double
        Dim StartDate As Date
        Dim EndDate As Date
        Try
            For iRow = 0 To DataRows - 1
                ProblemWithThisLine = False
                Name = Trim(dataArray(iRow, 0))
                NameCheck = Name
                If Name <> "" Then
                    ' NameCheck holds the name as typed, so if the model's check alters Name the
                    ' row counts as a duplicate.
                    TheModel.NameCheck(Name, Nothing, True)
                    If NameCheck <> Name Then
                        ProblemWithThisLine = True
                        ' Puts back the typed name so that the log entry shows what the user
                        ' entered rather than the altered one.
                        Name = NameCheck
                        ProblemMsg = "The name '" & Name & "' is already in use." & Chr(13)
                        ProblemCount += 1
                    End If

                    If Not ProblemWithThisLine Then
                        EntityName = Trim(dataArray(iRow, 1))
                        EntityForModification = TheModel.EntityWithProfileFoundFromName(EntityName)
                        If EntityForModification Is Nothing Then
                            ProblemWithThisLine = True
                            ProblemMsg = "Cannot find node/well/group/.. '" & EntityName
                            ProblemCount += 1
                        End If

                    End If

                    If Not ProblemWithThisLine Then
                        'Make the new Curb and add the entity to it.
                        Curb = New Curb(TheModel, Name)
                        Curb.EntityForModification = EntityForModification

                        'Set start and end date - these will be applied to all the scenarios, which may or many not work.
                        StartDate = TheModel.StartDate
                        ' These defaults, the model start and one year later, stay in force
                        ' whenever a date cell is neither a date nor a usable number.
                        EndDate = TheModel.StartDate.AddYears(1)
                        If IsDate(dataArray(iRow, 2)) Then
                            StartDate = CDate(dataArray(iRow, 2))
                        ElseIf IsNumeric(dataArray(iRow, 2)) Then
                            ' A numeric cell is read as an OLE Automation date serial, the form
                            ' Excel stores dates in.
                            DateOUt = CDbl(dataArray(iRow, 2))
                            ' Negative serials or ones past Date.MaxValue would make FromOADate
                            ' throw, so such cells keep the default date instead.
                            If DateOUt >= 0 And DateOUt <= Date.MaxValue.ToOADate Then
                                StartDate = Date.FromOADate(DateOUt)
                            End If
                        End If

                        If IsDate(dataArray(iRow, 3)) Then
                            EndDate = CDate(dataArray(iRow, 3))
                        ElseIf IsNumeric(dataArray(iRow, 3)) Then
                            DateOUt = CDbl(dataArray(iRow, 3))
                            If DateOUt >= 0 And DateOUt <= Date.MaxValue.ToOADate Then
                                EndDate = Date.FromOADate(DateOUt)
                            End If
                        End If

                        ' Every scenario receives the same dates, and an end date before the start
                        ' date is not rejected here.
                        For Each CurbProperties As CurbProperties In Curb.ScenarioEntities
                            CurbProperties.ImplementationDate = StartDate
                            CurbProperties.TerminationDate = EndDate
                        Next

                        'Add the remark
                        Curb.Remarks.Append(CStr(dataArray(iRow, 4)))

                        EntitiesCreated.Add(Curb)
                    Else
                        WriteToLog("Unable to create Curb '" & Name & "' - " & ProblemMsg, False, FUTURE.FutureApp.ActiveModel, Utilities.LogEntry.EntryTypes.Invalid_Input)
                    End If
                End If

            Next iRow

            ' Only rejected named rows are counted, so blank-name rows never trigger this message.
            If ProblemCount > 0 Then
                EvvezoTaskDialog.EvvezoMsgBox("Problems were encountered with " & CStr(ProblemCount) & " Curbs and these were not created. For details, click on 'Tools/View Log of Current Session' from the main menu", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
            End If
        Catch ex As Exception
            ' An exception part way through the loop stops further rows, but the curbs already
            ' added are still returned below.
            ErrorsFromGUI(True, ex)
        End Try

        Return EntitiesCreated
    End Function

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DataBox.Text = "Sheet1!A2:E200"
        TextWorkbook.Text = "C:\New Curb.xlsx"
        LabelColumnContent.Text = "Data should be in columns arranged  - Name of Curb (must be unique), Name of Node/Well/Group/etc to which it applies (can be repeated), Implementation date, Termination date, Remarks"
        LabelOverview.Text = "This option creates new Curbs in the currently active run from a list of Curbs in Excel. Each new Curb applies to the specified node or well."
        LabelRange.Text = "Excel range containing the list of Curbs - e.g. 'Sheet1'!A2:E200 or named range. Do NOT include header."
        Me.Text = "Create Curbs from Excel list"
    End Sub


End Class
