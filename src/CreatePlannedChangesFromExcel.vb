' Creates planned changes in the active model from Excel rows holding the change name, the target
' node or well, a date and remarks. Each non-blank row is checked in turn: the name must be free
' and the node must exist. A row that fails either check is logged as invalid input and counted. A
' valid row becomes a PlannedChange pointing at that node, with the date written as termination
' date in every scenario and the remarks appended. After the loop, one message reports the failure
' count and points to the session log, and the created entities are returned.
Partial Class CreatePlannedChangesFromExcel

    Protected Overrides ReadOnly Property TitleForOpenFileDialog As String
        Get
            Return MyBase.TitleForOpenFileDialog + "planned changes"
        End Get
    End Property

    Protected Overrides Function CreateEntitiesFromDataArray(dataArray As Object(,)) As List(Of EntityInModel)

        Dim ActiveM = FutureApp.ActiveModel
        Dim CountOfColumns = dataArray.GetLength(1)
        Dim CountOfRows = dataArray.GetLength(0)

        ' Four or more columns pass, and any columns after the fourth are ignored.
        If CountOfColumns < 4 Then
            Throw New ApplicationException(
          "You need to select four columns of data in Excel - Name of Change, Name of Well/Node to which it applies, Implementation Date, Remarks")
        End If

        Dim EName, ChangeName, NodeName As String
        Dim Items As New List(Of EntityInModel)
        Dim PlC As PlannedChange
        Dim NodeForMod As Node
        Dim Abort As Boolean
        Dim ErrorMessage As String
        Dim CountOfFailures As Integer
        Try
            For i = 0 To CountOfRows - 1
                ' Abort and ErrorMessage carry over between rows, so Abort is reset here, and each
                ' later check runs only if the earlier one passed.
                Abort = False
                ChangeName = Trim(CStr(dataArray(i, 0)))
                EName = ChangeName
                If EName <> "" Then
                    ' NameCheck acts on EName while ChangeName keeps the original, so any
                    ' difference means the name is already taken.
                    ActiveM.NameCheck(EName, Nothing, True)
                    If ChangeName <> EName Then
                        Abort = True
                        ErrorMessage = "The planned change name '" & ChangeName & "' is already in use." & vbCr
                        CountOfFailures += 1
                    End If
                    If Abort = False Then
                        NodeName = Trim(CStr(dataArray(i, 1)))
                        ' A missing node or well aborts the row, and the node found here is what
                        ' the new change modifies.
                        NodeForMod = ActiveM.NodeFoundFromName(NodeName, True, False)
                        If NodeForMod Is Nothing = True Then
                            Abort = True
                            ErrorMessage = "Cannot find node/well '" & NodeName
                            CountOfFailures += 1
                        End If
                    End If
                    If Abort = False Then
                        PlC = New PlannedChange(ActiveM, EName) With {
                            .EntityForModification = NodeForMod
                          }
                        ' The model's StartDate is kept when the cell is neither a date nor a
                        ' usable number.
                        Dim TermDate As Date = ActiveM.StartDate
                        ' Date values and date strings go through CDate. A bare number is read as
                        ' an OLE Automation serial, e.g. 1.5 is day 1 plus half a day (noon).
                        ' Negative serials, or ones past Date.MaxValue, keep the StartDate
                        ' default.
                        If IsDate(dataArray(i, 2)) Then
                            TermDate = CDate(dataArray(i, 2))
                        ElseIf IsNumeric(dataArray(i, 2)) Then
                            Dim TermNumber = CDbl(dataArray(i, 2))
                            If TermNumber >= 0 And TermNumber <= Date.MaxValue.ToOADate Then
                                TermDate = Date.FromOADate(TermNumber)
                            End If
                        End If
                        ' The same date is written into every scenario's properties, not just the
                        ' first.
                        For Each sc In PlC.ScenarioEntities
                            DirectCast(sc, PlannedChangeProperties).TerminationDate = TermDate
                        Next
                        PlC.Remarks.Append(CStr(dataArray(i, 3)))
                        Items.Add(DirectCast(PlC, EntityInModel))
                    Else
                        ' A failed row has already been counted, and its reason goes only to the
                        ' session log, not to the message box.
                        Utilities.WriteToLog("Unable to create planned change '" & ChangeName & "' - " & ErrorMessage, False, FutureApp.ActiveModel, Utilities.LogEntry.EntryTypes.Invalid_Input)
                    End If
                End If
            Next
            ' E.g. 10 non-blank rows with 2 failures give one message naming 2, while 8 changes
            ' are returned.
            If CountOfFailures > 0 Then
                EvvezoTaskDialog.EvvezoMsgBox("Problems were encountered with " & CountOfFailures & " planned changes and these were not created. For details, click on 'Tools/View Log of Current Session' from the main menu", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
            End If
        Catch ex As Exception
            ' An exception ends the loop, but the changes created before it are still returned.
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

        Return Items

    End Function

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFont(Me)

    End Sub
End Class
