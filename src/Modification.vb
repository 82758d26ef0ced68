' Base for modifications tied to one target entity that has a forecast profile.
' EntityForModification is the single point where that link changes, and its setter moves this
' object between target nodes' collections through the derived Add/RemoveMeToCollection members,
' raising Modifications change notices. Pasting resolves the target by name in another model or
' takes the given entity directly, and checks the type rules for curbs versus other modifications.
' It turns a blocked cut into a copy if the user agrees, then either retargets this object in
' place or copies its settings into an existing or new Curb or PlannedChange.
Option Explicit On
Option Strict On

Imports EvvezoTaskDialog

Public MustInherit Class Modification
    Inherits Activity

#Region " Constructor"
    ''' <summary>
    ''' To be used by child classes
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()
        MyBase.New()
    End Sub
#End Region 'Constructor

#Region " Copy, Cut and Paste"
    'The ParentModel.CUTENTITY events take place in the Base class
    Public Overrides Sub PasteToModel(DestinationModel As Model, CutOrCopy As DatabaseItem.CutCopyStates, Parent_Edit As UserEdit, Optional IncludeSubEntities As Boolean = True)
        ' The match is made on the current target's name, so the destination model needs an entity
        ' of that same name or an ApplicationException is raised.
        Dim NewDestinationEntity As EntityInModelWithForecastProfile = DestinationModel.EntityWithProfileFoundFromName(EntityForModification.Name)
        If NewDestinationEntity IsNot Nothing Then
            PasteToEntity(NewDestinationEntity, CutOrCopy, Parent_Edit, IncludeSubEntities)
        Else
            Throw New ApplicationException("Unable to paste " & Me.Name & " since there is no matching destination Entity called " & EntityForModification.Name)
        End If
    End Sub

    Public Overrides Sub PasteToEntity(Destination As EntityInModel, CutOrCopy As DatabaseItem.CutCopyStates, Parent_Edit As UserEdit, Optional IncludeSubEntities As Boolean = True)
        Dim OriginalName As String = Name
        Dim NewEntity As Modification
        ' Exact type check: a Curb itself may go onto any entity with a forecast profile, while
        ' every other type, including any subclass of Curb, needs a Node.
        If Me.GetType() Is GetType(Curb) Then
            If TypeOf Destination Is EntityInModelWithForecastProfile = False Then Throw New ApplicationException("Unable to paste " & Me.Name & " to " & Destination.Name & " since it is not does not have a production profile. ")
        Else
            If TypeOf Destination Is Node = False Then Throw New ApplicationException("Unable to paste " & Me.Name & " to " & Destination.Name & " since it is not a Node or Well. ")
        End If
        'Do not allow 'cuts' if anything is submitted
        If CutOrCopy = DatabaseItem.CutCopyStates.ftCut Then
            ' Any submitted or approved counterpart blocks a cut; the user may switch to a copy or
            ' abandon the paste altogether.
            Dim otherModificationSameOrDependentScenario = ApprovedMeOrDependentOrLowerEntity()
            If otherModificationSameOrDependentScenario IsNot Nothing Then
                If EvvezoMessageBox.Show("You cannot 'Cut' because a Modification is submitted or approved. Do you want to proceed with a 'Copy' instead?",
                                     "Cut Operation Cannot Proceed", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    CutOrCopy = DatabaseItem.CutCopyStates.ftCopy
                Else
                    'They chose not to proceed with a copy
                    Exit Sub
                End If
            End If
        End If 'cutorcopy
        ' A cut within the same model only retargets this object; nothing is copied or deleted.
        If CutOrCopy = DatabaseItem.CutCopyStates.ftCut And ParentModel Is Destination.ParentModel Then
            EntityForModification = CType(Destination, EntityInModelWithForecastProfile)
        Else
            'Does a PlannedChange / curb with this name already exist?
            If Me.GetType() Is GetType(Curb) Then
                ' Looks for an existing modification of the same kind and name in the destination
                ' model, to reuse it.
                NewEntity = Destination.ParentModel.CurbFoundFromName(OriginalName, False)
            Else
                NewEntity = Destination.ParentModel.PlannedChangeFoundFromName(OriginalName, False)
            End If
            'If not create a copy
            Dim CreateNewCopy As Boolean
            If NewEntity Is Nothing Then
                CreateNewCopy = True
            Else
                ' Even when a match exists, IsNewCopyRequiredInPaste may still require a fresh
                ' object.
                CreateNewCopy = IsNewCopyRequiredInPaste(Destination.ParentModel)
            End If
            If CreateNewCopy = False Then
                Dim OutputCopy As UserEdit = New UserEdit(NewEntity, Parent_Edit)
            Else
                ' Runs the destination model's name check on the original name before the new
                ' object is built with that name.
                Destination.ParentModel.NameCheck(OriginalName, Nothing, True)
                If Me.GetType() Is GetType(Curb) Then
                    NewEntity = New Curb(Destination.ParentModel, OriginalName)
                Else
                    NewEntity = New PlannedChange(Destination.ParentModel, OriginalName)
                End If
                Dim OutputCopy As UserEdit = New UserEdit(NewEntity, Parent_Edit)
                ' Marks the edit as covering a newly created entity, which the reuse branch does
                ' not do.
                OutputCopy.NewlyCreatedEntityFlag = True
            End If
            ' Assigned through the property setter, so the target modification is registered in
            ' the destination node's collection.
            NewEntity.EntityForModification = CType(Destination, EntityInModelWithForecastProfile)
            'Copy settings to the modification
            CopySettingsTo(NewEntity)
            ' In a cross-model cut, the original is deleted only after the copy has taken its
            ' settings.
            If CutOrCopy = DatabaseItem.CutCopyStates.ftCut Then Me.Delete(Nothing)
        End If 'cut and paste

    End Sub
#End Region 'Cut and Paste

    Friend Overrides Sub WriteResultsToDatabase_Uncompressed() 'Not to be calculated at this level
    End Sub
    Protected Overrides Sub Delete_EntitySpecific()
        MyBase.Delete_EntitySpecific()
        If IsDeleted = False Then EntityForModification = Nothing
    End Sub
    Public Sub New(ParentRun As Model, NameOfModification As String)
        'For use by specific libraries
        MyBase.New(ParentRun, NameOfModification)
        ' Defaults the target to the active network's head node; without an active network the
        ' target stays Nothing.
        If ParentModel.ActiveNetwork IsNot Nothing Then EntityForModification = ParentModel.ActiveNetwork.HeadNode 'Default choice
    End Sub

    Public Property EntityForModification As EntityInModelWithForecastProfile
        Get
            Return m_EntityforModification
        End Get
        Set(value As EntityInModelWithForecastProfile)
            ' The old node is captured before the field changes, so this object leaves the
            ' previous node's collection first; reassigning the same node removes it and then adds
            ' it back.
            Dim OldNode As Node = NodeForModification
            If OldNode IsNot Nothing Then
                RemoveMeFromCollection(OldNode)
                OldNode.NotifyPropertyChanged("Modifications")
            End If
            m_EntityforModification = value
            ' Only Node targets keep a collection. A non-node target is stored but not registered
            ' anywhere, and Nothing leaves the object unattached.
            If TypeOf m_EntityforModification Is Node Then
                AddMeToCollection(CType(m_EntityforModification, Node))
                m_EntityforModification.NotifyPropertyChanged("Modifications")
            End If
        End Set
    End Property
    Protected MustOverride Sub RemoveMeFromCollection(OfOldParentNode As Node)
    Protected MustOverride Sub AddMeToCollection(OfNewParentNode As Node)
    Public ReadOnly Property NodeForModification As Node
        Get
            ' Tests the field first, so a non-node target or Nothing yields Nothing instead of a
            ' failed cast.
            If TypeOf m_EntityforModification Is Node Then
                Return CType(EntityForModification, Node)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private m_EntityforModification As EntityInModelWithForecastProfile
    Friend Overrides ReadOnly Property EntityActedOn() As EntityInModelWithForecastProfile
        Get
            Return EntityForModification
        End Get
    End Property

    Friend Overrides Sub UpdateRelevantNodeUptimesAndWellPotentialsDuringImpactCalculations()
        'Add the node for Modification to the list for update when running in single process mode
        EntityForModification.UpdateRelevantNodeUptimesAndWellPotentialsDuringImpactCalculations()
    End Sub
End Class
