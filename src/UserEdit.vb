' Records reversible user edits to a model's entities as a tree: a top-level edit registers in the
' parent model's UserEdits list, and each sub-edit attaches to its parent edit's LowerEdits. When
' an edit is built for an entity, that entity's current properties are written to the undo
' database under the edit's GUID, and a ScenarioEdit is created for each of its scenario entities.
' Undo restores the edit's own entity first, then undoes its sub-edits newest first, then Delete
' detaches the edit. The model's IsUndoingUserEdits flag stays set through the whole tree, and
' only the top-level edit clears it.
Option Explicit On
Imports FutureUtilities

Public Class UserEdit

    ''' <summary>
    ''' Cleared by Delete, so ParentModel returns Nothing once an edit has been deleted or
    ''' successfully undone.
    ''' </summary>
    Private m_ParentModel As Model
    Public ReadOnly Property ParentModel As Model
        Get
            Return m_ParentModel
        End Get
    End Property

    Private m_ParentEdit As UserEdit
    ''' <summary>
    ''' A new GUID is generated per instance and is the Run key under which this edit's snapshot
    ''' rows are written to and read from the undo database.
    ''' </summary>
    Private m_GUID As String
    Public ReadOnly Property GUID As String
        Get
            Return m_GUID
        End Get
    End Property

    ''' <summary>
    ''' Set only when the edit is built for an entity; Undo_IndividualPortion picks its table and
    ''' lookup method from this type.
    ''' </summary>
    Private m_EntityType As Type
    Public ReadOnly Property EntityType As Type
        Get
            Return m_EntityType
        End Get
    End Property

    ''' <summary>
    ''' Sub-edits in creation order; Undo_GroupPortion walks it backwards, and Delete sets it to
    ''' Nothing.
    ''' </summary>
    Public LowerEdits As New Generic.List(Of UserEdit)
    Public ReadOnly Property ParentEdit As UserEdit
        Get
            Return m_ParentEdit
        End Get
    End Property

    ''' <summary>
    ''' Only edits without a parent are held in the model's UserEdits list; sub-edits are reached
    ''' through their parent's LowerEdits.
    ''' </summary>
    Public ReadOnly Property IsTopLevelEdit As Boolean
        Get
            If Me.ParentEdit Is Nothing Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' True when the edit was built for an entity, False for a group edit that only collects
    ''' sub-edits.
    ''' </summary>
    Private m_HasIndividualEdit As Boolean
    Public ReadOnly Property HasIndividualEdit As Boolean
        Get
            Return m_HasIndividualEdit
        End Get
    End Property

    ''' <summary>
    ''' When True, undo rebuilds a fresh entity under OldObjectName instead of looking up an
    ''' existing one by NewObjectName.
    ''' </summary>
    Public ItemDeleted As Boolean

    ''' <summary>
    ''' OldObjectName is captured at construction; NewObjectName starts equal to it and only differs
    ''' if a caller assigns a new name after a rename.
    ''' </summary>
    Private m_OldObjectName As String = ""
    Private m_NewObjectName As String = ""
    Private m_NewlyCreatedEntityFlag As Boolean = False
    ''' <summary>
    ''' The constructor builds ScenarioEdit objects with this edit as an argument but does not add
    ''' them here itself; Undo_IndividualPortion replays this list in index order.
    ''' </summary>
    Friend ScenarioEdits As New Generic.List(Of ScenarioEdit)
    Public Description As String = ""

    ''' <summary>
    ''' Stamped at construction and shown by ToString; public so a caller can restamp it when the
    ''' edit finishes.
    ''' </summary>
    Public TimeAtEndOfEdit As Date

    ''' <summary>
    ''' Deletes depth first: each sub-edit and scenario edit is deleted before this edit leaves the
    ''' model's list. A sub-edit is not removed from its parent's LowerEdits here; the parent clears
    ''' that list itself.
    ''' </summary>
    Public Sub Delete()
        For Each LowerEdit In LowerEdits
            LowerEdit.Delete()
        Next LowerEdit
        LowerEdits.Clear()
        LowerEdits = Nothing
        If Me.ScenarioEdits IsNot Nothing Then
            For Each SE In Me.ScenarioEdits
                SE.Delete()
            Next SE
            Me.ScenarioEdits = Nothing
        End If
        ' Must run before m_ParentModel is cleared below, because the removal goes through
        ' ParentModel.
        If Me.IsTopLevelEdit Then
            Me.ParentModel.UserEdits.Remove(Me)
        End If

        m_ParentModel = Nothing

    End Sub

    ''' <summary>
    ''' Flushes the queued inserts in the undo database in one call, so several snapshots can be
    ''' submitted as a group.
    ''' </summary>
    Friend Sub SubmitGroupToDbForUndoChanges()
        FutureApp.DBForUndoChanges.SubmitAllSqlInsertions()
    End Sub

    ''' <summary>
    ''' m_ParentEdit must be assigned before IsTopLevelEdit is read, since that property decides
    ''' which list the edit joins. The edit is registered before the snapshot is written.
    ''' </summary>
    Private Sub New(ByVal Parent_Model As Model, ByVal EntityToBeEdited As EntityInModel, ByVal Parent_Edit As UserEdit, ByVal Descript As String)
        m_GUID = System.Guid.NewGuid.ToString
        Me.TimeAtEndOfEdit = Now
        m_ParentModel = Parent_Model
        m_ParentEdit = Parent_Edit
        If Me.IsTopLevelEdit Then
            Me.ParentModel.UserEdits.Add(Me)
        Else
            Me.ParentEdit.LowerEdits.Add(Me)
        End If
        If EntityToBeEdited IsNot Nothing Then
            m_HasIndividualEdit = True
            m_EntityType = EntityToBeEdited.GetType
            m_OldObjectName = EntityToBeEdited.Name
            ' With both names equal, ToString reports the entity as edited rather than renamed
            ' unless a caller later changes NewObjectName.
            Me.NewObjectName = Me.OldObjectName
            ' Snapshot of the entity's properties before the user changes it, keyed by this edit's
            ' GUID so Undo can select exactly these rows.
            EntityToBeEdited.WritePropertiesToDatabase(FutureApp.DBForUndoChanges, Me.GUID)
            For Each ScenarioEntity In EntityToBeEdited.ScenarioEntities
                Dim SE As New ScenarioEdit(ScenarioEntity, Me)
            Next ScenarioEntity
        Else
            m_HasIndividualEdit = False
        End If
        Me.Description = Descript
    End Sub

    ''' <summary>
    ''' Group edit: no entity snapshot and no parent, so it joins the model's UserEdits and collects
    ''' sub-edits added later.
    ''' </summary>
    Friend Sub New(ByVal Parent_Model As Model, ByVal Descript As String)
        Me.New(Parent_Model, Nothing, Nothing, Descript)
    End Sub

    ''' <summary>
    ''' Top-level edit for one entity; the model is taken from the entity itself.
    ''' </summary>
    Friend Sub New(ByVal EntityToBeEdited As EntityInModel)
        Me.New(EntityToBeEdited.ParentModel, EntityToBeEdited, Nothing, "User edit of " & EntityToBeEdited.Name)
    End Sub

    ''' <summary>
    ''' Sub-edit for one entity, appended to Parent_Edit.LowerEdits rather than to the model's list.
    ''' </summary>
    Friend Sub New(ByVal EntityToBeEdited As EntityInModel, ByVal Parent_Edit As UserEdit)
        Me.new(EntityToBeEdited.ParentModel, EntityToBeEdited, Parent_Edit, "Sub-edit of " & EntityToBeEdited.Name)
    End Sub

    ''' <summary>
    ''' A non-empty Description always wins; the name-based wording is used only when Description is
    ''' empty. For example, with Description "", OldObjectName "W1" and NewObjectName "W2", the
    ''' result is "W1 renamed W2 and edited at " followed by the long-time format of
    ''' TimeAtEndOfEdit.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim Prefix As String
        If Me.Description <> "" Then
            Prefix = Me.Description
        ElseIf HasIndividualEdit Then
            If Me.NewlyCreatedEntityFlag Then
                Prefix = Me.NewObjectName & " created"
            ElseIf Me.ItemDeleted Then
                Prefix = Me.OldObjectName & " deleted"
            ElseIf Me.OldObjectName = Me.NewObjectName Then
                Prefix = Me.OldObjectName & " edited"
            Else
                Prefix = Me.OldObjectName & " renamed " & Me.NewObjectName & " and edited"
            End If
        Else
            ' An edit with no entity and no description is labelled as a group edit.
            Prefix = "Group edit"
        End If
        Return Prefix & " at " & Format(Me.TimeAtEndOfEdit, "Long Time")
    End Function

    Public Property NewlyCreatedEntityFlag() As Boolean
        Get
            Return m_NewlyCreatedEntityFlag
        End Get
        Set(value As Boolean)
            m_NewlyCreatedEntityFlag = value
        End Set
    End Property
    Public ReadOnly Property OldObjectName() As String
        Get
            Return m_OldObjectName
        End Get
    End Property

    Public Property NewObjectName() As String
        Get
            Return m_NewObjectName
        End Get
        Set(value As String)
            m_NewObjectName = value
        End Set
    End Property

    ''' <summary>
    ''' Sub-edits also set the undo flag to True, but only the top-level edit clears it, so it stays
    ''' set until the whole tree has been undone. On success the edit deletes itself, which removes
    ''' a top-level edit from the model's list.
    ''' </summary>
    Public Sub Undo()
        Try
            Me.ParentModel.IsUndoingUserEdits = True
            If Me.HasIndividualEdit Then Undo_IndividualPortion()
            Undo_GroupPortion()
            If Me.IsTopLevelEdit Then
                Me.ParentModel.IsUndoingUserEdits = False
            End If
            Me.Delete()
        Catch ex As Exception
            ' After any failure the model's whole undo list is emptied and the flag is reset
            ' before a wrapped exception is thrown. A failing sub-edit goes through this path
            ' first, and its parent's Undo then catches and wraps the exception again.
            Me.ParentModel.UserEdits.Clear()
            If Me.IsTopLevelEdit Then
                Me.ParentModel.IsUndoingUserEdits = False
            End If
            Throw New ApplicationException("An unexpected error has arisen with undoing '" & Me.ToString & "'. NB - The whole 'Undo' list for this Model has just been cleared." & "Please contact support - tel +00 00 0000 0000 or email support@vendor.example. ", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Sub-edits are undone newest first, so a later change is reversed before an earlier one it
    ''' may rely on. Each sub-edit deletes itself, but because it is not top level that does not
    ''' remove it from this list, hence the Clear afterwards.
    ''' </summary>
    Private Sub Undo_GroupPortion()
        Dim i As Integer
        Dim CountOfLowerEdits As Integer = Me.LowerEdits.Count
        If CountOfLowerEdits > 0 Then
            For i = CountOfLowerEdits - 1 To 0 Step -1
                Me.LowerEdits(i).Undo()
            Next i
            Me.LowerEdits.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Chooses the undo table and the target entity from EntityType. A deleted entity is rebuilt
    ''' under its old name, and any other entity is found by its current name, NewObjectName. Every
    ''' query selects only rows whose Run equals this edit's GUID.
    ''' </summary>
    Public Sub Undo_IndividualPortion()
        Dim returnEntity As EntityInModel = Nothing
        Dim SQLstring As String = Nothing
        If Me.EntityType Is GetType(Well) Then
            SQLstring = "SELECT * FROM GUIWells WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New Well(Me.ParentModel.ActiveNetwork.HeadNode, Me.ParentModel.ActiveReservoir, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.WellSegmentFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(Reservoir) Then
            SQLstring = "SELECT * FROM GUIReservoirs WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New Reservoir(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.ReservoirFoundFromName(Me.NewObjectName, True)
            End If

        ElseIf Me.EntityType Is GetType(Node) Then
            SQLstring = "SELECT * FROM GUIPlatforms WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New Node(Me.ParentModel, Me.OldObjectName, Me.ParentModel.UseGUIs)
            Else
                returnEntity = Me.ParentModel.NodeFoundFromName(Me.NewObjectName, False, True)
            End If

        ElseIf Me.EntityType Is GetType(WorkSequence) Then
            SQLstring = "SELECT * FROM WorkSequences WHERE  Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New WorkSequence(Me.ParentModel, Me.OldObjectName, False)
            Else
                returnEntity = Me.ParentModel.WorkSequenceFoundFromName(Me.NewObjectName, True)
            End If

        ElseIf Me.EntityType Is GetType(PlannedChange) Then
            SQLstring = "SELECT * FROM GUIPlannedChanges WHERE  Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New PlannedChange(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.PlannedChangeFoundFromName(Me.NewObjectName, True)
            End If

        ElseIf Me.EntityType Is GetType(Curb) Then
            SQLstring = "SELECT * FROM Curbs WHERE  Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New Curb(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.CurbFoundFromName(Me.NewObjectName, True)
            End If

        ElseIf Me.EntityType Is GetType(ActivityGroup) Then
            SQLstring = "SELECT * FROM ActivityGroups WHERE  Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New ActivityGroup(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.ActivityGroupFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(RecurrentPayment) Then
            SQLstring = "SELECT * FROM RecurrentPayments WHERE  Run = '" & Me.GUID & "'"

            If Me.ItemDeleted Then
                returnEntity = New RecurrentPayment(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.RecurrentPaymentFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(Network) Then
            SQLstring = "SELECT * FROM GUINetworks WHERE  Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New Network(Me.ParentModel, Me.OldObjectName, Network.NetworkTypeList.ftProduction)
            Else
                returnEntity = Me.ParentModel.NetworkFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(Project) Then
            ' Project rows are read in IndexNumber order so the restored order follows the saved
            ' order.
            SQLstring = "SELECT * FROM Projects WHERE  Run = '" & Me.GUID & "' ORDER by IndexNumber"
            If Me.ItemDeleted Then
                returnEntity = New Project(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.ProjectFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(ProjectGroup) Then
            SQLstring = "SELECT * FROM ProjectGroups WHERE  Run = '" & Me.GUID & "' ORDER by IndexNumber"
            If Me.ItemDeleted Then
                returnEntity = New ProjectGroup(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.ProjectGroupFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(ReportingGroup) Then
            ' For reporting groups only the distinct GroupLabel and Id pairs are read, sorted by
            ' GroupLabel.
            SQLstring = "SELECT DISTINCT GroupLabel, Id FROM ReportingGroup WHERE  Run = '" & Me.GUID & "' ORDER BY GroupLabel"
            If Me.ItemDeleted Then
                returnEntity = New ReportingGroup(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.ReportingGroupFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(HCField) Then
            SQLstring = "SELECT * FROM GUIHCFields WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New HCField(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.HCFieldFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(SpreadsheetCalculation) Then
            SQLstring = "SELECT * FROM SpreadsheetCalculations WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New SpreadsheetCalculation(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.SpreadsheetCalculationFoundFromName(Me.NewObjectName, True)
            End If

        ElseIf Me.EntityType Is GetType(SpreadsheetInput) Then
            SQLstring = "SELECT * FROM SpreadsheetInputs WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                ' A rebuilt spreadsheet input is attached to the model's first spreadsheet
                ' calculation; the same pattern is used for outputs below.
                returnEntity = New SpreadsheetInput(Me.ParentModel.SpreadsheetCalculations(0), Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.SpreadsheetInputFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(SpreadsheetOutput) Then
            SQLstring = "SELECT * FROM SpreadsheetOutputs WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New SpreadsheetOutput(Me.ParentModel.SpreadsheetCalculations(0), Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.SpreadsheetOutputFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(Categorisation) Then
            SQLstring = "SELECT * FROM Categorisations WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New Categorisation(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.CategorisationFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(SpreadsheetExport) Then
            SQLstring = "SELECT * FROM SpreadsheetExports WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                ' A rebuilt spreadsheet export is attached to the model's first forecast
                ' definition.
                returnEntity = New SpreadsheetExport(Me.ParentModel.ForecastDefinitions(0), Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.SpreadsheetExportFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(InterTankFlow) Then
            SQLstring = "SELECT * FROM InterTankFlows WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New InterTankFlow(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.InterTankFlowFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(MapLabel) Then
            SQLstring = "SELECT * FROM GUIMapLabels WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New MapLabel(CType(Me.ParentModel.MyReservoirsContainer, IEntityWithMapGUI), Me.OldObjectName, Nothing)
            Else
                returnEntity = Me.ParentModel.MapLabelFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(MapContainerLabel) Then
            SQLstring = "SELECT * FROM GUIMapContainerLabels WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New MapContainerLabel(CType(Me.ParentModel.MyReservoirsContainer, IEntityWithMapGUI), Me.OldObjectName, Nothing)
            Else
                returnEntity = Me.ParentModel.MapContainerFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(ReservoirsContainer) Then
            SQLstring = "SELECT * FROM GUIReservoirsContainers WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                ' A reservoirs container is rebuilt without a name argument, unlike the other
                ' deleted entities.
                returnEntity = New ReservoirsContainer(Me.ParentModel)
            Else
                returnEntity = Me.ParentModel.ReservoirsContainerFoundFromName(Me.NewObjectName, True)
            End If
        ElseIf Me.EntityType Is GetType(Connector) Then
            SQLstring = "SELECT * FROM Connectors WHERE Run = '" & Me.GUID & "'"
            If Me.ItemDeleted Then
                returnEntity = New Connector(Me.ParentModel, Me.OldObjectName)
            Else
                returnEntity = Me.ParentModel.ConnectorFoundFromName(Me.NewObjectName, True)
            End If
        Else
            ' For any type not listed above, only a warning is logged; SQLstring and returnEntity
            ' stay Nothing.
            WriteToLog("Undo not yet supported for entities of type " & Me.EntityType.ToString & ". ", False, Me.ParentModel, LogEntry.EntryTypes.Calculation_Warning)
        End If
        ' Undoing a creation means deleting the entity, passing this edit along; no properties are
        ' read back in that case.
        If Me.NewlyCreatedEntityFlag = True Then
            returnEntity.Delete(Me)
        Else
            ' The recordset is closed in the Finally block even if reading the properties throws.
            Dim UndoRecSet As FutureRecordSet = FutureApp.DBForUndoChanges.OpenReadOnlyRecordSet(SQLstring)
            Try
                returnEntity.ReadPropertiesFromRecordSet(UndoRecSet, Me.GUID, FutureApp.DBForUndoChanges)
            Finally
                UndoRecSet.Close()
            End Try
            ' Scenario edits are replayed in list order against the restored entity, after its own
            ' properties have been read back.
            For i As Integer = 1 To Me.ScenarioEdits.Count
                Me.ScenarioEdits.Item(i - 1).Undo(returnEntity)
            Next i
            ' Completion events are raised only after the entity and its scenario data have both
            ' been restored.
            returnEntity.RaiseUserActionCompletionEvents(Me)
        End If
    End Sub

    ''' <summary>
    ''' Only a top-level edit gains a sub-edit here; on a sub-edit the call does nothing. The new
    ''' sub-edit snapshots the entity and appends itself to LowerEdits in its constructor, so the
    ''' local variable is not needed afterwards.
    ''' </summary>
    Public Sub AddIndividualEdit(ByVal EntityToBeEdited As EntityInModel)
        If Me.IsTopLevelEdit Then
            Dim SubEdit As New UserEdit(EntityToBeEdited, Me)
        End If
    End Sub


End Class
