' Validates entity names, copies the database items a model depends on into another database, and
' tears a model down. NameCheck trims a name and checks it without regard to case against Entities
' and OtherWorkItems. It either throws or keeps adding a copy suffix until the name is free.
' CopyInputTablesToAnotherDatabase first gathers the IDs of referenced runs, pipelines, background
' images and spreadsheets into lists with no repeats, then marks each item as a copy and pastes it
' into the destination head folder. Delete empties every child collection, clears the fields,
' detaches the model from the application and calls the base Delete last.
Imports System
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Math
Imports System.Windows.Forms
Imports System.Linq
Imports Microsoft.Win32
Imports FUTURE.NodeProperties
Imports FUTURE.Utilities
Imports FUTURE.Model
Imports Syncfusion.XlsIO

Partial Public Class Model
    Inherits Run
    Implements IComparable
    '==========================================================
    '>>>>>>>>>>>>>>>>>>>>>>>  DECLARATIONS  <<<<<<<<<<<<<<<<<<<
    '==========================================================

    '==========================================================
    '>>>>>>>>>>>>>>>>>>>>>>>  BASIC FUNCTIONS  <<<<<<<<<<<<<<<<
    '==========================================================
    Public Overridable Sub NameCheck(ByRef NameToBeChecked As String,
                           Optional ByVal ObjectToBeRenamed As Object = Nothing,
                           Optional ByVal IncrementNameIfNotUnique As Boolean = False)
        'SHOULD THIS BE CASE SENSITIVE OR NOT?
        'Currently testing using the lower case name in case the database is not case sensitive
        Dim NameIsNotUnique As Boolean
        Dim Entity As EntityInModel
        Dim ExistingTypeAsString As String
        NameToBeChecked = Trim(NameToBeChecked)
        ' The name is trimmed in place first, so a name of only spaces is caught here, and the
        ' caller's variable gets the trimmed text even when the check passes.
        If NameToBeChecked = "" Then Throw New InvalidEntityNameException("A name has been set to nothing")
        ' Names end up inside SQL literals, so a quote is refused outright rather than escaped.
        If InStr(NameToBeChecked, "'") > 0 Then Throw New InvalidEntityNameException("The name " & NameToBeChecked &
                                                                                     " should not contain a single quote, ', since this has a special meaning in SQL")
        ' Lookups use the lower-case key, so "Well1" and "WELL1" count as the same name.
        Dim TestName As String = NameToBeChecked.ToLower
        Dim ExistingWorkItem As WorkItem
        ' A match against ObjectToBeRenamed itself is not a clash, so an object can keep or re-set
        ' its own name.
        If Entities.Contains(TestName) AndAlso Entities(TestName) IsNot ObjectToBeRenamed Then
            NameIsNotUnique = True
            ' Entity is only assigned in this branch, so a clash with a work item is raised with a
            ' Nothing entity.
            Entity = Entities(TestName) : ExistingTypeAsString = Entity.GetType.Name
        ElseIf OtherWorkItems.Contains(TestName) AndAlso OtherWorkItems(TestName) IsNot ObjectToBeRenamed Then
            NameIsNotUnique = True
            ExistingTypeAsString = "WorkItem"
        End If

        If NameIsNotUnique Then
            If IncrementNameIfNotUnique Then
                ' The suffixed name is checked again by recursion, so the suffix keeps being
                ' applied until no entity or work item holds the name.
                NameToBeChecked = NameWithCopySuffix(NameToBeChecked)
                NameCheck(NameToBeChecked, ObjectToBeRenamed, True)
            Else
                Dim Msg As String = "The name '" & NameToBeChecked & "' is already used by a " & ExistingTypeAsString
                ' Before throwing, the ByRef name is replaced with a GUID-tagged one, so a caller
                ' that keeps the variable holds a name that cannot clash again.
                NameToBeChecked = String.Format("{0}_ERROR_DUPLICATE_{1}", NameToBeChecked, Guid.NewGuid.ToString)
                Throw New InvalidEntityNameException(Msg, Entity)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only items the model references are copied, each at most once, and IDs that no longer
    ''' resolve in the source Database are passed over.
    ''' </summary>
    Friend Sub CopyInputTablesToAnotherDatabase(ByVal DestinationDatabase As FUTUREDatabase)
        Dim WellsList As New StringCollection()
        Dim ListOfPipelinesToCopy As New StringCollection()
        Dim ListOfPigturesToCopy As New StringCollection()
        Dim ListOfSensitivityAnalysesToCopy As New StringCollection()
        If DestinationDatabase Is Nothing Then Throw New ApplicationException("Destination database not found")
        ' WellsList holds run IDs, starting with the historical and well-test runs when they are
        ' set.
        If HistoricalSpectre IsNot Nothing Then WellsList.Add(HistoricalSpectreID)
        If WellTestSpectre IsNot Nothing Then WellsList.Add(WellTestSpectreID)
        For Each Reservoir In Reservoirs
            For Each ReservoirP As ReservoirProperties In Reservoir.ScenarioEntities
                'WARNING: DELIBERATELY IGNORING THE SIMPLER CASE WHERE ONLY THE PRIMARY VARIABLE IN THE SCH IS AN INPUT
                'BECAUSE OTHERWISE IT WOULD BE EXPENSIVE TO UNLOAD AND LOAD THE SCHEDULES HERE
                If ReservoirP.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table And Not ReservoirP.ProductionModel.TableIsAdjustable And
                    Not String.IsNullOrWhiteSpace(ReservoirP.ProductionModel.TableFromProfile.RunID) AndAlso
                   Not WellsList.Contains(ReservoirP.ProductionModel.TableFromProfile.RunID) Then
                    WellsList.Add(ReservoirP.ProductionModel.TableFromProfile.RunID)
                End If
            Next
            For Each Well As Well In Reservoir.WellSegments
                For Each WellP As WellProperties In Well.ScenarioEntities
                    ' Well scenarios follow the same rule as reservoir scenarios and share the
                    ' same list, so a run used by both is pasted once.
                    If WellP.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table And Not WellP.ProductionModel.TableIsAdjustable And
                        Not String.IsNullOrWhiteSpace(WellP.ProductionModel.TableFromProfile.RunID) AndAlso
                        Not WellsList.Contains(WellP.ProductionModel.TableFromProfile.RunID) Then
                        WellsList.Add(WellP.ProductionModel.TableFromProfile.RunID)
                    End If
                Next
            Next
        Next
        For Each Network In Networks
            For Each Node In Network.Nodes
                For Each NodeP As NodeProperties In Node.ScenarioEntities
                    If NodeP.TopPipeline IsNot Nothing Then
                        ' Pipelines from nodes and from planned changes share one list, so a
                        ' pipeline used by both is copied once.
                        If Not ListOfPipelinesToCopy.Contains(NodeP.TopPipeline.DatabaseId) Then ListOfPipelinesToCopy.Add(NodeP.TopPipeline.DatabaseId)
                    End If
                Next
            Next
        Next
        For Each PlannedChange In PlannedChanges
            For Each PlannedChangePIP As PlannedChangeProperties In PlannedChange.ScenarioEntities
                If Not String.IsNullOrWhiteSpace(PlannedChangePIP.PipelineId) Then
                    If Not ListOfPipelinesToCopy.Contains(PlannedChangePIP.PipelineId) Then ListOfPipelinesToCopy.Add(PlannedChangePIP.PipelineId)
                End If
            Next
        Next
        For Each Network In Networks
            Dim ImageGuid As Guid = Network.MapModel.BackgroundImageGuid
            ' A Guid compared with Nothing tests for Guid.Empty, so networks without a background
            ' image add nothing.
            If Not ImageGuid = Nothing Then
                If Not ListOfPigturesToCopy.Contains(ImageGuid.ToString) Then ListOfPigturesToCopy.Add(ImageGuid.ToString)
            End If
        Next
        For Each item In WellsList
            Dim sa As DatabaseRun = Database.DatabaseRunFromId(item)
            If sa IsNot Nothing Then
                sa.CutCopyStatus = DatabaseItem.CutCopyStates.ftCopy
                ' Runs are pasted with two extra flags that the pipeline, image and spreadsheet
                ' pastes below do not pass.
                sa.Paste(DestinationDatabase.HeadFolder, True, False)
            End If
        Next

        For Each item In ListOfPipelinesToCopy
            Dim P As DatabasePipeline = Database.DatabasePipelineFromId(item)
            If P IsNot Nothing Then
                P.CutCopyStatus = DatabaseItem.CutCopyStates.ftCopy
                P.Paste(DestinationDatabase.HeadFolder)
            End If
        Next
        For Each picture In ListOfPigturesToCopy
            Dim Image As DatabaseImage = Database.DatabaseImageFromId(picture)
            If Image IsNot Nothing Then
                Image.CutCopyStatus = DatabaseItem.CutCopyStates.ftCopy
                Image.Paste(DestinationDatabase.HeadFolder)
            End If
        Next
        ' Several calculations may point to the same spreadsheet, so spreadsheets are kept by
        ' reference without repeats before pasting.
        Dim listOfSpreadsheets As New List(Of DatabaseSpreadsheet)()
        Dim thisSpreadsheet As DatabaseSpreadsheet
        For Each SC In SpreadsheetCalculations
            thisSpreadsheet = SC.DbSpreadsheet
            ' Or does not short-circuit, so Contains also runs for a Nothing spreadsheet; either
            ' condition skips the entry.
            If thisSpreadsheet Is Nothing Or listOfSpreadsheets.Contains(thisSpreadsheet) Then Continue For
            listOfSpreadsheets.Add(thisSpreadsheet)
        Next
        For Each thisSpreadsheet In listOfSpreadsheets
            thisSpreadsheet.CutCopyStatus = DatabaseItem.CutCopyStates.ftCopy
            thisSpreadsheet.Paste(DestinationDatabase.HeadFolder)
        Next
    End Sub

    '==========================================================
    '>>>>>>>>>>>>>>>>>>>>>>>>>  DESTRUCTORS  <<<<<<<<<<<<<<<<<<
    '==========================================================
    Public Overridable ReadOnly Property MeAsForecastRun As ForecastRun
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Sub Delete()
        ' The closing flag is raised before any child is deleted, so code that reads it during the
        ' teardown sees the model as closing.
        m_IsClosing = True
        ' The scenarios are copied to an array, so the loop stays valid if a deletion changes
        ' Scenarios.
        For Each Scenario In Scenarios.ToArray
            Scenario.Delete()
        Next
        RemoveLockFromDB()
        ' The current cursor is saved so it can be put back at the end, which only happens for a
        ' plain model with GUIs on.
        Dim OldMice As Cursor = Cursor.Current
        Dim NewMice As Cursor
        If UseGUIs Then
            NewMice = Cursors.WaitCursor
            SetMicePointers(NewMice)
        End If
        If UserEdits IsNot Nothing Then
            ' Item 0 is deleted again and again, so the loop only moves on if each Delete takes
            ' its edit out of UserEdits.
            Do While UserEdits.Any
                UserEdits.Item(0).Delete()
            Loop
            UserEdits = Nothing
        End If
        For Each Flow In InterTankFlows.ToArray
            Flow.Delete(Nothing)
        Next

        ' Each child loop takes the first item and deletes it. A Nothing entry is removed
        ' directly, because deleting it is impossible and it would otherwise stay at index 0 for
        ' good.
        While m_SpreadsheetCalculations IsNot Nothing AndAlso m_SpreadsheetCalculations.Count > 0
            Dim SpCal As SpreadsheetCalculation = m_SpreadsheetCalculations.Item(0)
            If SpCal Is Nothing Then m_SpreadsheetCalculations.Remove(SpCal) Else SpCal.Delete(Nothing)
        End While

        While m_Categorisations IsNot Nothing AndAlso m_Categorisations.Count > 0
            Dim Catg As Categorisation = m_Categorisations.Item(0)
            If Catg Is Nothing Then m_Categorisations.Remove(Catg) Else Catg.Delete(Nothing)
        End While

        While m_Forecasts IsNot Nothing AndAlso m_Forecasts.Count > 0
            Dim Forecast As ForecastDefinition = m_Forecasts.Item(0)
            If Forecast Is Nothing Then
                m_Forecasts.Remove(Forecast)
            Else
                Forecast.Delete(Nothing)
            End If
        End While

        While m_WorkSequences IsNot Nothing AndAlso m_WorkSequences.Any
            Dim WorkSeq As WorkSequence = m_WorkSequences.Item(0)
            If WorkSeq IsNot Nothing Then
                WorkSeq.Delete(Nothing)
            Else
                m_WorkSequences.Remove(WorkSeq)
            End If
        End While

        While ReportingGroups IsNot Nothing AndAlso ReportingGroups.Any
            Dim RepGr As ReportingGroup = ReportingGroups.Item(0)
            If RepGr IsNot Nothing Then
                RepGr.Delete(Nothing)
            Else
                ReportingGroups.Remove(RepGr)
            End If
        End While

        While RecurrentPayments IsNot Nothing AndAlso RecurrentPayments.Any
            Dim RecPay As RecurrentPayment = RecurrentPayments.Item(0)
            If RecPay IsNot Nothing Then
                RecPay.Delete(Nothing)
            Else
                RecurrentPayments.Remove(RecPay)
            End If
        End While

        While m_Networks IsNot Nothing AndAlso m_Networks.Any
            Dim Net As Network = m_Networks.Item(0)
            If Net IsNot Nothing Then
                Net.Delete(Nothing)
            Else
                m_Networks.Remove(Net)
            End If
        End While
        While m_Reservoirs IsNot Nothing AndAlso m_Reservoirs.Any
            Dim Res As Reservoir = m_Reservoirs.Item(0)
            If Res IsNot Nothing Then
                Res.Delete(Nothing)
            Else
                m_Reservoirs.Remove(Res)
            End If
        End While
        ' The container is deleted without a Nothing check after its reservoirs are gone, so it
        ' must exist when Delete runs.
        m_ReservoirsContainer.Delete(Nothing)
        m_ReservoirsContainer = Nothing
        While m_PlannedChanges IsNot Nothing AndAlso m_PlannedChanges.Any
            Dim Ch As PlannedChange = m_PlannedChanges.Item(0)
            If Ch IsNot Nothing Then
                Ch.Delete(Nothing)
            Else
                m_PlannedChanges.Remove(Ch)
            End If
        End While
        While m_Projects IsNot Nothing AndAlso m_Projects.Count > 0
            Dim Proj As Project = m_Projects.Item(0)
            If Proj Is Nothing Then
                m_Projects.Remove(Proj)
            Else
                Proj.Delete(Nothing)
            End If
        End While
        While m_ProjectGroups IsNot Nothing AndAlso m_ProjectGroups.Count > 0
            Dim Group As ProjectGroup = m_ProjectGroups.Item(0)
            If Group Is Nothing Then
                m_ProjectGroups.Remove(Group)
            Else
                Group.Delete(Nothing)
            End If
        End While

        While m_HCFields IsNot Nothing AndAlso m_HCFields.Count > 0
            Dim Mini As HCField = m_HCFields.Item(0)
            If Mini Is Nothing Then
                m_HCFields.Remove(Mini)
            Else
                Mini.Delete(Nothing)
            End If
        End While

        ' The collections are dropped only after they have been emptied, so the child deletions
        ' above could still reach them.
        m_Forecasts = Nothing
        m_ProjectGroups = Nothing
        m_Projects = Nothing
        m_Networks = Nothing
        m_Reservoirs = Nothing
        m_ActiveNetwork = Nothing
        m_PlannedChanges = Nothing
        m_HCFields = Nothing
        m_Categorisations = Nothing
        m_Categories = Nothing
        Scenarios = Nothing
        ' MeAsForecastRun is Nothing in this class, so a plain model leaves FutureApp.Models and
        ' refreshes the GUI, while a type that returns a ForecastRun skips this step.
        If MeAsForecastRun Is Nothing Then
            If FutureApp.Models.Contains(Me) Then FutureApp.Models.Remove(Me)
            If UseGUIs Then
                ' The main connection is only closed for Jet databases.
                If Database.DatabaseType = DatabaseType.ftMicrosoftJet Then
                    Database.CloseMainConnection()
                End If
                Database.RaiseGuiNeedsUpdatingEvent(Me)
                SetMicePointers(OldMice)
                fMainForm.UpdateStatusBarText("Ready")
            End If
        End If

        ' The base Delete runs last, after every child and GUI step.
        MyBase.Delete()
    End Sub

    Friend Sub RemoveLockFromDB()
        ' The model's database record is read through the default property with False. The lock is
        ' removed only if this session holds it, so a lock held by another session stays.
        Dim CurrentDbModel As DatabaseRun = Me(False)
        If CurrentDbModel IsNot Nothing Then
            If CurrentDbModel.IDofSessionLockingRun = SessionRunID Then CurrentDbModel.RemoveLock(False)
        End If
    End Sub

    ''' <summary>
    ''' Each scenario gets a new ID along with the model, and the loop is skipped once Delete has
    ''' set Scenarios to Nothing.
    ''' </summary>
    Public Overrides Sub SetNewID()
        MyBase.SetNewID()
        If Scenarios IsNot Nothing Then
            For Each item In Scenarios
                item.SetNewID()
            Next
        End If
    End Sub

    Public Overrides ReadOnly Property RunType As DatabaseRun.RunTypes
        Get
            Return DatabaseRun.RunTypes.Model
        End Get
    End Property

    Public Overrides ReadOnly Property RunTypeAsString As String
        Get
            Return "Model"
        End Get
    End Property

    Private Sub ReadTimeStepsSpecificationFromDb()
        ' Quotes in the ID are doubled to make a valid SQL literal, and rows are ordered by
        ' EndDate so the specifications come in date order.
        Dim SQLstring As String = "SELECT * FROM TimeStepsSpecifications WHERE Run = '" & Replace(ID, "'", "''") & "' ORDER by EndDate"
        Dim DBTable As DataTable = Database.OpenDataTable(SQLstring, Nothing)
        TimeSteps.ReadSpecificationsFromDataTable(DBTable)
        ' The table is disposed as soon as the time steps have been read from it.
        DBTable.Dispose()
    End Sub

    ''' <summary>
    ''' Builds a text listing the counts that differ between what was saved in the database record
    ''' and what was read into memory, one line per kind, or an empty text when all agree.
    ''' </summary>
    Friend Function GetListOfMissingData() As String
        Dim MissingString As String = ""
        Dim FR As DatabaseRun = Me(False)
        ' When NumberOfReservoirs is -999, no comparison is made and the empty text is returned.
        If FR.NumberOfReservoirs <> -999 Then
            If FR.NumberOfReservoirs <> Reservoirs.Count Then MissingString = "Reservoirs originally saved = " & FR.NumberOfReservoirs & " ; read now = " & Reservoirs.Count & ". " & vbLf
            Dim NodeCount As Integer
            Dim Count As Integer = WellElements().Count
            If FR.NumberOfWells <> Count Then MissingString = MissingString & "Wells originally saved = " & FR.NumberOfWells & "  ; read now = " & Count & ". " & vbLf
            NodeCount = NumberOfNodes()
            ' The totals, wells included, are compared, but the message shows nodes without wells.
            ' For example, 50 saved nodes with 20 saved wells is reported as 30.
            If FR.NumberOfNodes <> NodeCount Then MissingString = MissingString & "Nodes originally saved = " & (FR.NumberOfNodes - FR.NumberOfWells).ToString & "  ; read now = " & (NodeCount - Count).ToString & ". " & vbLf
            If FR.NumberOfChanges <> PlannedChanges.Count Then MissingString = MissingString & "Planned Changes originally saved = " & FR.NumberOfChanges & "  ; read now = " & PlannedChanges.Count & ". " & vbLf
            If FR.NumberOfCurbs <> Curbs.Count Then MissingString = MissingString & "Curbs originally saved = " & FR.NumberOfCurbs & "  ; read now = " & Curbs.Count & ". " & vbLf
            If FR.NumberOfProjects <> Projects.Count Then MissingString = MissingString & "Projects originally saved = " & FR.NumberOfProjects & "  ; read now = " & Projects.Count & ". " & vbLf
        End If
        FR = Nothing
        Return MissingString
    End Function

    ''' <summary>
    ''' Returns how many nodes failed. One failure is reported without halting the loop, so the
    ''' other nodes are still set up.
    ''' </summary>
    Protected Function SetUpCategoriesForSalesAllocationIfNecessary() As Integer
        Dim ErrorCounter As Integer
        For Each Net As Network In Networks
            ' Secondary networks are left out, so only nodes of the other network types get
            ' categories.
            If Net.NetworkType = Network.NetworkTypeList.Secondary Then Continue For
            For Each N In Net.Nodes
                Try
                    N.SetUpCategoryForSalesAllocationFromNameIfNecessary()
                Catch ex As Exception
                    ErrorCounter += 1
                    ErrorsFromGUI(False, ex, "", Nothing)
                End Try
            Next
        Next
        Return ErrorCounter
    End Function

    Friend ReadOnly Property IsReadingFromDatabase As Boolean
        Get
            Return m_IsReadingFromDatabase
        End Get
    End Property

    ''' <summary>
    ''' True only while reading, when the database record exists and its DBformat is lower than the
    ''' given one. For example, DBformat 5 against 7 gives True, and 7 against 7 gives False.
    ''' </summary>
    Friend ReadOnly Property IsReadingFromDatabaseWithOlderFormat(ByVal ThanThisDbFormat As Integer) As Boolean
        Get
            Dim ItsOlder As Boolean = False
            ' And does not short-circuit, so the record is fetched even when the model is not
            ' reading.
            If Me.IsReadingFromDatabase And Me(False) IsNot Nothing AndAlso Me(False).DBformat < ThanThisDbFormat Then ItsOlder = True
            Return ItsOlder
        End Get
    End Property

End Class
