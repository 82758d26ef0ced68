' Holds the Model's event-raising wrappers, its model-level display and unit settings, and the
' name-based lookups for entities, maps, spreadsheets and work sequences. Most typed lookups go
' through EntityFoundFromName, which trims and lower-cases the name before reading the Entities
' collection. They then keep the hit only if its runtime type matches exactly or, for activities,
' is assignable. The other lookups scan one list, or the reservoirs container and then each
' network in order. Each lookup that takes RaiseExceptionIfNothing returns Nothing on a miss
' unless that flag is set, in which case it throws ApplicationException. The list properties at
' the end gather entities from several collections so callers can visit them together.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Runtime.InteropServices
Imports Devart.Data.Oracle
Imports FUTURE_BACK_END
Imports Microsoft.VisualBasic.FileIO
Imports SpreadsheetGear

Partial Public Class Model
    Inherits Run
    Implements IComparable

    Public Event EntityChanged As EntityChangedEventHandler
    ''' <summary>
    ''' Public Raise wrappers exist because VB only allows RaiseEvent inside the declaring class, so
    ''' other objects call these to fire the Model's events with an argument they have already
    ''' filled in.
    ''' </summary>
    Public Sub RaiseEntityAdded(e As FutureEventArgs)
        RaiseEvent EntityAdded(e)
    End Sub
    Public Sub RaiseEntityRemoved(e As FutureEventArgs)
        RaiseEvent EntityRemoved(e)
    End Sub
    Public Sub RaiseEntityChanged(e As FutureEventArgs)
        RaiseEvent EntityChanged(e)
    End Sub
    Public Sub RaiseScenariosEdited(e As FutureEventArgs)
        RaiseEvent ScenariosEdited(e)
    End Sub
    Public Sub RaiseModelPropertiesEdited(e As FutureEventArgs)
        RaiseEvent ModelPropertiesEdited(e)
    End Sub
    Public Event UserActionCompleted As UserActionCompletedEventHandler
    Public Event ApprovalsFullRefreshNeeded As ApprovalsFullRefreshNeededEventHandler
    ''' <summary>
    ''' Builds the event arguments itself, with Item always set to this Model and Trigger recorded
    ''' both in the arguments and as the sender, so handlers can tell which object started the
    ''' action.
    ''' </summary>
    Public Sub RaiseUserActionCompletedEvent(Trigger As Object)
        Dim eventArgs As New FutureEventArgs
        eventArgs.Trigger = Trigger
        eventArgs.Item = Me
        RaiseEvent UserActionCompleted(Trigger, eventArgs)
    End Sub

    ''' <summary>
    ''' The settings below are exposed as ReadOnly overrides with separate Set methods, so only code
    ''' that calls those methods explicitly can change them.
    ''' </summary>
    Public Overrides ReadOnly Property DateCreated As Date
        Get
            Return m_DateCreated
        End Get
    End Property
    ''' <summary>
    ''' Private, so the creation date can only be changed from inside Model.
    ''' </summary>
    Private Sub DateCreated_Set(DateToSet As Date)
        m_DateCreated = DateToSet
    End Sub
    Public Overrides ReadOnly Property ReadPermissionRule As DatabaseItem.RunPermissionRules
        Get
            Return m_ReadPermissionRule
        End Get
    End Property
    Public Sub SetReadPermissionRule(value As DatabaseItem.RunPermissionRules)
        m_ReadPermissionRule = value
    End Sub
    Public Overrides ReadOnly Property WritePermissionRule As DatabaseItem.RunPermissionRules
        Get
            Return m_WritePermissionRule
        End Get
    End Property
    Public Sub SetWritePermissionRule(value As DatabaseItem.RunPermissionRules)
        m_WritePermissionRule = value
    End Sub
    ''' <summary>
    ''' Returns the StringCollection held in the field, not a copy, because StringCollection is a
    ''' reference type; changes made through it affect the model's permission list directly.
    ''' </summary>
    Public Overrides ReadOnly Property UsersWithReadPermission As Specialized.StringCollection
        Get
            Return m_UsersWithReadPermission
        End Get
    End Property
    Public Overrides ReadOnly Property UsersWithWritePermission As Specialized.StringCollection
        Get
            Return m_UsersWithWritePermission
        End Get
    End Property
    Public Overrides ReadOnly Property ShowWellTestsInDeclineCharts As Boolean
        Get
            Return m_ShowWellTestsInDeclineCharts
        End Get
    End Property
    Public Sub SetShowWellTestsInDeclineCharts(value As Boolean)
        m_ShowWellTestsInDeclineCharts = value
    End Sub
    Public Overrides ReadOnly Property DisableInteractiveDecline_b As Boolean
        Get
            Return m_DisableInteractiveDecline_b
        End Get
    End Property
    Public Sub SetDisableInteractiveDecline_b(value As Boolean)
        m_DisableInteractiveDecline_b = value
    End Sub
    Public Overrides ReadOnly Property UseExactDatesForNewWellsEtc As Boolean
        Get
            Return m_UseExactDatesForNewWellsEtc
        End Get
    End Property
    Public Sub SetUseExactDatesForNewWellsEtc(value As Boolean)
        m_UseExactDatesForNewWellsEtc = value
    End Sub
    Public Overrides ReadOnly Property UseProdPerCalDayInDeclineChart As Boolean
        Get
            Return m_UseProdPerCalDayInDeclinePlot
        End Get
    End Property
    Public Sub SetUseProdPerCalDayInDeclineChart(value As Boolean)
        m_UseProdPerCalDayInDeclinePlot = value
    End Sub
    Public Overrides ReadOnly Property TrackOilAndGasComposition As Boolean
        Get
            Return m_TrackOilAndGasComposition
        End Get
    End Property
    Public Sub SetTrackOilAndGasComposition(value As Boolean)
        m_TrackOilAndGasComposition = value
    End Sub
    Public Overrides ReadOnly Property CurrencyString As String
        Get
            Return m_CurrencyString
        End Get
    End Property
    ''' <summary>
    ''' Blank or whitespace-only input is ignored and the previous currency string is kept; for
    ''' example "  " trims to "" and leaves the value unchanged, while " USD " is stored as "USD".
    ''' </summary>
    Public Sub SetCurrencyString(value As String)
        value = Trim(value)
        If value <> "" Then m_CurrencyString = value
    End Sub
    Public Overrides ReadOnly Property Units As String
        Get
            ' An unset unit string, whether empty or Nothing since VB treats both as equal to "",
            ' reports as "Field".
            If m_Units = "" Then
                Return "Field" 'when creating a new file
            Else
                Return m_Units
            End If
        End Get
    End Property
    ''' <summary>
    ''' True only for the exact string "Metric", so any value other than "Metric" reads as not
    ''' metric.
    ''' </summary>
    Public ReadOnly Property IsMetricUnits As Boolean
        Get
            Return Units = "Metric"
        End Get
    End Property
    ''' <summary>
    ''' Updates both the unit string and the units label together, so IsMetricUnits and the label's
    ''' IsMetric flag stay consistent; setting m_Units elsewhere would leave the label out of step.
    ''' </summary>
    Public Sub SetMetricUnits()
        m_Units = "Metric"
        m_Units_Label.IsMetric = True
    End Sub
    Public Sub SetFieldUnits()
        m_Units = "Field"
        m_Units_Label.IsMetric = False
    End Sub
    ''' <summary>
    ''' Looks the name up through EntityFoundFromName, then keeps the hit only by its exact runtime
    ''' type: a Node is kept, a Well only when IncludeWells is True, and anything else becomes
    ''' Nothing.
    ''' </summary>
    Public Function NodeFoundFromName(NameOfNode As String, IncludeWells As Boolean, Optional RaiseExceptionIfNothing As Boolean = False) As Node
        Dim entity_Specific As EntityInModel = EntityFoundFromName(NameOfNode)
        If entity_Specific IsNot Nothing Then
            ' Select Case on GetType compares exact types, so a subclass of Node that is not Well
            ' falls into Case Else and is rejected.
            Select Case entity_Specific.GetType
                Case GetType(Node)
                    'that's good
                Case GetType(Well)
                    'is that OK?
                    If Not IncludeWells Then
                        'no good
                        entity_Specific = Nothing
                    End If
                Case Else
                    'no good
                    entity_Specific = Nothing
            End Select
        End If
        ' Uses non-short-circuit And, which is harmless here because both operands are plain
        ' Booleans.
        If entity_Specific Is Nothing And RaiseExceptionIfNothing Then
            Throw New ApplicationException("Unable to find Node '" & NameOfNode & "'. ")
        Else
            Return DirectCast(entity_Specific, Node)
        End If
    End Function

    ''' <summary>
    ''' These typed lookups share EntityFoundFromNameAndType, which requires the exact runtime type;
    ''' an entity that only derives from the requested type counts as not found.
    ''' </summary>
    Public Function WellSegmentFoundFromName(NameOfWellSegment As String, Optional RaiseExceptionIfNothing As Boolean = False) As Well
        Return DirectCast(EntityFoundFromNameAndType(NameOfWellSegment, GetType(Well), RaiseExceptionIfNothing), Well)
    End Function

    Public Function ReservoirFoundFromName(NameOfReservoir As String, Optional RaiseExceptionIfNothing As Boolean = False) As Reservoir
        Return DirectCast(EntityFoundFromNameAndType(NameOfReservoir, GetType(Reservoir), RaiseExceptionIfNothing), Reservoir)
    End Function

    Public Function ReportingGroupFoundFromName(NameOfReportingGroup As String, Optional RaiseExceptionIfNothing As Boolean = False) As ReportingGroup
        Return DirectCast(EntityFoundFromNameAndType(NameOfReportingGroup, GetType(ReportingGroup), RaiseExceptionIfNothing), ReportingGroup)
    End Function

    Public Function NetworkFoundFromName(NameOfNetwork As String, Optional RaiseExceptionIfNothing As Boolean = False) As Network
        Return DirectCast(EntityFoundFromNameAndType(NameOfNetwork, GetType(Network), RaiseExceptionIfNothing), Network)
    End Function

    ''' <summary>
    ''' Checks the reservoirs container first and then the networks, so if a network has the same
    ''' name as the container, the container is returned.
    ''' </summary>
    Public Function IEntityWithMapFoundFromName(NameOfEntityWithMap As String, Optional RaiseExceptionIfNothing As Boolean = False) As IEntityWithMapGUI
        Dim result As IEntityWithMapGUI = Nothing
        If MyReservoirsContainer IsNot Nothing Then
            ' Only the incoming name is trimmed here; the container's own Name is compared as
            ' stored.
            If MyReservoirsContainer.Name = Trim(NameOfEntityWithMap) Then
                'that's the one
                result = MyReservoirsContainer
            End If
        End If
        If result Is Nothing Then
            'Is it the name of a network?
            Dim findNetwork As Network = NetworkFoundFromName(NameOfEntityWithMap, False)
            If findNetwork IsNot Nothing Then
                result = findNetwork
            End If
        End If

        If result IsNot Nothing Then
            Return result
        ElseIf RaiseExceptionIfNothing Then
            Throw New ApplicationException("Unable to find EntityWithMap '" & NameOfEntityWithMap & "'. ")
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Scans m_WorkSequences in order and returns the first match on the trimmed name, so if two
    ''' entries share a name the earlier one wins; the comparison uses = on the name rather than the
    ''' lower-cased key used by EntityFoundFromName.
    ''' </summary>
    Public Function WorkSequenceFoundFromName(NameOfWorkSequence As String, Optional RaiseExceptionIfNothing As Boolean = False) As WorkSequence
        NameOfWorkSequence = Trim(NameOfWorkSequence)
        For Each workSeq As WorkSequence In m_WorkSequences
            If workSeq.Name = NameOfWorkSequence Then
                Return workSeq
            End If
        Next
        ' The exception message shows the trimmed name, unlike EntityFoundFromNameAndType, which
        ' reports the name exactly as passed in.
        If RaiseExceptionIfNothing Then
            Throw New ApplicationException("Unable to find Work Sequence '" & NameOfWorkSequence & "'. ")
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same first-match linear scan as WorkSequenceFoundFromName, applied to the spreadsheet
    ''' calculation list.
    ''' </summary>
    Public Function SpreadsheetCalculationFoundFromName(NameOfSpreadsheetCalculation As String, Optional RaiseExceptionIfNothing As Boolean = False) As SpreadsheetCalculation
        NameOfSpreadsheetCalculation = Trim(NameOfSpreadsheetCalculation)
        For Each spreadsheetCalc As SpreadsheetCalculation In SpreadsheetCalculations
            If spreadsheetCalc.Name = NameOfSpreadsheetCalculation Then
                Return spreadsheetCalc
            End If
        Next
        If RaiseExceptionIfNothing Then
            Throw New ApplicationException("Unable to find Spreadsheet Calculation '" & NameOfSpreadsheetCalculation & "'. ")
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same first-match scan, over SpreadsheetInputs.
    ''' </summary>
    Public Function SpreadsheetInputFoundFromName(NameOfSpreadsheetInput As String, Optional RaiseExceptionIfNothing As Boolean = False) As SpreadsheetInput
        NameOfSpreadsheetInput = Trim(NameOfSpreadsheetInput)
        For Each spreadsheetInp As SpreadsheetInput In SpreadsheetInputs
            If spreadsheetInp.Name = NameOfSpreadsheetInput Then
                Return spreadsheetInp
            End If
        Next
        If RaiseExceptionIfNothing Then
            Throw New ApplicationException("Unable to find Spreadsheet Input '" & NameOfSpreadsheetInput & "'. ")
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same first-match scan, over SpreadsheetOutputs.
    ''' </summary>
    Public Function SpreadsheetOutputFoundFromName(NameOfSpreadsheetOutput As String, Optional RaiseExceptionIfNothing As Boolean = False) As SpreadsheetOutput
        NameOfSpreadsheetOutput = Trim(NameOfSpreadsheetOutput)
        For Each spreadsheetOutp As SpreadsheetOutput In SpreadsheetOutputs
            If spreadsheetOutp.Name = NameOfSpreadsheetOutput Then
                Return spreadsheetOutp
            End If
        Next
        If RaiseExceptionIfNothing Then
            Throw New ApplicationException("Unable to find Spreadsheet Output '" & NameOfSpreadsheetOutput & "'. ")
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same first-match scan, over whatever list the SpreadsheetExports property returns.
    ''' </summary>
    Public Function SpreadsheetExportFoundFromName(NameOfSpreadsheetExport As String, Optional RaiseExceptionIfNothing As Boolean = False) As SpreadsheetExport
        NameOfSpreadsheetExport = Trim(NameOfSpreadsheetExport)
        For Each spreadsheetExp As SpreadsheetExport In SpreadsheetExports
            If spreadsheetExp.Name = NameOfSpreadsheetExport Then
                Return spreadsheetExp
            End If
        Next
        If RaiseExceptionIfNothing Then
            Throw New ApplicationException("Unable to find Spreadsheet Export '" & NameOfSpreadsheetExport & "'. ")
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Uses the derived-type variant, so a name that resolves to any subclass of Activity is
    ''' accepted as well as Activity itself.
    ''' </summary>
    Public Function ActivityFoundFromName(NameOfActivity As String, Optional RaiseExceptionIfNothing As Boolean = False) As Activity
        Return DirectCast(EntityFoundFromNameAndType_IncludingDerivedTypes(NameOfActivity, GetType(Activity), RaiseExceptionIfNothing), Activity)
    End Function
    ''' <summary>
    ''' Accepts any entity assignable to ActivityBase, so one lookup can return any activity
    ''' subtype.
    ''' </summary>
    Public Function ActivityBaseFoundFromName(NameOfActivityBase As String, Optional RaiseExceptionIfNothing As Boolean = False) As ActivityBase
        Return DirectCast(EntityFoundFromNameAndType_IncludingDerivedTypes(NameOfActivityBase, GetType(ActivityBase), RaiseExceptionIfNothing), ActivityBase)
    End Function

    Public Function PlannedChangeFoundFromName(NameOfPlannedChange As String, Optional RaiseExceptionIfNothing As Boolean = False) As PlannedChange
        Return DirectCast(EntityFoundFromNameAndType(NameOfPlannedChange, GetType(PlannedChange), RaiseExceptionIfNothing), PlannedChange)
    End Function

    Public Function CurbFoundFromName(NameOfCurb As String, Optional RaiseExceptionIfNothing As Boolean = False) As Curb
        Return DirectCast(EntityFoundFromNameAndType(NameOfCurb, GetType(Curb), RaiseExceptionIfNothing), Curb)
    End Function
    Public Function ActivityGroupFoundFromName(NameOfActivityGroup As String, Optional RaiseExceptionIfNothing As Boolean = False) As ActivityGroup
        Return DirectCast(EntityFoundFromNameAndType(NameOfActivityGroup, GetType(ActivityGroup), RaiseExceptionIfNothing), ActivityGroup)
    End Function
    Public Function InterTankFlowFoundFromName(NameOfFlow As String, Optional RaiseExceptionIfNothing As Boolean = False) As InterTankFlow
        Return DirectCast(EntityFoundFromNameAndType(NameOfFlow, GetType(InterTankFlow), RaiseExceptionIfNothing), InterTankFlow)
    End Function
    Public Function ConnectorFoundFromName(NameOfConnector As String, Optional RaiseExceptionIfNothing As Boolean = False) As Connector
        Return DirectCast(EntityFoundFromNameAndType(NameOfConnector, GetType(Connector), RaiseExceptionIfNothing), Connector)
    End Function
    Public Function RecurrentPaymentFoundFromName(NameOfRecurrentPayment As String, Optional RaiseExceptionIfNothing As Boolean = False) As RecurrentPayment
        Return DirectCast(EntityFoundFromNameAndType(NameOfRecurrentPayment, GetType(RecurrentPayment), RaiseExceptionIfNothing), RecurrentPayment)
    End Function
    Public Overridable Function HCFieldFoundFromName(NameOfHCField As String, Optional RaiseExceptionIfNothing As Boolean = False) As HCField
        Return DirectCast(EntityFoundFromNameAndType(NameOfHCField, GetType(HCField), RaiseExceptionIfNothing), HCField)
    End Function
    Public Function ProjectFoundFromName(ProjectName As String, Optional RaiseExceptionIfNothing As Boolean = False) As Project
        Return DirectCast(EntityFoundFromNameAndType(ProjectName, GetType(Project), RaiseExceptionIfNothing), Project)
    End Function
    Public Function ProjectGroupFoundFromName(ProjectGroupName As String, Optional RaiseExceptionIfNothing As Boolean = False) As ProjectGroup
        Return DirectCast(EntityFoundFromNameAndType(ProjectGroupName, GetType(ProjectGroup), RaiseExceptionIfNothing), ProjectGroup)
    End Function
    Public Function CategorisationFoundFromName(CategorisationName As String, Optional RaiseExceptionIfNothing As Boolean = False) As Categorisation
        Return DirectCast(EntityFoundFromNameAndType(CategorisationName, GetType(Categorisation), RaiseExceptionIfNothing), Categorisation)
    End Function
    Public Function CategoryFoundFromName(CategoryName As String, Optional RaiseExceptionIfNothing As Boolean = False) As Category
        Return DirectCast(EntityFoundFromNameAndType(CategoryName, GetType(Category), RaiseExceptionIfNothing), Category)
    End Function
    ''' <summary>
    ''' Searches the reservoirs container's map first, then each network's map in list order,
    ''' stopping at the first hit; a label name repeated across maps resolves to the earliest one.
    ''' </summary>
    Public Function MapLabelFoundFromName(NameOfEntity As String, Optional RaiseExceptionIfNothing As Boolean = False) As MapLabel
        Dim foundLabel As MapLabel = Nothing
        NameOfEntity = Trim(NameOfEntity)
        If MyReservoirsContainer IsNot Nothing Then
            foundLabel = MyReservoirsContainer.MapModel.MapLabelFoundFromName(NameOfEntity, False)
        End If
        If foundLabel Is Nothing Then
            For Each netw As Network In Networks
                ' Each inner lookup passes False, so only the combined search below decides
                ' whether to throw.
                foundLabel = netw.MapModel.MapLabelFoundFromName(NameOfEntity, False)
                If foundLabel IsNot Nothing Then
                    Exit For
                End If
            Next
        End If
        If foundLabel IsNot Nothing Then
            Return foundLabel
        ElseIf RaiseExceptionIfNothing Then
            Throw New ApplicationException($"Unable to find Map label '{NameOfEntity}'.")
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same search order as MapLabelFoundFromName, applied to map containers instead of labels.
    ''' </summary>
    Public Function MapContainerFoundFromName(NameOfEntity As String, Optional RaiseExceptionIfNothing As Boolean = False) As MapContainerLabel
        Dim foundContainer As MapContainerLabel = Nothing
        NameOfEntity = Trim(NameOfEntity)
        If MyReservoirsContainer IsNot Nothing Then
            foundContainer = MyReservoirsContainer.MapModel.MapContainerFoundFromName(NameOfEntity, False)
        End If
        If foundContainer Is Nothing Then
            For Each netw As Network In Networks
                foundContainer = netw.MapModel.MapContainerFoundFromName(NameOfEntity, False)
                If foundContainer IsNot Nothing Then
                    Exit For
                End If
            Next
        End If
        If foundContainer IsNot Nothing Then
            Return foundContainer
        ElseIf RaiseExceptionIfNothing Then
            Throw New ApplicationException($"Unable to find Map container '{NameOfEntity}'.")
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the model's reservoirs container whenever one exists, whatever name is passed; the
    ''' name only appears in the exception message.
    ''' </summary>
    Public Function ReservoirsContainerFoundFromName(NameOfEntity As String, Optional RaiseExceptionIfNothing As Boolean = False) As ReservoirsContainer
        Dim container As ReservoirsContainer = MyReservoirsContainer
        If container IsNot Nothing Then
            Return container
        ElseIf RaiseExceptionIfNothing Then
            Throw New ApplicationException($"Unable to find Reservoirs container '{NameOfEntity}'.")
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Example: "  Well-A " becomes the key "well-a"; a blank or whitespace-only name becomes "",
    ''' and the result is Nothing unless Entities holds that key.
    ''' </summary>
    Public Function EntityFoundFromName(EntityName As String) As EntityInModel
        Dim result As EntityInModel = Nothing
        Dim key As String = Trim(EntityName).ToLower
        If Entities.Contains(key) Then
            result = Entities(key)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Exact-type filter: result.GetType IsNot entityType rejects subclasses, so asking for a base
    ''' type by the name of a derived entity yields Nothing or throws.
    ''' </summary>
    Public Function EntityFoundFromNameAndType(entityNameToSearch As String,
                                                entityType As Type,
                                                RaiseExceptionIfNothing As Boolean) As EntityInModel
        Dim result As EntityInModel = EntityFoundFromName(entityNameToSearch)
        If result IsNot Nothing Then
            If result.GetType IsNot entityType Then
                result = Nothing
            End If
        End If
        ' Throws after the type filter, so a name that exists with the wrong type produces the
        ' same "Unable to find" message as a name that does not exist.
        If result Is Nothing And RaiseExceptionIfNothing Then
            Throw New ApplicationException("Unable to find " & entityType.Name & " '" & entityNameToSearch & "'. ")
        End If
        Return result
    End Function

    Public Function EntityFoundFromNameAndType_IncludingDerivedTypes(entityNameToSearch As String,
                                                entityType As Type,
                                                RaiseExceptionIfNothing As Boolean) As EntityInModel
        Dim result As EntityInModel = EntityFoundFromName(entityNameToSearch)
        If result IsNot Nothing Then
            ' IsAssignableFrom accepts the requested type itself and any type derived from it;
            ' this is the only difference from EntityFoundFromNameAndType.
            If Not entityType.IsAssignableFrom(result.GetType) Then
                result = Nothing
            End If
        End If
        If result Is Nothing And RaiseExceptionIfNothing Then
            Throw New ApplicationException("Unable to find " & entityType.Name & " '" & entityNameToSearch & "'. ")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns Nothing for null or whitespace names before any lookup, and never throws.
    ''' </summary>
    Public Function EntityWithProfileFoundFromName(entityNameToSearch As String) As EntityInModelWithForecastProfile
        If String.IsNullOrWhiteSpace(entityNameToSearch) Then
            Return Nothing
        End If
        Dim foundEntity As EntityInModel = EntityFoundFromName(entityNameToSearch)
        If foundEntity IsNot Nothing AndAlso
            foundEntity.GetType().IsSubclassOf(GetType(EntityInModelWithForecastProfile)) Then
            Return DirectCast(foundEntity, EntityInModelWithForecastProfile)
        End If
        Return Nothing
    End Function
    Public ReadOnly Property HCFields As List(Of HCField)
        Get
            Return m_HCFields
        End Get
    End Property

    Public ReadOnly Property Reservoirs As List(Of Reservoir)
        Get
            Return m_Reservoirs
        End Get
    End Property

    Public ReadOnly Property Networks As List(Of Network)
        Get
            Return m_Networks
        End Get
    End Property

    ''' <summary>
    ''' Two passes over Networks keep each group in its original order. Example: [X, ProdA, Y,
    ''' ProdB], where X and Y are not production, becomes [ProdA, ProdB, X, Y].
    ''' </summary>
    Friend Function GetNetworksWithProductionFirst() As List(Of Network)
        Dim networksWithProdFirst As New List(Of Network)
        For Each netw As Network In Networks
            If netw.NetworkType = Network.NetworkTypeList.ftProduction Then
                networksWithProdFirst.Add(netw)
            End If
        Next
        For Each netw As Network In Networks
            If netw.NetworkType <> Network.NetworkTypeList.ftProduction Then
                networksWithProdFirst.Add(netw)
            End If
        Next
        Return networksWithProdFirst
    End Function
    Public ReadOnly Property WorkSequences As List(Of WorkSequence)
        Get
            Return m_WorkSequences
        End Get
    End Property
    Public ReadOnly Property SpreadsheetCalculations As List(Of SpreadsheetCalculation)
        Get
            Return m_SpreadsheetCalculations
        End Get
    End Property
    ''' <summary>
    ''' Returns m_ExternalSpreadsheetInputs, which is the list SpreadsheetExportFoundFromName scans.
    ''' </summary>
    Public ReadOnly Property SpreadsheetExports As List(Of SpreadsheetExport)
        Get
            Return m_ExternalSpreadsheetInputs
        End Get
    End Property
    ''' <summary>
    ''' Returns m_InternalSpreadsheetInputs, which is the list SpreadsheetInputFoundFromName scans.
    ''' </summary>
    Public ReadOnly Property SpreadsheetInputs As List(Of SpreadsheetInput)
        Get
            Return m_InternalSpreadsheetInputs
        End Get
    End Property
    Public ReadOnly Property SpreadsheetOutputs As List(Of SpreadsheetOutput)
        Get
            Return m_SpreadsheetOutputs
        End Get
    End Property
    ''' <summary>
    ''' Builds a new list on every read in a fixed order: activity groups, fields, reservoirs and
    ''' networks first, then each network's nodes in network order, then the remaining collections.
    ''' Callers that read it repeatedly pay for a rebuild each time.
    ''' </summary>
    Public ReadOnly Property GetAllModelEntitiesThatUseScenarioProperties() As List(Of EntityInModel)
        Get
            Dim entityList As New List(Of EntityInModel)
            entityList.AddRange(ActivityGroups)
            entityList.AddRange(HCFields)
            entityList.AddRange(Reservoirs)
            entityList.AddRange(Networks)
            For Each netw As Network In Networks
                entityList.AddRange(netw.Nodes)
            Next
            entityList.AddRange(PlannedChanges)
            entityList.AddRange(Curbs)
            entityList.AddRange(WorkSequences)
            entityList.AddRange(RecurrentPayments)
            entityList.AddRange(InterTankFlows)
            entityList.AddRange(Connectors)
            Return entityList
        End Get
    End Property
    ''' <summary>
    ''' Differs from the scenario list above: it includes reporting groups, projects, project groups
    ''' and categories, but not networks, activity groups, curbs, planned changes, work sequences or
    ''' recurrent payments.
    ''' </summary>
    Public ReadOnly Property GetAllEntityInModelWithProfileIncludingSpreadsheetOutput() As List(Of EntityInModel)
        Get
            'get all entities with their data sets (CSE/Spreadsheet as example)
            Dim entityList As New List(Of EntityInModel)
            entityList.AddRange(HCFields)
            entityList.AddRange(Reservoirs)
            For Each netw As Network In Networks
                entityList.AddRange(netw.Nodes)
            Next
            entityList.AddRange(ReportingGroups)
            entityList.AddRange(Projects)
            entityList.AddRange(ProjectGroups)
            entityList.AddRange(Categories)
            entityList.AddRange(InterTankFlows)
            entityList.AddRange(Connectors)
            For Each spreadsheetOutp As SpreadsheetOutput In SpreadsheetOutputs
                ' Only outputs of type ProfileRatesPerCalendarDay are added; other spreadsheet
                ' outputs are left out.
                If spreadsheetOutp.OutputType = SpreadsheetOutput.OutputTypes.ProfileRatesPerCalendarDay Then
                    entityList.Add(spreadsheetOutp)
                End If
            Next
            Return entityList
        End Get
    End Property
    Public ReadOnly Property GetAllEntityInModelWithForecastProfile() As List(Of EntityInModelWithForecastProfile)
        Get
            ' Inter-tank flows and connectors are appended to the list returned by
            ' GetAllEntityInModelWithControllableForecastProfile, so they follow the controllable
            ' entities in the result.
            Dim entityList As List(Of EntityInModelWithForecastProfile) = GetAllEntityInModelWithControllableForecastProfile
            entityList.AddRange(InterTankFlows)
            entityList.AddRange(Connectors)
            Return entityList
        End Get
    End Property
End Class
