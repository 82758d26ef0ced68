' Models one entry in a scenario's work sequence: an item with a duration, fixed cost and remarks.
' It either carries the name of linked activity properties (well, planned change, curb or group)
' or keeps its own name, in which case it is registered in the model's OtherWorkItems collection.
' Changing duration, position or membership calls the parent sequence's CalculateDates. Start and
' finish are only written through the Friend setters SetStartDate and SetCompletionDate. The
' default property finds the same-named item in another scenario, and SetUpDurationDistribution
' uses it to fit one distribution across scenarios; rows are saved through a shared SqlInsertion
' and rebuilt by ReadPropertiesFromRecordSet.
Option Explicit On


Public Class WorkItem

    Private m_ParentSequenceProperties As WorkSequenceProperties
    Private m_Duration As Double
    Private m_StartDate As DateTime
    Private m_Name As String
    Private m_ActivityBaseProps As ActivityBaseProperties
    Private m_Remarks As String
    Private m_CompletionDate As Date
    Private m_ConstraintType As WorkItemConstraintTypes
    Private m_ConstraintDate As Date
    Private m_IsDateFree As Boolean
    Private m_FixedCostElement As Double 'cost independent of the activity's implementation duration, e.g. could be the 'red-tape' cost of implementing a change.
    Private m_TaskUID As Integer
    Private m_TaskOutlineNum As String
    Private m_TaskStartDate As Date
    Private m_TaskFinishDate As Date
    Private m_ItemIndexInChart As Integer
    ''' <summary>
    ''' Color.Empty means no colour was chosen, so ItemColorInChart falls back to a colour by
    ''' activity type; the value is copied by CopySettingsTo and saved as an HTML colour string.
    ''' </summary>
    Friend ItemColor As Color = Color.Empty
    Private m_DurationDistribution As RandomVariable

    ''' <summary>
    ''' Precondition: ParentSequenceProps and its ParentModel must be set. A new item has no
    ''' activity, so its own name is checked and it joins the model's OtherWorkItems. It is appended
    ''' to the end of the sequence, dates are recalculated with it included, and it becomes the
    ''' active item; its constraint defaults to as-soon-as-possible at the sequence start date.
    ''' </summary>
    Public Sub New(ParentSequenceProps As WorkSequenceProperties, NameOfWorkItem As String)
        Me.m_ParentSequenceProperties = ParentSequenceProps
        ParentSequenceProps.ParentModel.NameCheck(NameOfWorkItem, Nothing, True)
        Me.m_Name = NameOfWorkItem
        ParentSequenceProps.ParentModel.OtherWorkItems.Add(Me)
        Me.m_TaskUID = -1
        Me.m_ConstraintDate = ParentSequenceProps.StartDate
        Me.m_ConstraintType = WorkItemConstraintTypes.AsSoonAsPossible
        ParentSequenceProps.WorkItems.Add(Me)
        ParentSequenceProps.CalculateDates()
        ParentSequenceProps.ActiveItem = Me
    End Sub

    ''' <summary>
    ''' Deletes the work item from its parent sequence.
    ''' </summary>
    ''' <param name="KeepMeForLaterUse">If True, a link to this work item variable is kept and, when it is used, its activity base is kept.  The work item is 
    ''' still deleted from its parent sequence, but can be added to another sequence as part of a CopySettingsTo operation.</param>
    ''' <remarks></remarks>
    Public Sub Delete(Optional KeepMeForLaterUse As Boolean = False)
        ' The index is taken before removal so that, after Remove, WL(P - 1) is still the item
        ' that preceded this one; e.g. deleting B from A, B, C gives P = 1 and makes A active,
        ' deleting A makes B active, and deleting the only item leaves no active item.
        Dim P As Integer = Me.CurrentPlaceInSequence
        Dim WL As List(Of WorkItem) = Me.m_ParentSequenceProperties.WorkItems
        WL.Remove(Me)
        If P > 0 Then
            Me.m_ParentSequenceProperties.ActiveItem = WL(P - 1)
        Else
            If WL.Count = 0 Then
                Me.m_ParentSequenceProperties.ActiveItem = Nothing
            Else
                Me.m_ParentSequenceProperties.ActiveItem = WL(0)
            End If
        End If
        ' Dates are recalculated while the parent reference is still held, since the non-kept path
        ' below clears it.
        Me.m_ParentSequenceProperties.CalculateDates()
        WL = Nothing

        ' A kept item retains both its parent reference and its activity link for a later
        ' CopySettingsTo; otherwise the activity's back-link, the model registration and the
        ' parent reference are all dropped.
        If Not KeepMeForLaterUse Then
            If Not Me.m_ActivityBaseProps Is Nothing Then
                'the work item will now be drilling no activity (and so its name doesn't need to be checked against other WIs, and it doesn't need to be 
                'added to model's OtherWorkItems collection)
                Me.m_ActivityBaseProps.ImplementationWork = Nothing
                Me.m_ActivityBaseProps = Nothing
            End If
            Me.m_ParentSequenceProperties.ParentModel.OtherWorkItems.Remove(Me)
            Me.m_ParentSequenceProperties = Nothing
        End If
    End Sub

    Public Property ItemIndexInChart() As Integer
        Get
            Return m_ItemIndexInChart
        End Get
        Set(value As Integer)
            m_ItemIndexInChart = value
        End Set
    End Property

    Friend ReadOnly Property ItemColorInChart() As Color
        Get
            ' An explicit ItemColor wins; otherwise the colour follows the exact runtime type of
            ' the activity properties, so curb and activity-group properties and any subclass fall
            ' to yellow, and an item with no activity is light grey.
            If ItemColor = Color.Empty Then
                If Me.ActivityBaseProps Is Nothing Then
                    Return Color.LightGray
                Else
                    Select Case Me.ActivityBaseProps.GetType
                        Case GetType(WellProperties)
                            Return Color.LightCyan
                        Case GetType(PlannedChangeProperties)
                            Return Color.PaleGreen
                        Case Else
                            Return Color.Yellow
                    End Select
                End If
            Else
                Return ItemColor
            End If
        End Get
    End Property

    ''' <summary>
    ''' StartDate and FinishDate only return what these two Friend setters store; nothing else in
    ''' this class writes those fields.
    ''' </summary>
    Friend Sub SetStartDate(ToDate As Date)
        Me.m_StartDate = ToDate
    End Sub

    Friend Sub SetCompletionDate(ToDate As Date)
        Me.m_CompletionDate = ToDate
    End Sub


    Public ReadOnly Property FinishDate() As Date
        Get
            Return Me.m_CompletionDate
        End Get
    End Property

    Public ReadOnly Property StartDate() As Date
        Get
            Return Me.m_StartDate
        End Get
    End Property


    ''' <summary>
    ''' Sets up the asymmetic trapezium distribution for the work item's duration based on the best, nominal and worst duration in all scenarios.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>E.g. if the duration in the pessimistic scenario is copied to the work item being optimistically analysed, the pessimistic duration for that work
    ''' item is extended to enter this Workitem.</remarks>
    Friend Function SetUpDurationDistribution() As Boolean
        ' The previous distribution is cleared first, so after any failure DurationDistribution is
        ' Nothing rather than stale.
        Me.m_DurationDistribution = Nothing
        Dim RV As New RandomVariable
        ' Each scenario in this list where the item exists (found by name through the default
        ' property) adds one point, pairing that item's duration with the scenario's
        ' DurationsProbability, in list order.
        Dim SListDecreasing As List(Of Scenario) = Me.ParentSequenceProperties.ParentModel.MeAsForecastRun.ParentModel.ScenariosInOrderOfIncreasingDurationsProbability
        Dim NumberOfSs As Integer = SListDecreasing.Count - 1
        Dim WIPs(NumberOfSs), DurationProbabilities(NumberOfSs) As Double
        ' NumberInList is the last filled index; with three scenarios and the item missing from
        ' the second, NumberOfSs is 2, NumberInList ends at 1 and both arrays shrink to two
        ' points. If the item is found nowhere they shrink to zero length.
        Dim NumberInList As Integer = -1
        For S As Integer = 0 To SListDecreasing.Count - 1
            Dim Scen As Scenario = SListDecreasing(S)
            Dim WI As WorkItem = Me(Scen)
            If WI IsNot Nothing Then
                NumberInList += 1
                WIPs(NumberInList) = WI.Duration
                DurationProbabilities(NumberInList) = Scen.DurationsProbability
            End If
        Next
        If NumberInList < NumberOfSs Then
            Array.Resize(WIPs, NumberInList + 1)
            Array.Resize(DurationProbabilities, NumberInList + 1)
        End If
        ' A failure to fit the points is not thrown onwards: it is logged as a calculation warning
        ' against the activity's model entity (or none) and the function returns False.
        Try
            RV.DefineTrapeziumFromPointsInCDF(WIPs, DurationProbabilities)
        Catch ex As Exception
            Dim LE As New LogEntry With {.AboutEntity = If(Me.ActivityBaseProps IsNot Nothing, Me.ActivityBaseProps.ModelEntity, Nothing), .EntryType = LogEntry.EntryTypes.Calculation_Warning, .TextOfEntry = "Error in WorkItem duration distribution. Details = " & ex.Message}
            LE.WriteAndClear()
            Return False
        End Try
        ' A fit that returns without error but yields a NaN mean or standard deviation is logged
        ' and reported as False in the same way.
        If Double.IsNaN(RV.Mean) Or Double.IsNaN(RV.SD) Then
            Dim LE As New LogEntry With {.AboutEntity = If(Me.ActivityBaseProps IsNot Nothing, Me.ActivityBaseProps.ModelEntity, Nothing), .EntryType = LogEntry.EntryTypes.Calculation_Warning, .TextOfEntry = "Error in WorkItem duration distribution."}
            LE.WriteAndClear()
            Return False
        End If
        Me.m_DurationDistribution = RV
        Return True
    End Function

    Friend ReadOnly Property DurationDistribution As RandomVariable
        Get
            Return Me.m_DurationDistribution
        End Get
    End Property

    ''' <summary>
    ''' Looks up the item with the same Name in another scenario's copy of this sequence. If the
    ''' scenario belongs to this item's model, the same WorkSequence is used; otherwise the sequence
    ''' is found in the scenario's model by name. Because Name follows a linked activity, linked
    ''' items match by activity name. Returns Nothing when the scenario has no properties for the
    ''' sequence or no item of that name.
    ''' </summary>
    Default Friend ReadOnly Property WorkItemInOtherScenario(OtherScenario As Scenario) As WorkItem
        Get
            Dim WSofScenario As WorkSequence

            If OtherScenario.ParentModel Is Me.ParentSequenceProperties.WorkSequence.ParentModel Then
                WSofScenario = Me.ParentSequenceProperties.WorkSequence
            Else
                WSofScenario = OtherScenario.ParentModel.WorkSequenceFoundFromName(Me.ParentSequenceProperties.WorkSequence.Name, True)
            End If

            Dim ActOfScenario As WorkSequenceProperties = WSofScenario(OtherScenario)
            If ActOfScenario IsNot Nothing Then
                For Each WI As WorkItem In ActOfScenario.WorkItems
                    If WI.Name = Me.Name Then Return WI
                Next
            End If
            Return Nothing
        End Get
    End Property

    Public Property Duration() As Double
        Get
            Return Me.m_Duration
        End Get
        Set(ByVal Value As Double)
            ' Recalculation runs only when the raw value differs, and negatives are stored as 0;
            ' e.g. setting -3 on a 5-day item stores 0 and recalculates. A parent sequence is
            ' required.
            If Value <> Me.m_Duration Then
                If Value < 0 Then
                    Me.m_Duration = 0
                Else
                    Me.m_Duration = Value
                End If
                Me.m_ParentSequenceProperties.CalculateDates()
            End If
        End Set
    End Property

    Public Property FixedCostElement As Double
        Get
            Return Me.m_FixedCostElement
        End Get
        Set(value As Double)
            Me.m_FixedCostElement = value
        End Set
    End Property

    Public ReadOnly Property TotalCost() As Double
        Get
            ' A detached item costs nothing; otherwise the cost is the fixed part plus duration
            ' times the sequence's daily rate, e.g. 50000 + 10 days × 20000 = 250000.
            If Me.ParentSequenceProperties Is Nothing Then
                Return 0
            End If
            Return Me.FixedCostElement + Me.Duration * Me.ParentSequenceProperties.CostsPerDay
        End Get
    End Property

    Public ReadOnly Property Project() As FUTURE.Project
        Get
            Return Nothing
        End Get
    End Property

    Public Property ParentSequenceProperties() As WorkSequenceProperties
        Get
            Return Me.m_ParentSequenceProperties
        End Get
        Set(ByVal Value As WorkSequenceProperties)
            Me.m_ParentSequenceProperties = Value
        End Set
    End Property

    Public Property ActivityBaseProps() As ActivityBaseProperties
        Get
            Return Me.m_ActivityBaseProps
        End Get
        Set(ByVal Value As ActivityBaseProperties)
            ' Every check runs before any state changes, so a rejected value leaves the links and
            ' name registration as they were. Rejected are Node properties (exact type), activity
            ' properties already assigned to a work item, and an activity inside an ActivityGroup.
            If Value Is Me.m_ActivityBaseProps Then Exit Property
            If Not Value Is Nothing Then
                If Value.GetType Is GetType(FUTURE.Node) Then
                    Throw New ApplicationException(Value.Name & " - a Node cannot be put into a Work Sequence. Please contact the vendor - tel +44 20 7946 0000 or email support@vendor.example. ")
                End If
                If Value.ImplementationWork IsNot Nothing Then
                    Throw New ApplicationException("Activity '" & Value.ActivityBase.Name & "' already belongs to work/drilling sequence '" & Value.ImplementationWork.ParentSequenceProperties.WorkSequence.Name & "'.")
                End If
                If GetType(FUTURE.Activity).IsAssignableFrom(Value.ActivityBase.GetType) Then 'i.e. not a budget
                    Dim A As FUTURE.Activity = Value.ActivityBase
                    If A.ActivityGroup IsNot Nothing Then
                        Throw New ApplicationException("Activity '" & Value.ActivityBase.Name & "' belongs to an ActivityGroup and so cannot be placed itself in a WorkSequence. ")
                    End If
                End If
            End If
            ' Leaving a linked activity clears that activity's back-link; leaving free naming
            ' removes this item from OtherWorkItems, so the item is not left registered in both
            ' ways.
            If Me.m_ActivityBaseProps IsNot Nothing Then
                'the work item is no longer drilling that well, so its name is not obtained from the well/planned change
                Me.m_ActivityBaseProps.ImplementationWork = Nothing
            Else
                Me.ParentSequenceProperties.ParentModel.OtherWorkItems.Remove(Me)
            End If
            ' Setting Nothing revives the stored m_Name, which goes through NameCheck again before
            ' rejoining OtherWorkItems. A non-Nothing value gets a back-link to this item, which
            ' is what makes a later assignment of the same activity to another item throw.
            Me.m_ActivityBaseProps = Value
            If Me.m_ActivityBaseProps Is Nothing Then
                'so its name is now managed by this WorkItem 
                Me.ParentSequenceProperties.ParentModel.NameCheck(Me.m_Name, Nothing, True)
                Me.ParentSequenceProperties.ParentModel.OtherWorkItems.Add(Me)
            Else
                Me.m_ActivityBaseProps.ImplementationWork = Me

            End If
        End Set
    End Property


    Public Property Name() As String
        Get
            ' A linked item always reports the activity's name, so m_Name only matters while
            ' unlinked.
            If Not Me.m_ActivityBaseProps Is Nothing Then Return Me.m_ActivityBaseProps.ActivityBase.Name
            Return Me.m_Name
        End Get
        Set(ByVal Value As String)
            ' Linked items cannot be renamed. For an attached free item, the new name is checked
            ' and OtherWorkItems is told before m_Name changes, while Me.Name still gives the old
            ' name; a detached item just stores the value.
            If Not m_ActivityBaseProps Is Nothing Then
                Throw New ApplicationException("A work item that is drilling a well or implementing a planned change takes the name of the well or change. You cannot set a different name.")
            End If
            If Value <> Me.m_Name Then
                If Not Me.m_ParentSequenceProperties Is Nothing Then
                    Me.m_ParentSequenceProperties.WorkSequence.ParentModel.NameCheck(Value, Me, True)
                    Me.m_ParentSequenceProperties.WorkSequence.ParentModel.OtherWorkItems.UpdateKeyPriorToNameChange(Me, Value)
                End If
                Me.m_Name = Value
            End If
        End Set
    End Property


    Public ReadOnly Property IsThisTheLastItemInSequence As Boolean
        Get
            With Me.ParentSequenceProperties.WorkItems
                If .Last Is Me Then
                    Return True
                Else
                    Return False
                End If
            End With
        End Get
    End Property

    Public ReadOnly Property CurrentPlaceInSequence As Integer
        Get
            With Me.ParentSequenceProperties.WorkItems
                ' The search is by reference, so items with equal names are told apart; an item
                ' missing from its parent's list raises error 7000 instead of returning.
                For I As Integer = 0 To .Count - 1
                    If .Item(I) Is Me Then
                        Return I
                    End If
                Next
            End With
            Err.Raise(7000, "FUTURE.WorkItem.Move", Me.Name & " not found in its parent sequence " & Me.ParentSequenceProperties.WorkSequence.Name)
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Reorders WorkItems such that the current WorkItem comes directly before AnotherItem.
    ''' </summary>
    ''' <param name="AnotherItem">WorkItem that is to directly come after this one.</param>
    ''' <remarks>WorkItems other than the current WorkItem are unaffected in their sequence.</remarks>
    Public Sub InsertBefore(ByVal AnotherItem As WorkItem)
        Dim NewIndexOfMe As Integer
        ' When both items share a sequence and this one is earlier, removing it in MoveTo shifts
        ' AnotherItem down one place, hence the -1. E.g. in A, B, C, D, B.InsertBefore(D) targets
        ' index 2, giving A, C, B, D; D.InsertBefore(B) targets index 1, giving A, D, B, C.
        If AnotherItem.ParentSequenceProperties Is Me.ParentSequenceProperties And Me.CurrentPlaceInSequence < AnotherItem.CurrentPlaceInSequence Then
            NewIndexOfMe = AnotherItem.CurrentPlaceInSequence - 1
        Else
            NewIndexOfMe = AnotherItem.CurrentPlaceInSequence
        End If
        Me.MoveTo(NewIndexOfMe, AnotherItem.ParentSequenceProperties)
    End Sub

    ''' <summary>
    ''' Reorders WorkItems such that the current WorkItem comes directly after AnotherItem.
    ''' </summary>
    ''' <param name="AnotherItem">WorkItem that is to directly come before this one.</param>
    ''' <remarks>WorkItems other than the current WorkItem are unaffected in their sequence.</remarks>
    Public Sub InsertAfter(ByVal AnotherItem As WorkItem)
        Dim NewIndexOfMe As Integer
        ' The same shift as in InsertBefore applies: in A, B, C, D, B.InsertAfter(C) targets index
        ' 2, which after B is removed lands it right after C, giving A, C, B, D; otherwise the
        ' target is one past AnotherItem.
        If AnotherItem.ParentSequenceProperties Is Me.ParentSequenceProperties And Me.CurrentPlaceInSequence < AnotherItem.CurrentPlaceInSequence Then
            NewIndexOfMe = AnotherItem.CurrentPlaceInSequence
        Else
            NewIndexOfMe = AnotherItem.CurrentPlaceInSequence + 1
        End If
        Me.MoveTo(NewIndexOfMe, AnotherItem.ParentSequenceProperties)
    End Sub

    ''' <summary>
    ''' A different non-Nothing sequence first takes this item through its AddExistingWorkItem; the
    ''' list reordered below is then that of this item's current parent. Indexes count in the list
    ''' after this item is removed: negatives clamp to 0 and anything past the end appends, e.g.
    ''' moving the second of four items to 10 puts it last. An unchanged index causes no reorder and
    ''' no date recalculation.
    ''' </summary>
    Public Sub MoveTo(NewIndex As Integer, NewParentSequenceProps As WorkSequenceProperties)
        If Not NewParentSequenceProps Is Nothing Then
            If Not NewParentSequenceProps Is Me.ParentSequenceProperties Then
                NewParentSequenceProps.AddExistingWorkItem(Me)
            End If
        End If

        Dim WL As List(Of WorkItem) = Me.m_ParentSequenceProperties.WorkItems
        Dim OldIndex As Integer = Me.CurrentPlaceInSequence
        If NewIndex < 0 Then NewIndex = 0
        If NewIndex <> OldIndex Then
            WL.Remove(Me) 'remove the instance where it currently is
            'and add the instance remembered above in the correct spot
            If NewIndex <= WL.Count Then
                WL.Insert(NewIndex, Me)
            Else
                WL.Add(Me)
            End If
            WL = Nothing
            Me.m_ParentSequenceProperties.CalculateDates()
        End If
    End Sub

    ''' <summary>
    ''' A relative move through MoveTo, so moving too far either way stops at the first or last
    ''' place; NumberOfPlaces itself is not changed despite ByRef.
    ''' </summary>
    Public Sub Move(ByRef NumberOfPlaces As Integer)
        Me.MoveTo(Me.CurrentPlaceInSequence + NumberOfPlaces, Me.ParentSequenceProperties)
    End Sub

    Public Sub CopySettingsTo(AnotherWorkItem As WorkItem)
        ' The activity is re-linked only across sequences, because within one sequence the
        ' activity already belongs to this item and the setter would reject it. The link is found
        ' by activity name in the target's scenario; a source with no activity leaves the target's
        ' link as it is.
        If Me.ParentSequenceProperties IsNot AnotherWorkItem.ParentSequenceProperties Then
            If Not Me.ActivityBaseProps Is Nothing Then
                AnotherWorkItem.ActivityBaseProps = AnotherWorkItem.ParentSequenceProperties.ParentScenario.ActivityBasePropertiesFoundFromName(Me.ActivityBaseProps.ActivityBase.Name)
            End If
        End If
        ' Duration goes through its setter and so recalculates the target sequence's dates; dates,
        ' constraints and chart index are not copied.
        AnotherWorkItem.Duration = Me.Duration
        AnotherWorkItem.Remarks = Me.Remarks
        AnotherWorkItem.FixedCostElement = Me.FixedCostElement
        AnotherWorkItem.ItemColor = Me.ItemColor
    End Sub

    Public Enum WorkItemTypes
        Well
        Change
        Curb
        ActivityGroup
        Other
    End Enum

    ''' <summary>
    ''' The mapping is by exact runtime type; any other activity properties type throws, and an
    ''' unlinked item is Other.
    ''' </summary>
    Public ReadOnly Property WorkItemType As WorkItemTypes
        Get
            If Me.ActivityBaseProps IsNot Nothing Then
                Select Case Me.ActivityBaseProps.GetType
                    Case GetType(WellProperties)
                        Return WorkItemTypes.Well
                    Case GetType(PlannedChangeProperties)
                        Return WorkItemTypes.Change
                    Case GetType(CurbProperties)
                        Return WorkItemTypes.Curb
                    Case GetType(ActivityGroupProperties)
                        Return WorkItemTypes.ActivityGroup
                    Case Else
                        Throw New ApplicationException("Unexpected WorkItemType. Please contact the vendor - tel +44 20 7946 0000 or email support@vendor.example. ")
                End Select
            Else
                Return WorkItemTypes.Other
            End If
        End Get
    End Property

    Public Property Remarks As String
        Get
            Return m_Remarks
        End Get
        Set(value As String)
            m_Remarks = value
        End Set
    End Property

    ''' <summary>
    ''' The field names here must match those set in WritePropertiesToDatabase; fields given no type
    ''' use SqlInsertion's default.
    ''' </summary>
    Friend Shared Function GetSqlInsertion(ForDatabase As FUTUREDatabase) As SqlInsertion
        Dim SI As New SqlInsertion(ForDatabase) With {.TableName = "WorkItems"}
        SI.AddField("Run")
        SI.AddField("WorkItemName")
        SI.AddField("WorkType")
        SI.AddField("Sequence")
        SI.AddField("Cost", , FutureDataType.ftdouble)
        SI.AddField("Duration", , FutureDataType.ftdouble)
        SI.AddField("StartDate", , FutureDataType.ftDate)
        SI.AddField("FinishDate", , FutureDataType.ftDate)
        SI.AddField("Remarks", , FutureDataType.ftMemo)
        SI.AddField("ItemColor")
        Return SI
    End Function

    Friend Sub WritePropertiesToDatabase(Database As FUTUREDatabase, RunID As String)
        ' Reuses the database's shared insertion object, setting every field for this item before
        ' the row is submitted to its group.
        Dim SI As SqlInsertion = Database.SqlInsertionForWorkItems
        SI.ChangeValue("Run", RunID)
        SI.ChangeValue("WorkItemName", Me.Name)
        SI.ChangeValue("WorkType", Me.WorkItemType.ToString)
        SI.ChangeValue("Sequence", Me.ParentSequenceProperties.WorkSequence.Name)
        ' The Cost column receives only FixedCostElement, not TotalCost, and
        ' ReadPropertiesFromRecordSet reads it back as the fixed part.
        SI.ChangeValue("Cost", Me.FixedCostElement)
        SI.ChangeValue("Duration", Me.Duration)
        SI.ChangeValue("StartDate", Me.StartDate)
        SI.ChangeValue("FinishDate", Me.FinishDate)
        SI.ChangeValue("Remarks", Me.Remarks)
        ' ColorTranslator.ToHtml writes named colours by name and others as #RRGGBB;
        ' ReadPropertiesFromRecordSet reads this string back.
        SI.ChangeValue("ItemColor", System.Drawing.ColorTranslator.ToHtml(ItemColor))
        SI.SubmitCurrentValuesToGroup()
    End Sub

    ''' <summary>
    ''' Precondition: ParentSequenceProperties must be set. The stored name is first tried as
    ''' activity properties in the parent scenario, and only if none is found is it stored as the
    ''' item's own name. This order is required because the Name setter throws for linked items. The
    ''' link itself can throw if that activity already belongs to another work item.
    ''' </summary>
    Friend Sub ReadPropertiesFromRecordSet(RS As FutureRecordSet)
        Dim Nme As String = RemoveDBNullsFromString(RS.Fields("WorkItemName").Value, "")
        Me.ActivityBaseProps = Me.ParentSequenceProperties.ParentScenario.ActivityBasePropertiesFoundFromName(Nme)
        If Not Me.ActivityBaseProps Is Nothing Then 'this work item has a well or planned change as its activity.
            'Nothing to copy over (yet)
        Else
            Me.Name = Nme
        End If
        Me.Duration = Utilities.RemoveDBNulls(RS.Fields("Duration").Value, 0)
        Me.FixedCostElement = RemoveDBNulls(RS.Fields("Cost").Value, 0)
        ' A row with zero duration but both dates present derives the duration in days from them,
        ' e.g. a finish ten and a half days after the start gives 10.5.
        If Me.Duration = 0 And Not IsDBNull(RS.Fields("FinishDate").Value) And Not IsDBNull(RS.Fields("StartDate").Value) Then
            Me.Duration = Utilities.RemoveDBNullsFromDate(RS.Fields("FinishDate").Value, #1/1/1900#).ToOADate - Utilities.RemoveDBNullsFromDate(RS.Fields("StartDate").Value, #1/1/1900#).ToOADate
        End If
        If Me.Duration < 0 Then
            Me.Duration = 0
        End If
        ' A missing colour restores Color.Empty, so the chart colour falls back to the activity
        ' type.
        Me.ItemColor = RemoveDBNullsFromHTMLColorString(RS.Fields("ItemColor").Value, Color.Empty)
        Me.Remarks = RemoveDBNullsFromString(RS.Fields("Remarks").Value, "")
    End Sub

End Class
