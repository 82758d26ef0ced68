' Base for elements that belong to one Model. Each keeps a name, an Id that is unique in the model
' ignoring case, remarks, and one EntityInScenario per scenario of the parent model. The
' parameterised constructor checks the name and the licence cap, registers the entity in its type
' collection, in Entities and in the Id index, then builds its scenario entities. Delete undoes
' this in a fixed order, and CopySettingsTo pushes settings into another entity by matching
' scenario entities. Clipboard and paste state lives on the main form, and subclasses supply the
' collection, delete cleanup, scenario entity creation and paste behaviour.
Partial Public MustInherit Class EntityInModel

    Inherits Entity

    ''' <summary>
    ''' Starts as an empty builder, so RemarksAsSingleLineString works before any remarks are
    ''' assigned.
    ''' </summary>
    Private m_Remarks As New System.Text.StringBuilder
    ''' <summary>
    ''' The parameterised constructor sets this to an empty list and fills it when
    ''' HasScenarioProperties is True. Delete sets it to Nothing.
    ''' </summary>
    Protected m_ScenarioEntities As List(Of EntityInScenario)
    ''' <summary>
    ''' When True, Delete records no undo edit, just as while the parent model is undoing user
    ''' edits.
    ''' </summary>
    Friend OmitUndoWhenDeleting As Boolean = False
    Protected m_UserEditSpecificallyForDeletingThisEntity As UserEdit
    Private m_Name As String
    Protected WithEvents m_ParentModel As Model
    ''' <summary>
    ''' Cached counterpart of this entity in the model that owns the forecast run. It is filled
    ''' lazily by name and type, or set directly by CopySettingsTo.
    ''' </summary>
    Private m_MeInParentModel_ForEntityInForecastRun As EntityInModel
    ''' <summary>
    ''' Set at the start of Delete, before the approval checks, so it is already True if those
    ''' checks throw.
    ''' </summary>
    Private m_IsBeingDeleted As Boolean = False
    ''' <summary>
    ''' Limit checked by the constructor under a Community licence. With 25 entities already in
    ''' CollectionOfParentModel, creating a 26th throws.
    ''' </summary>
    Public Const MAX_COUNT_WITH_COMMUNITY_LICENCE As Integer = 25
    Private m_Id As String

    Public Event UserActionCompleted(ByVal sender As Object, ByVal e As FutureEventArgs)
    Public Event UserActionCompleting(ByVal sender As Object, ByVal e As FutureEventArgs)

    ''' <summary>
    ''' The parent model's type-specific list holding this entity, or Nothing. Both the add and
    ''' remove helpers skip it when Nothing but always use ParentModel.Entities.
    ''' </summary>
    Friend MustOverride ReadOnly Property CollectionOfParentModel As IList

    ''' <summary>
    ''' Subclass cleanup called by Delete after the Id leaves the index and before scenario entities
    ''' are deleted. Exceptions it throws are reported and deletion carries on.
    ''' </summary>
    Protected MustOverride Sub Delete_EntitySpecific()

    ''' <summary>
    ''' Raises no event itself; Delete raises EntityRemoved after calling this.
    ''' </summary>
    Protected Sub RemoveMeFromCollectionOfParentModel()
        If CollectionOfParentModel IsNot Nothing Then
            CollectionOfParentModel.Remove(Me)
        End If
        ParentModel.Entities.Remove(Me)
    End Sub

    ''' <summary>
    ''' The constructor calls this before assigning the Id and scenario entities, so EntityAdded
    ''' handlers see the name but not yet the Id.
    ''' </summary>
    Protected Sub AddMeToCollectionOfParentModel()
        If CollectionOfParentModel IsNot Nothing Then
            CollectionOfParentModel.Add(Me)
        End If
        ParentModel.Entities.Add(Me)
        ParentModel.RaiseEntityAdded(New FutureEventArgs(Me))
    End Sub

    ''' <summary>
    ''' Subclasses return False when they keep no per-scenario properties. That skips scenario
    ''' entity creation, deletion, copying and writing.
    ''' </summary>
    Friend Overridable ReadOnly Property HasScenarioProperties As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The model-wide EntityChanged is raised first, then Completing and Completed on this entity,
    ''' all sharing one args object that carries Trigger.
    ''' </summary>
    Public Overridable Sub RaiseUserActionCompletionEvents(ByVal Trigger As Object)
        Dim EventArgs As New FutureEventArgs(Me)
        EventArgs.Trigger = Trigger

        ParentModel.RaiseEntityChanged(EventArgs)

        RaiseEvent UserActionCompleting(Me, EventArgs)
        RaiseEvent UserActionCompleted(Me, EventArgs)
    End Sub

    ''' <summary>
    ''' For callers that must not fail: any exception from the override or its handlers is caught
    ''' and not rethrown.
    ''' </summary>
    Public Sub RaiseUserActionCompletionEvents_WithExceptionHandling(ByVal Trigger As Object)
        Try
            RaiseUserActionCompletionEvents(Trigger)
        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property IsBeingDeleted As Boolean
        Get
            Return m_IsBeingDeleted
        End Get
    End Property

    ''' <summary>
    ''' Does nothing if already deleted. Otherwise it checks approval, picks an undo edit, drops the
    ''' Id, runs subclass cleanup, deletes scenario entities, submits an undo edit made here,
    ''' removes the entity from its collections, raises EntityRemoved and clears the parent.
    ''' </summary>
    Public Sub Delete(Optional ByVal UserEditForUndo As UserEdit = Nothing)
        Dim UserEditCreatedHere As Boolean = False
        m_IsBeingDeleted = True

        If Not IsDeleted Then
            ' Approval checks and undo recording apply only in an open model that is not a
            ' forecast run. A closing model or a forecast run deletes without either.
            If Not ParentModel.IsClosing And ParentModel.MeAsForecastRun Is Nothing Then
                If ApprovalStatus > ApprovalStates.Working Then
                    Throw New ApplicationException("'" & Name & "' has been '" & ApprovalStatus.ToString & "' and cannot be deleted. Reset the approval level to 'Working' before deleting.")
                End If

                Dim ApprovedEntity As EntityInModel = ApprovedMeOrDependentOrLowerEntity()
                If ApprovedEntity IsNot Nothing Then
                    Throw New ApplicationException("'" & Name & "' has one or more dependent entities (e.g. '" & ApprovedEntity.Name & "') set to '" & ApprovedEntity.ApprovalStatus.ToString & "' and cannot be deleted. Reset the approval levels to 'Working' before deleting.")
                End If

                ' Without a passed edit a new one is made and submitted here. A passed edit whose
                ' NewObjectName equals Name is reused. Any other passed edit becomes the parent of
                ' a new nested edit.
                If Not (ParentModel.IsUndoingUserEdits Or OmitUndoWhenDeleting) Then
                    If UserEditForUndo Is Nothing Then
                        m_UserEditSpecificallyForDeletingThisEntity = New UserEdit(Me)
                        m_UserEditSpecificallyForDeletingThisEntity.Description = "Deletion of " & Name
                        UserEditCreatedHere = True
                    ElseIf UserEditForUndo.NewObjectName = Name Then
                        m_UserEditSpecificallyForDeletingThisEntity = UserEditForUndo
                    Else
                        m_UserEditSpecificallyForDeletingThisEntity = New UserEdit(Me, UserEditForUndo)
                    End If
                    m_UserEditSpecificallyForDeletingThisEntity.ItemDeleted = True
                Else
                    m_UserEditSpecificallyForDeletingThisEntity = Nothing
                End If
            Else
                m_UserEditSpecificallyForDeletingThisEntity = Nothing
            End If

            ' Frees the Id at once. The key is lower case to match how the index is filled;
            ' constructor GUIDs are already lower case.
            ParentModel.EntitiesByLowerCaseIds.Remove(Id.ToLower)

            ' Subclass cleanup errors go to ErrorsFromGUI and do not abort the deletion.
            Try
                Delete_EntitySpecific()
            Catch ex As Exception
                Utilities.ErrorsFromGUI(False, ex, "", Nothing)
            End Try

            If HasScenarioProperties Then
                For Each ScenarioEntity As EntityInScenario In ScenarioEntities
                    ScenarioEntity.Delete()
                Next
            End If

            ' From here ScenarioEntities returns Nothing, and IsDeleted becomes True before the
            ' undo edit is submitted.
            m_ScenarioEntities = Nothing
            m_IsDeleted = True

            ' Only an edit created in this call is submitted here; a passed-in or nested edit is
            ' not.
            If UserEditCreatedHere Then
                m_UserEditSpecificallyForDeletingThisEntity.SubmitGroupToDbForUndoChanges()
            End If

            ' The parent reference is cleared only after EntityRemoved, so handlers can still
            ' reach ParentModel. Afterwards most members that use ParentModel fail on this entity.
            RemoveMeFromCollectionOfParentModel()
            ParentModel.RaiseEntityRemoved(New FutureEventArgs(Me))
            m_ParentModel = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies settings to another entity in the same or another model. The target must be Working
    ''' if it has a parent, is reset to Working before copying, and takes this entity's approval
    ''' settings at the end if it lives in another model.
    ''' </summary>
    Public Overrides Sub CopySettingsTo(ByVal AnotherEntityInRun As Entity)
        Dim AnotherEntity As EntityInModel = CType(AnotherEntityInRun, EntityInModel)
        Dim MyScenarioEntity, OtherScenarioEntity As EntityInScenario

        If AnotherEntity.ParentModel IsNot Nothing AndAlso AnotherEntity.ApprovalStatus <> ApprovalStates.Working Then
            Throw New ApplicationException(AnotherEntity.Name & " in run '" & AnotherEntity.ParentModel.Name & "' has approval status = '" & AnotherEntity.ApprovalStatus.ToString & "' so its properties cannot be changed unless you reset its status to 'Working'")
        End If

        MyBase.CopySettingsTo(AnotherEntityInRun)

        With AnotherEntity
            .ApprovalStatus = ApprovalStates.Working
            If .ParentModel Is ParentModel Then
                ' Within one model, the target's remarks are replaced by a note giving the source
                ' name and the long date, without time.
                .Remarks = New System.Text.StringBuilder("Settings copied from " & Name & " at " & Now.ToLongDateString)
            Else
                ' The Id is copied only when no entity in the target model uses it, ignoring case;
                ' otherwise the target keeps its own Id.
                If Not .ParentModel.EntitiesByLowerCaseIds.ContainsKey(Id.ToLower) Then
                    .Id = Id
                End If
                .Remarks = New System.Text.StringBuilder(Remarks.ToString)
                ' When the target model is a forecast run of this entity's model, the target is
                ' linked straight to this entity, so the name lookup is skipped.
                If AnotherEntity.ParentModel.MeAsForecastRun IsNot Nothing AndAlso AnotherEntity.ParentModel.MeAsForecastRun.ParentModel Is ParentModel Then
                    AnotherEntity.SetMeInParentModel_ForEntityInForecastRun(Me)
                End If
            End If
        End With

        Dim ScenarioName As String
        Dim ScenarioFound As Boolean

        If HasScenarioProperties Then
            ' Mapping mode: each source scenario entity copies to every target scenario entity
            ' whose scenario name is in its ScenariosToMapTo list. Target scenarios nobody maps to
            ' stay unchanged and raise no error.
            If ParentModel.UseScenarioMappingForGUICopy Then
                For Each MyScenarioEntity In ScenarioEntities
                    For Each ScenarioNameToMapTo As String In MyScenarioEntity.ParentScenario.ScenariosToMapTo
                        For Each OtherScenarioEntity In AnotherEntity.ScenarioEntities
                            If ScenarioNameToMapTo = OtherScenarioEntity.ParentScenario.ScenarioName Then
                                MyScenarioEntity.CopySettingsTo(OtherScenarioEntity)
                            End If
                        Next
                    Next
                Next
            Else
                ' Name mode: every target scenario entity needs a source. In a forecast run, each
                ' one is matched against the single scenario name the forecast ran.
                For Each OtherScenarioEntity In AnotherEntity.ScenarioEntities
                    If AnotherEntity.ParentModel.MeAsForecastRun IsNot Nothing Then
                        ScenarioName = AnotherEntity.ScenarioNameUsedInForecast
                    Else
                        ScenarioName = OtherScenarioEntity.ParentScenario.ScenarioName
                    End If

                    ScenarioFound = False
                    For Each MyScenarioEntity In ScenarioEntities
                        ' A source with only one scenario entity feeds every target scenario
                        ' whatever its name. For example, a source holding only "Base" copies into
                        ' target scenarios "Base" and "High".
                        If MyScenarioEntity.ParentScenario.ScenarioName = ScenarioName Or ScenarioEntities.Count = 1 Then
                            ScenarioFound = True
                            MyScenarioEntity.CopySettingsTo(OtherScenarioEntity)
                            Exit For
                        End If
                    Next

                    ' Throws on the first target scenario with no source, after earlier target
                    ' scenarios have already been overwritten.
                    If Not ScenarioFound Then
                        Throw New ApplicationException("Copying settings to '" & AnotherEntity.Name & "'. Unable to find Scenario '" & OtherScenarioEntity.ParentScenario.ScenarioName & "'.")
                    End If
                Next
            End If
        End If

        ' Runs last because the target was reset to Working earlier. In the same model the target
        ' stays Working.
        With AnotherEntity
            If .ParentModel IsNot ParentModel Then
                .ApplyApprovalSettingsFrom(Me)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Exact type test, so subclasses of Well are rejected. Err.Raise throws, so the Return Nothing
    ''' after it is not reached; the same holds for the conversions below.
    ''' </summary>
    Public ReadOnly Property AsWellSegment As Well
        Get
            If Me.GetType Is GetType(Well) Then
                Return CType(Me, Well)
            Else
                Err.Raise(7000, "", "Type conversion error. Contact Evvezo")
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property AsReservoir As Reservoir
        Get
            If Me.GetType Is GetType(Reservoir) Then
                Return CType(Me, Reservoir)
            Else
                Err.Raise(7000, "", "Type conversion error. Contact Evvezo")
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property AsNode As Node
        Get
            ' Unlike the other conversions, this one accepts Node and any subclass of it.
            If GetType(Node).IsAssignableFrom(Me.GetType) Then
                Return CType(Me, Node)
            Else
                Err.Raise(7000, "", "Type conversion error. Contact Evvezo")
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property AsNetwork As Network
        Get
            If Me.GetType Is GetType(Network) Then
                Return CType(Me, Network)
            Else
                Err.Raise(7000, "", "Type conversion error. Contact Evvezo")
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property AsReportingGroup As ReportingGroup
        Get
            If Me.GetType Is GetType(ReportingGroup) Then
                Return CType(Me, ReportingGroup)
            Else
                Err.Raise(7000, "", "Type conversion error. Contact Evvezo")
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property AsProject As Project
        Get
            If Me.GetType Is GetType(Project) Then
                Return CType(Me, Project)
            Else
                Err.Raise(7000, "", "Type conversion error. Contact Evvezo")
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property AsProjectGroup As ProjectGroup
        Get
            If Me.GetType Is GetType(ProjectGroup) Then
                Return CType(Me, ProjectGroup)
            Else
                Err.Raise(7000, "", "Type conversion error. Contact Evvezo")
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property AsRecurrentPayment As RecurrentPayment
        Get
            If Me.GetType Is GetType(RecurrentPayment) Then
                Return CType(Me, RecurrentPayment)
            Else
                Err.Raise(7000, "", "Type conversion error. Contact Evvezo")
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property AsPlannedChange As PlannedChange
        Get
            If Me.GetType Is GetType(PlannedChange) Then
                Return CType(Me, PlannedChange)
            Else
                Err.Raise(7000, "", "Type conversion error. Contact Evvezo")
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property AsWorkSequence As WorkSequence
        Get
            If Me.GetType Is GetType(WorkSequence) Then
                Return CType(Me, WorkSequence)
            Else
                Err.Raise(7000, "", "Type conversion error. Contact Evvezo")
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property AsHCField As HCField
        Get
            If Me.GetType Is GetType(HCField) Then
                Return CType(Me, HCField)
            Else
                ' Same exact type test, but throws ApplicationException directly.
                Throw New ApplicationException("Type conversion error. Contact Evvezo")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Lets any display of the entity show its name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

    Public Overrides ReadOnly Property ParentModel As Model
        Get
            Return m_ParentModel
        End Get
    End Property

    ''' <summary>
    ''' The setter trims the value, rejects blanks, and keeps Ids unique in the model ignoring case.
    ''' For example, renaming "A1" to "B2" while "b2" is indexed throws; otherwise the key "a1" is
    ''' removed and "b2" is added.
    ''' </summary>
    Public Property Id As String
        Get
            Return m_Id
        End Get
        Set(ByVal value As String)
            If String.IsNullOrWhiteSpace(value) Then
                Throw New ApplicationException(Name & " cannot be given a blank ID.")
            End If

            value = Trim(value)
            Dim NewLowerCaseId As String = value.ToLower
            ' Needs m_Id already set, which the parameterised constructor does with a GUID.
            Dim OldLowerCaseId As String = m_Id.ToLower

            ' A change of case only, such as "WellA" to "wella", leaves the index key unchanged,
            ' so only the stored text changes.
            If NewLowerCaseId = OldLowerCaseId Then
                m_Id = value
                Return
            End If

            Dim ExistingEntity As EntityInModel = Nothing
            If ParentModel.EntitiesByLowerCaseIds.TryGetValue(NewLowerCaseId, ExistingEntity) Then
                Throw New ApplicationException(Name & " cannot be given the ID '" & value & "' since this is being used by " & ExistingEntity.GetType.ToString & " '" & ExistingEntity.Name & "' (case-insensitive comparison).")
            End If

            With ParentModel.EntitiesByLowerCaseIds
                If .ContainsKey(OldLowerCaseId) Then
                    .Remove(OldLowerCaseId)
                End If
                m_Id = value
                .Add(NewLowerCaseId, Me)
            End With
        End Set
    End Property

    Public Overrides Property Name As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            value = Trim(value)
            ' Compared after trimming, so setting " X " on an entity named "X" does nothing.
            If value <> m_Name Then
                ParentModel.NameCheck(value, Me, False)
                ' Called while m_Name still holds the old name, after NameCheck has accepted the
                ' new one.
                ParentModel.Entities.UpdateKeyPriorToNameChange(Me, value)
                m_Name = value
                NotifyPropertyChanged("Name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copy and Cut both replace the clipboard with just this entity and record the mode;
    ''' AddToClipboard appends to it.
    ''' </summary>
    Public Sub Copy()
        fMainForm.EntitiesInClipboard.Clear()
        AddToClipboard()
        fMainForm.CutCopyStatus = DatabaseItem.CutCopyStates.ftCopy
    End Sub

    Public Sub Cut()
        fMainForm.EntitiesInClipboard.Clear()
        AddToClipboard()
        fMainForm.CutCopyStatus = DatabaseItem.CutCopyStates.ftCut
    End Sub

    Public Sub AddToClipboard()
        ' Skips an entity already on the clipboard.
        If Not fMainForm.EntitiesInClipboard.Contains(Me) Then
            fMainForm.EntitiesInClipboard.Add(Me)
        End If
    End Sub

    ''' <summary>
    ''' A stored CreateCopy or Overwrite choice is reused. When Unspecified, pasting into the same
    ''' model always copies without asking or storing a choice. Pasting into another model asks
    ''' once, and the answer is stored so later duplicates in the paste follow it.
    ''' </summary>
    Protected Function IsNewCopyRequiredInPaste(ByVal DestinationModel As Model) As Boolean
        Dim NewCopyRequired As Boolean
        Select Case fMainForm.OverwriteOrCreateCopyStatus
            Case OverwriteOrCreateCopyStates.CreateCopy
                NewCopyRequired = True
            Case OverwriteOrCreateCopyStates.Overwrite
                NewCopyRequired = False
            Case OverwriteOrCreateCopyStates.Unspecified
                If DestinationModel Is ParentModel Then
                    NewCopyRequired = True
                ElseIf EvvezoTaskDialog.EvvezoMessageBox.Show("'" & Name & "' already exists. Would you like to overwrite the existing " & Me.GetType.ToString & "? Selecting 'No' will create a copy. The same action (copy or overwrite) will also be applied to any similar duplicates encountered in this Paste operation", "Paste - Overwrite or Create Copy", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    fMainForm.OverwriteOrCreateCopyStatus = OverwriteOrCreateCopyStates.Overwrite
                    NewCopyRequired = False
                Else
                    fMainForm.OverwriteOrCreateCopyStatus = OverwriteOrCreateCopyStates.CreateCopy
                    NewCopyRequired = True
                End If
        End Select
        Return NewCopyRequired
    End Function

    ''' <summary>
    ''' False when there is no destination, when the destination is a Modification, or when this
    ''' entity is a ReportingGroup, Category or Project. Subclasses can narrow or widen this.
    ''' </summary>
    Public Overridable Function IsValidForPaste(ByVal Destination As EntityInModel) As Boolean
        If Destination Is Nothing Or TypeOf Destination Is Modification Or TypeOf Me Is ReportingGroup Or TypeOf Me Is Category Or TypeOf Me Is Project Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The default throws; subclasses that support pasting onto an entity override it.
    ''' </summary>
    Public Overridable Sub PasteToEntity(ByVal DestinationEntity As EntityInModel, ByVal CutOrCopy As DatabaseItem.CutCopyStates, ByVal Parent_Edit As UserEdit, Optional ByVal IncludeSubEntities As Boolean = True)
        Throw New NotImplementedException("Pasting of " & Name & " failed, because the current version of FUTURES does not yet have the functionality for a " & Me.GetType.Name & " to be pasted to a " & DestinationEntity.GetType.Name & ". ")
    End Sub

    ''' <summary>
    ''' The default throws; subclasses that support pasting into a model override it.
    ''' </summary>
    Public Overridable Sub PasteToModel(ByVal DestinationModel As Model, ByVal CutOrCopy As DatabaseItem.CutCopyStates, ByVal Parent_Edit As UserEdit, Optional ByVal IncludeSubEntities As Boolean = True)
        Throw New NotImplementedException("Pasting of " & Name & " failed, because the current version of FUTURES does not yet have the functionality for a " & Me.GetType.Name & " to be pasted to a Model.")
    End Sub

    ''' <summary>
    ''' Leaves the parent, Id and scenario list unset.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Overridable members such as CollectionOfParentModel and AddNewScenarioEntity run here before
    ''' the subclass constructor body. The licence count is taken before this entity is added, so it
    ''' sees only the existing entities.
    ''' </summary>
    Public Sub New(ByVal Parent_Model As Model, ByVal EntityName As String)
        Parent_Model.NameCheck(EntityName, Nothing, True)
        m_ParentModel = Parent_Model

        If FutureApp.LicenceLevelHeld = FUTUREApplication.LicenceLevels.Community AndAlso CollectionOfParentModel IsNot Nothing AndAlso CollectionOfParentModel.Count >= MAX_COUNT_WITH_COMMUNITY_LICENCE Then
            Throw New FUTUREException("Unable to create '" & EntityName & "', since FUTURES Community Edition is limited to a maximum of " & MAX_COUNT_WITH_COMMUNITY_LICENCE.ToString & " " & Me.GetType.Name & "s.")
        End If

        ' Stored trimmed, as the Name setter does.
        m_Name = Trim(EntityName)
        AddMeToCollectionOfParentModel()
        ' The GUID text is lower case, so it is also its own index key, matching what Delete and
        ' the Id setter remove.
        m_Id = Guid.NewGuid.ToString
        m_ParentModel.EntitiesByLowerCaseIds.Add(m_Id, Me)
        ApprovalStatus = ApprovalStates.Working
        m_ScenarioEntities = New List(Of EntityInScenario)

        If HasScenarioProperties Then
            AddScenarioEntitiesForAllScenarios()
        End If
    End Sub

    ''' <summary>
    ''' Calls New_SetupProperties on each scenario entity, so scenario entities must already exist.
    ''' </summary>
    Protected Sub SetUpPropertyValuesForAllScenarios()
        For Each ScenarioEntity As EntityInScenario In ScenarioEntities
            ScenarioEntity.New_SetupProperties()
        Next
    End Sub

    ''' <summary>
    ''' Creates one scenario entity per scenario of the parent model, in the model's order.
    ''' </summary>
    Protected Overridable Sub AddScenarioEntitiesForAllScenarios()
        For Each ScenarioToAdd As Scenario In ParentModel.Scenarios
            AddNewScenarioEntity(ScenarioToAdd)
        Next
    End Sub

    ''' <summary>
    ''' Nothing outside a forecast run. Inside one, the entity is found by name and exact type in
    ''' the run's owning model and cached. A Nothing result is not kept, so the lookup repeats on
    ''' the next call.
    ''' </summary>
    Public ReadOnly Property MeInParentModel_ForEntityInForecastRun As EntityInModel
        Get
            If ParentModel.MeAsForecastRun Is Nothing Then
                Return Nothing
            Else
                If m_MeInParentModel_ForEntityInForecastRun Is Nothing Then
                    m_MeInParentModel_ForEntityInForecastRun = ParentModel.MeAsForecastRun.ParentModel.EntityFoundFromNameAndType(Name, Me.GetType, False)
                End If
                Return m_MeInParentModel_ForEntityInForecastRun
            End If
        End Get
    End Property

    Friend Sub SetMeInParentModel_ForEntityInForecastRun(ByVal MeInParentModel As EntityInModel)
        m_MeInParentModel_ForEntityInForecastRun = MeInParentModel
    End Sub

    ''' <summary>
    ''' The default is a new empty list on each call. Overrides supply direct children, used by
    ''' approval checks, counts and SubProfilesInFirstGeneration.
    ''' </summary>
    Public Overridable ReadOnly Property SubEntities As List(Of EntityInModel)
        Get
            Return New List(Of EntityInModel)
        End Get
    End Property

    ''' <summary>
    ''' Looks only at direct children, keeping those that are EntityInModelWithForecastProfile.
    ''' </summary>
    Public Overridable ReadOnly Property SubProfilesInFirstGeneration As List(Of EntityInModelWithForecastProfile)
        Get
            Dim SubProfiles As New List(Of EntityInModelWithForecastProfile)
            For Each SubEntity As EntityInModel In SubEntities
                If TypeOf SubEntity Is EntityInModelWithForecastProfile Then
                    SubProfiles.Add(CType(SubEntity, EntityInModelWithForecastProfile))
                End If
            Next
            Return SubProfiles
        End Get
    End Property

    Public ReadOnly Property ScenarioEntities As List(Of EntityInScenario)
        Get
            Return m_ScenarioEntities
        End Get
    End Property

    ''' <summary>
    ''' Keeps scenario entities whose scenario reports IsEditable, in list order.
    ''' </summary>
    Friend Function GetEditableScenarioEntities() As List(Of EntityInScenario)
        Dim EditableScenarioEntities As New List(Of EntityInScenario)
        For Each ScenarioEntity As EntityInScenario In ScenarioEntities
            If ScenarioEntity.ParentScenario.IsEditable Then
                EditableScenarioEntities.Add(ScenarioEntity)
            End If
        Next
        Return EditableScenarioEntities
    End Function

    ''' <summary>
    ''' Subclasses with HasScenarioProperties True override this, because the constructor calls it
    ''' for every scenario.
    ''' </summary>
    Friend Overridable Function AddNewScenarioEntity(ByVal ParentScenario As Scenario) As EntityInScenario
        Throw New ApplicationException("AddNewScenarioEntity not used by Entities with HasScenarioProperties=FALSE; if used, needs to be overriden. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
    End Function

    Public ReadOnly Property EntityInActiveScenario As EntityInScenario
        Get
            Return EntityInSpecifiedScenario(ParentModel.ActiveScenario)
        End Get
    End Property

    ''' <summary>
    ''' Default property, so entity(scenario) returns its scenario entity. Scenarios are matched by
    ''' reference, not by name, and a missing one throws rather than returning Nothing.
    ''' </summary>
    Default Public ReadOnly Property EntityInSpecifiedScenario(ByVal SpecifiedScenario As Scenario) As EntityInScenario
        Get
            For Each ScenarioEntity As EntityInScenario In ScenarioEntities
                If ScenarioEntity.ParentScenario Is SpecifiedScenario Then
                    Return ScenarioEntity
                End If
            Next
            Throw New ApplicationException(Name & " - unable to find its properties in scenario '" & SpecifiedScenario.ScenarioName & "'. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
        End Get
    End Property

    ''' <summary>
    ''' Valid only in a forecast run; it returns the scenario name of the forecast's ScenarioRun and
    ''' throws otherwise.
    ''' </summary>
    Public Overridable ReadOnly Property ScenarioNameUsedInForecast As String
        Get
            If ParentModel.MeAsForecastRun Is Nothing Then
                Throw New ApplicationException("EntityInModel.ScenarioUsedInForecast should only be used in a ForecastRun. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
            End If
            Return ParentModel.MeAsForecastRun.Forecast.ScenarioRun.ScenarioName
        End Get
    End Property

    Public Property Remarks As System.Text.StringBuilder
        Get
            Return m_Remarks
        End Get
        Set(ByVal value As System.Text.StringBuilder)
            ' Stores the given builder itself, so later edits to it change these remarks.
            m_Remarks = value
        End Set
    End Property

    ''' <summary>
    ''' Flattens line breaks to "|" for single-line storage, for example "a", newline, "b" becomes
    ''' "a|b". SetRemarksFromSingleLineString reverses this, so a "|" typed in remarks returns as a
    ''' line break.
    ''' </summary>
    Friend ReadOnly Property RemarksAsSingleLineString As String
        Get
            Return Remarks.ToString.Replace(Environment.NewLine, "|")
        End Get
    End Property

    Friend Sub SetRemarksFromSingleLineString(ByVal SingleLineString As String)
        Remarks = New System.Text.StringBuilder(SingleLineString.Replace("|", Environment.NewLine))
    End Sub

    ''' <summary>
    ''' Reports problems as a returned message instead of throwing. The number is a position in
    ''' GetPreviousVersionsList, valid from 0 to Count - 1; with 3 versions, number 3 is rejected.
    ''' </summary>
    Friend Function RestorePropertiesFromPreviousVersion(ByVal NumberOfPreviousVersion As Integer) As String
        If ParentModel(False) Is Nothing Then
            Return "There are no previous versions of this Model"
        End If

        Dim PreviousVersions As List(Of String) = ParentModel(False).GetPreviousVersionsList
        If NumberOfPreviousVersion > PreviousVersions.Count - 1 Then
            Return "Unable to find Model previous version number " & NumberOfPreviousVersion & " in the database"
        End If

        Dim PreviousVersionId As String = PreviousVersions(NumberOfPreviousVersion)
        Dim PreviousRun As DatabaseRun = ParentModel.Database.DatabaseRunFromId(PreviousVersionId)

        If PreviousRun Is Nothing Then
            Return "Unable to find Model previous version number " & NumberOfPreviousVersion & " in the database"
        ElseIf Not PreviousRun.ReadPermission Then
            Return "You do not have read permission for Model previous version number " & NumberOfPreviousVersion & ", as saved by " & PreviousRun.LastModifiedBy & " at " & ToFUTUREStoredDateAndTimeFormat(PreviousRun.DateLastModified)
        ElseIf Not RestorePropertiesFromDatabaseRun(PreviousRun) Then
            Return "Unable to find " & Name & " in Model previous version number " & NumberOfPreviousVersion & ", as saved by " & PreviousRun.LastModifiedBy & " at " & ToFUTUREStoredDateAndTimeFormat(PreviousRun.DateLastModified)
        End If

        ' Each sub-run is matched to scenario entities by scenario name, and each successful
        ' restore is counted.
        Dim ScenariosRestored As Integer = 0
        For Each SubRun As DatabaseRun In PreviousRun.GetSubRuns
            For Each ScenarioEntity As EntityInScenario In ScenarioEntities
                Dim ScenarioName As String = ScenarioEntity.ParentScenario.ScenarioName
                If SubRun.ScenarioName = ScenarioName AndAlso ScenarioEntity.RestorePropertiesFromDatabaseRun(SubRun) Then
                    ScenariosRestored += 1
                End If
            Next
        Next

        ' The restored entity always ends up Working, whatever its previous status.
        If ApprovalStatus <> ApprovalStates.Working Then
            ApprovalStatus = ApprovalStates.Working
        End If

        Dim Message As String = "Restored properties from Model previous version number " & NumberOfPreviousVersion & ", as saved by " & PreviousRun.LastModifiedBy & " at " & ToFUTUREStoredDateAndTimeFormat(PreviousRun.DateLastModified)
        ' For example, with 3 scenarios and 2 restored, the message gains the warning about
        ' scenario properties.
        If ScenariosRestored < ParentModel.Scenarios.Count Then
            Message &= ", but there were problems reading scenario properties"
        End If
        Return Message
    End Function

    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet)
        ' Passes the model's ID and database to the overload that does the reading.
        ReadPropertiesFromRecordSet(RS, ParentModel(False).ID, ParentModel.Database)
    End Sub

    ''' <summary>
    ''' Returns 0 on success and 1 on failure. Errors go to ErrorsFromGUI instead of propagating,
    ''' and each scenario entity is written under its own scenario's ID.
    ''' </summary>
    Friend Function WritePropertiesAndScenarioPropertiesToDatabase() As Integer
        Try
            WritePropertiesToDatabase(ParentModel.Database, ParentModel.ID)
            If HasScenarioProperties Then
                For Each ScenarioEntity As EntityInScenario In ScenarioEntities
                    ScenarioEntity.WritePropertiesToDatabase(ParentModel.Database, ScenarioEntity.ParentScenario.ID)
                Next
            End If
            Return 0
        Catch ex As Exception
            Utilities.ErrorsFromGUI(False, ex, "", Nothing)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' CallerMemberName fills in the calling property's name when none is given.
    ''' </summary>
    Public Overridable Sub NotifyPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional ByVal propertyName As String = "")
        ParentModel.RaiseEntityChanged(New FutureEventArgs(Me, propertyName))
    End Sub

End Class
