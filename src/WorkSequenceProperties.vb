''' <summary>
''' Holds the scenario-specific settings of a work sequence: a start date, a daily cost figure and
''' an ordered list of work items laid end to end in time. Setting the start date, adding an item,
''' copying settings and reading from the database each end in CalculateDates, which chains each
''' item's start to the previous item's completion. Items are created against this object and are
''' read, copied or deleted through its list, while the active item is tracked separately. Saving
''' writes one WorkSequences row and then every item under the same run ID, and loading rebuilds the
''' items from WorkItems rows matched by run and sequence name.
''' </summary>
Public Class WorkSequenceProperties
    Inherits EntityInScenario

    Private m_WorkItems As New List(Of WorkItem)
    Private m_StartDate As DateTime
    Private m_ActiveItem As WorkItem
    Public CostsPerDay As Double

    Public Sub New()

    End Sub

    Friend Sub New(ByVal Parent_Scenario As Scenario, ByVal ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
        ' Going through the property rather than the field runs CalculateDates, which returns at
        ' once here because the list is still empty.
        Me.StartDate = Parent_Scenario.ParentModel.StartDate
    End Sub

    Public ReadOnly Property WorkSequence() As WorkSequence
        Get
            Return Me.ModelEntity
        End Get
    End Property

    ''' <summary>
    ''' The item is appended at the end, so after recalculation it starts on the finish date of the
    ''' previous last item.
    ''' </summary>
    Public Sub AddExistingWorkItem(ByRef WorkItemToAdd As WorkItem)
        Dim aWorkItem As WorkItem

        aWorkItem = Me(WorkItemToAdd.CurrentPlaceInSequence)
        aWorkItem = WorkItems.LastOrDefault
        WorkItemToAdd.Delete(True)
        WorkItems.Add(WorkItemToAdd)
        WorkItemToAdd.ParentSequenceProperties = Me
        Me.CalculateDates()
    End Sub

    Public Property ActiveItem() As WorkItem
        Get
            Return m_ActiveItem
        End Get
        Set(ByVal value As WorkItem)
            m_ActiveItem = value
        End Set
    End Property

    Public Property StartDate() As Date
        Get
            Return m_StartDate
        End Get
        Set(ByVal value As Date)
            m_StartDate = value
            Me.CalculateDates()
        End Set
    End Property

    Public ReadOnly Property FinishDate() As Date
        Get
            ' The last item in list order gives the finish, which is also the latest date only
            ' because CalculateDates lays items end to end.
            Return WorkItems.Last.FinishDate
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return m_WorkItems.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal i As Integer) As WorkItem
        Get
            ' An index outside the list returns Nothing instead of raising an error.
            If i < 0 Or i >= m_WorkItems.Count Then
                Return Nothing
            Else
                Return m_WorkItems.Item(i)
            End If
        End Get
    End Property

    Friend ReadOnly Property WorkItems() As List(Of WorkItem)
        Get
            Return m_WorkItems
        End Get
    End Property

    Friend Overrides Sub Delete()
        ' Items are cleared while the list still exists, because ClearWorkItems reads m_WorkItems
        ' and would fail once it is set to Nothing.
        Me.ClearWorkItems()
        m_WorkItems = Nothing
        MyBase.Delete()
    End Sub

    Friend Sub ClearWorkItems()

        ' Walking from the last index down means that if an item's Delete takes it out of this
        ' list, the indices still to visit are unaffected.
        For i As Integer = m_WorkItems.Count - 1 To 0 Step -1
            m_WorkItems(i).Delete(False)
        Next

    End Sub

    ''' <summary>
    ''' For example, a start of 1 Jan with durations 3 and 2 gives the first item 1 Jan to 4 Jan and
    ''' the second 4 Jan to 6 Jan.
    ''' </summary>
    Friend Sub CalculateDates()
        Dim [Date] As Date

        If m_WorkItems.Count = 0 Then Exit Sub
        [Date] = StartDate
        For Each aWorkItem As WorkItem In m_WorkItems
            aWorkItem.SetStartDate([Date])
            [Date] = [Date].AddDays(aWorkItem.Duration)
            aWorkItem.SetCompletionDate([Date])
        Next
    End Sub

    Public Function GetTotalCost() As Double
        Dim Cost As Double = 0.0

        For Each aWorkItem As WorkItem In m_WorkItems
            Cost += aWorkItem.TotalCost
        Next
        GetTotalCost = Cost
    End Function

    Public Function GetLatestFinishDate() As Date
        ' With no items, this date is returned. It is the same value used as the default when a
        ' stored start date is null.
        Dim aDate As Date = #1/1/1900#

        For Each aWorkItem As WorkItem In m_WorkItems
            If aWorkItem.FinishDate > aDate Then
                aDate = aWorkItem.FinishDate
            End If
        Next
        GetLatestFinishDate = aDate
    End Function

    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        Dim aWorkSequenceProperties As WorkSequenceProperties
        Dim CopyOfEntity As WorkItem

        aWorkSequenceProperties = AnotherEntity
        With aWorkSequenceProperties
            .StartDate = Me.StartDate
            .CostsPerDay = Me.CostsPerDay
            ' The target's own items are removed first, so the copy ends up with exactly this
            ' sequence's items in the same order.
            .ClearWorkItems()
            Dim ActiveCopy As WorkItem = Nothing
            For Each aWorkItem As WorkItem In Me.WorkItems
                CopyOfEntity = New WorkItem(aWorkSequenceProperties, aWorkItem.Name)
                aWorkItem.CopySettingsTo(CopyOfEntity)
                If aWorkItem Is Me.ActiveItem Then ActiveCopy = CopyOfEntity
            Next aWorkItem
            ' Each new WorkItem makes itself active, so the copy of the active item is set last.
            .ActiveItem = ActiveCopy
            .CalculateDates()
        End With
    End Sub

    Public Function GetWorkItemByName(ByVal WorkItemName As String) As WorkItem

        For Each aWorkItem As WorkItem In m_WorkItems
            If aWorkItem.Name = WorkItemName Then
                Return aWorkItem
            End If
        Next

        Return Nothing
    End Function

    '*********************************************************************
    '*      Database writing & reading routines
    '*********************************************************************

    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        SharedSqlInsertion.ChangeValue("WorkSequenceName", Me.WorkSequence.Name)
        SharedSqlInsertion.ChangeValue("StartDate", StartDate)
        SharedSqlInsertion.ChangeValue("CostsPerDay", CostsPerDay)
    End Sub

    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion

        ' The field names declared here are the ones WritePropertiesToSqlInsertion fills in by
        ' name.
        GetSqlInsertion = New SqlInsertion(Database) With {.TableName = "WorkSequences"}
        With GetSqlInsertion
            .AddField("Run", , FutureDataType.ftString)
            .AddField("WorkSequenceName", , FutureDataType.ftString)
            .AddField("StartDate", , FutureDataType.ftDate)
            .AddField("CostsPerDay", , FutureDataType.ftdouble)
        End With
    End Function

    Friend Overrides Sub WritePropertiesToDatabase(ByVal Database As FUTUREDatabase, ByVal RunID As String)

        ' The sequence row is written before its items, and every item is written with the same
        ' RunID.
        MyBase.WritePropertiesToDatabase(Database, RunID)
        For Each aWorkItem As WorkItem In WorkItems
            aWorkItem.WritePropertiesToDatabase(Database, RunID)
        Next

    End Sub

    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        Dim WorkItemName As String
        Dim NewWorkItem As WorkItem
        Dim SqlString As String
        Dim WorkItemRS As FutureRecordSet

        ' Null database values fall back to 1 Jan 1900 and zero cost.
        Me.StartDate = RemoveDBNullsFromDate(RS.Fields("StartDate").Value, #1/1/1900#)
        Me.CostsPerDay = RemoveDBNulls(RS.Fields("CostsPerDay").Value, 0.0)
        Call Me.ClearWorkItems()
        ' Single quotes are doubled so that names containing apostrophes stay inside the SQL
        ' literal, and the ordering sets the list order that CalculateDates then chains.
        SqlString = "SELECT * FROM WorkItems " _
                    & " WHERE " _
                    & " Run = '" & Replace(RunID, "'", "''") & "'" _
                    & " AND Sequence = '" & Replace(Me.WorkSequence.Name, "'", "''") & "'" _
                    & " ORDER BY StartDate, FinishDate"
        WorkItemRS = DatabaseToRead.OpenReadOnlyRecordSet(SqlString)
        If WorkItemRS.EOF = False Then
            WorkItemRS.MoveFirst()
            Do While WorkItemRS.EOF = False
                ' A new GUID string gives each item a unique name when it is constructed.
                WorkItemName = System.Guid.NewGuid.ToString
                NewWorkItem = New WorkItem(Me, WorkItemName)
                NewWorkItem.ReadPropertiesFromRecordSet(WorkItemRS)
                WorkItemRS.MoveNext()
            Loop
        End If
        WorkItemRS.Close()
        ' The dates are recalculated only after all rows are loaded, because chaining depends on
        ' the whole list.
        Me.CalculateDates()
    End Sub

    Public Shared Function CompareWorkItemByStartDate(ByVal workItem_A As WorkItem, ByVal workItem_B As WorkItem) As Integer

        ' Nothing sorts before any item, and two Nothing values compare as equal.
        If workItem_A Is Nothing Then
            If workItem_B Is Nothing Then
                Return 0
            Else
                Return -1
            End If
        Else
            If workItem_B Is Nothing Then
                Return 1
            Else
                Return workItem_A.StartDate.CompareTo(workItem_B.StartDate)
            End If
        End If
    End Function


End Class
