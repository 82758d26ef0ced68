Partial Class CreateActivityGroupsFromExcel

    Protected Overrides ReadOnly Property TitleForOpenFileDialog As String
        Get
            Return MyBase.TitleForOpenFileDialog & "Activity Groups"
        End Get
    End Property

    ''' <summary>
    ''' Each row holds the group name, the activity name and the lag in days. Only the first three
    ''' columns are read. The returned list holds only groups created here, not existing groups that
    ''' get activities added.
    ''' </summary>
    Protected Overrides Function CreateEntitiesFromDataArray(dataArray(,) As Object) As List(Of EntityInModel)

        Dim TheModel As Model = FUTURE.FutureApp.ActiveModel
        Dim DataColumns As Integer = dataArray.GetLength(1)

        If DataColumns < 3 Then
            Throw New ApplicationException("You need to select three columns of data in Excel")
        End If

        Dim ActivityGroup As ActivityGroup
        Dim ProblemCount As Integer
        Dim iRow As Integer
        Dim DataRows As Integer = dataArray.GetLength(0)

        'Create a list of new Activity Groups from the Excel data
        Dim EntitiesCreated As New List(Of EntityInModel)
        Dim NewGroupList As HashSet(Of String)

        Try

            'First create ActivityGroups
            NewGroupList = New HashSet(Of String)
            ' The set drops repeated group names so each group is created only once.
            For iRow = 0 To DataRows - 1
                NewGroupList.Add(Trim(dataArray(iRow, 0)))
            Next

            For Each GroupName In NewGroupList
                ' An existing group of that name is reused. A name held by another kind of entity
                ' is logged, and no group is created for it.
                If TheModel.ActivityGroupFoundFromName(GroupName) Is Nothing Then
                    Dim ExistingEntityInModel As EntityInModel = TheModel.EntityFoundFromName(GroupName)
                    If ExistingEntityInModel Is Nothing Then
                        ActivityGroup = New ActivityGroup(TheModel, GroupName)
                        EntitiesCreated.Add(ActivityGroup)
                    Else
                        ProblemCount += 1
                        WriteToLog("Unable to create an Activity Group called '" & GroupName & "' since the name already in use by a " & ExistingEntityInModel.GetType().Name, True, FUTURE.FutureApp.ActiveModel, Utilities.LogEntry.EntryTypes.Input_Error)
                    End If
                End If
            Next

            'Create a dictionary of Termination dates that applies if empty at the end
            Dim DefaultTerminationDateDictionary As New Dictionary(Of ActivityGroupProperties, Date)

            'Then add Activities to the Groups
            For iRow = 0 To DataRows - 1
                ActivityGroup = TheModel.ActivityGroupFoundFromName(Trim(dataArray(iRow, 0)))
                ' Rows whose group cannot be found are skipped without a log entry.
                If ActivityGroup IsNot Nothing Then
                    Dim ActivityName As String = Trim(dataArray(iRow, 1))
                    Dim Activity As Activity = TheModel.ActivityFoundFromName(ActivityName)
                    If Activity Is Nothing Then
                        ProblemCount += 1
                        WriteToLog("Unable to find an Activity called '" & ActivityName & "'.", True, FUTURE.FutureApp.ActiveModel, Utilities.LogEntry.EntryTypes.Input_Error)
                    Else

                        'We check if it already has a project. If it doesn't, then if the Activity has a project, the ActivityGroup gets the project of the Activity.
                        Dim TheActivityGroupProject As Project
                        If ActivityGroup.Project Is Nothing And Activity.Project IsNot Nothing Then
                            TheActivityGroupProject = Activity.Project
                        Else
                            TheActivityGroupProject = Nothing
                        End If

                        Dim OffsetBetweenEndOfGroupAndEndOfActivity As Double = 0
                        ' An empty or non-numeric lag cell leaves the offset at 0, so the group
                        ' ends on the activity's termination date.
                        If IsNumeric(dataArray(iRow, 2)) Then OffsetBetweenEndOfGroupAndEndOfActivity = CDbl(dataArray(iRow, 2))

                        'Set Termination Date to -Offset of the termination date of the Activity if Termination date of ActivityGroup is based on default formulae.
                        Dim ActivityGroupProperties As ActivityGroupProperties
                        ' Cleared on every row, so only dates worked out from the current activity
                        ' are written back below.
                        DefaultTerminationDateDictionary.Clear()
                        For Each Scenario In TheModel.Scenarios
                            ActivityGroupProperties = ActivityGroup(Scenario)
                            ' Only scenarios whose group dates still follow defaults are changed.
                            ' Explicitly set dates are left alone.
                            If ActivityGroupProperties.IsUsingDefaultDates Then
                                Dim TerminationDate = DirectCast(Activity(Scenario), ActivityProperties).TerminationDate
                                ' Example: an activity ending on day 100 with a lag of 30 gives a
                                ' group termination on day 70. A negative lag puts it after the
                                ' activity.
                                Dim LatestStartDate As Date = TerminationDate.AddDays(-OffsetBetweenEndOfGroupAndEndOfActivity)
                                DefaultTerminationDateDictionary.Add(ActivityGroupProperties, LatestStartDate)
                            End If
                        Next

                        ' The dates were captured before this assignment and the project change,
                        ' and are written back after both. Keep that order if these steps move.
                        Activity.ActivityGroup = ActivityGroup

                        'We add the project of the Activity if the ActivityGroup has no project of its own
                        If TheActivityGroupProject IsNot Nothing Then
                            ActivityGroup.Project = TheActivityGroupProject
                        End If

                        'We now apply the Termination dates of the Groups to the states where this was based on defaults
                        For Each ActivityGroupDefaultPair In DefaultTerminationDateDictionary
                            ActivityGroupDefaultPair.Key.TerminationDate = ActivityGroupDefaultPair.Value
                        Next

                        'Set CompletionLag for all Nodes to the offset from the end of the ActivityGroup (e.g. drill well) to the end of the Activity (e.g. hook up well)
                        'and sets CompletionLinkage to ToGroupEnd
                        For Each ActivityProperty As ActivityProperties In Activity.ScenarioEntities
                            ActivityProperty.CompletionLinkage = ActivityProperties.LinkageToGroup.ToGroupEnd
                            ActivityProperty.CompletionLag = OffsetBetweenEndOfGroupAndEndOfActivity
                        Next

                    End If
                End If
            Next

            ' Problem rows do not stop the import. One summary is shown after all rows.
            If ProblemCount > 0 Then
                MsgBox("Number of problems encountered = " & ProblemCount & ". For details, click on 'Tools/View Log of Current Session' from the main menu", MsgBoxStyle.Exclamation, Nothing)
            End If
        Catch ex As Exception
            ' An exception ends the import, but groups created up to that point are still
            ' returned.
            ErrorsFromGUI(True, ex)
        End Try

        Return EntitiesCreated
    End Function

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FUTURE.FormTools.ApplyOSFont(Me)
        DataBox.Text = "Sheet1!A2:C200"
        TextWorkbook.Text = "C:\Activity Groups.xlsx"
        LabelColumnContent.Text = "Data should be in columns arranged  - Name of Activity Group (can be repeated), Name of Activity (new Well, Planned Change or Curb) , Lag (number of days between the end of the Activity Group (e.g. drilling of well) and the completion of the Activity (e.g. hook-up of well))"
        LabelOverview.Text = "This option creates new Activity Groups from a listing in Excel of Activity Groups and the Activities that belong to the Groups. A typical Activity Group might correspond to the drilling of Well 'P25' (to be part of Work Sequence 'Rig 2'), while the dependent Activities might correspond to 'Shut in wells on nearby slots', 'Reopen wells on nearby slots', 'Start P25 production after hook-up'. "
        LabelRange.Text = "Excel range containing the list of Activity Groups and Activities - e.g. 'Sheet1'!A2:C200 or named range. Do NOT include header."
        Me.Location = New Point(0, 0)
        Me.Text = "Create Activity Groups from Excel list"
    End Sub

    ''' <summary>
    ''' Sets the size at load time, replacing the size set at construction.
    ''' </summary>
    Private Sub CreateCurbsFromExcel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.ClientSize = New System.Drawing.Size(645, 280)
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

 
End Class
