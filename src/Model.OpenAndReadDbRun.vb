' Loads a saved run from a database into this model by rebuilding its objects table by table, and
' returns how many objects could not be read cleanly. OpenAndReadDbRun checks read permission and
' reads the run's own row. It then queries each per-run table filtered on the run ID, builds one
' object per row and lets that object read the rest of the row itself. Later sections find their
' parents by name among objects built earlier: wells find reservoirs and nodes, spreadsheet inputs
' and outputs find calculations, and exports find forecasts, so the order of the sections matters.
' Most per-row failures are caught, counted and reported so that loading continues.
' m_IsReadingFromDatabase and OmitChecks stay True for the whole load and are cleared before two
' background reads start.
Imports MathNet.Numerics.IntegralTransforms
Imports System.Linq
Imports ScenarioDirName = FutureUtilities.FileDirectoryName
Imports ScenarioFileName = FutureUtilities.FileBaseName
Imports SpreadsheetGear

Partial Public Class Model
    Inherits Run
    Implements IComparable


#Region "Public Method: Integer OpenAndReadDbRun(DatabaseRun DbRunToOpen, Boolean SetLock)"
    ''' <summary>
    ''' The result counts rows that failed to build or had to be attached to a fallback parent, plus
    ''' the counts returned by the helper steps. Zero means no step reported a problem. SetLock only
    ''' has an effect when this model is not a forecast run.
    ''' </summary>
    Public Function OpenAndReadDbRun(ByVal DbRunToOpen As DatabaseRun, ByVal SetLock As Boolean) As Integer
        ' Both flags stay True until just before the method returns, so any code that checks them
        ' while objects are built sees a read in progress.
        m_IsReadingFromDatabase = True
        OmitChecks = True
        SetDatabase(DbRunToOpen.Database)
        ' The flags are reset before raising because Err.Raise throws and ends the method here, so
        ' the reset at the end is never reached.
        If Not DbRunToOpen.ReadPermission Then
            m_IsReadingFromDatabase = False
            OmitChecks = False
            Err.Raise(7001, "FUTURE.Application.CreateRunFromFile", "The run '" & DbRunToOpen.Name & "' cannot be opened, because you do not have read permission. See user '" & DbRunToOpen.LastModifiedBy & "' or a FUTURES administrator to get permission")
        End If
        ' CursorStore is only assigned when UseGUIs is True, and it is only restored under the
        ' same condition.
        Dim CursorStore As Windows.Forms.Cursor
        Dim NodeName As String
        Dim reservoir As Reservoir
        ' Starts at zero. Each caught failure, each fallback parent given to a well and each count
        ' returned by a helper step is added here.
        Dim NumberOfObjectsWithErrorsInRead As Integer
        If UseGUIs Then
            CursorStore = Windows.Forms.Cursor.Current
            Utilities.SetMicePointers(Windows.Forms.Cursors.WaitCursor)
            fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "'...")
        End If
        ' Stores both the ID and the object of the database run this model was loaded from.
        DatabaseRunOpenedFromID = DbRunToOpen.ID
        m_DatabaseRunOpenedFrom = DbRunToOpen
        ' Doubling single quotes lets the ID sit inside the quoted SQL literal; for example an ID
        ' ab'c becomes 'ab''c'. Every query below reuses this string.
        Dim RunIDForSql As String = Replace(DbRunToOpen.ID, "'", "''")
        Dim CommandString = "SELECT * FROM Runs WHERE  Run = '" & RunIDForSql & "'"
        Dim SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        ' The run's own row is read before any child object is created, so run-level properties
        ' are set first.
        ReadPropertiesFromRecordSet(SQLRecordSet, DbRunToOpen.ID, DbRunToOpen.Database, DbRunToOpen.DBformat)
        ' SQLRecordSet is reused for every table, so each section closes it before the next query
        ' opens a new one.
        SQLRecordSet.Close()
        SQLRecordSet = Nothing
        ' Only a model that is not a forecast run takes over the database ID. If SetLock is True
        ' it also locks the run with this session's ID. A forecast run keeps its own ID and sets
        ' no lock.
        If MeAsForecastRun Is Nothing Then
            ID = DbRunToOpen.ID
            If SetLock Then DbRunToOpen.SetLock(SessionRunID)
        End If
        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Project Groups)...")
        CommandString = "SELECT * FROM ProjectGroups WHERE  Run = '" & RunIDForSql & "' ORDER by IndexNumber"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        ' The EOF check skips MoveFirst on an empty result, so a run with no rows in this table
        ' just creates no objects of this kind.
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                ' A failing row is counted and reported, and the loop goes on. MoveNext sits
                ' outside the Try, so the loop still moves past the bad row.
                Try
                    ' A DB null in the name column becomes an empty string through the second
                    ' argument of RemoveDBNullsFromString.
                    NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("ProjectGroup").Value, "")
                    Dim x = New ProjectGroup(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Projects)...")
        ' Projects are read after project groups, and both are taken in IndexNumber order.
        CommandString = "SELECT * FROM Projects WHERE  Run = '" & RunIDForSql & "' ORDER by IndexNumber"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                Try
                    NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Project").Value, "")
                    Dim x = New Project(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (ActivityGroups)...")
        CommandString = "SELECT * FROM ActivityGroups WHERE  Run = '" & RunIDForSql & "' ORDER BY Name"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                ' Here the name is read before the Try. An error while reading the Name column is
                ' therefore not counted; it leaves the method instead. The same pattern appears in
                ' several sections below.
                NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Name").Value, "")
                Try
                    Dim x = New ActivityGroup(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        ' There is no loop here. Only the first row is used, and it goes to the single existing
        ' reservoirs container. With no rows, the container keeps its current state.
        CommandString = "SELECT * FROM GUIReservoirsContainers WHERE  Run = '" & RunIDForSql & "' ORDER by ReservoirsContainer"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Try
                Dim x = MyReservoirsContainer
                x.ReadPropertiesFromRecordSet(SQLRecordSet)
            Catch except As Exception
                NumberOfObjectsWithErrorsInRead += 1
                Utilities.ErrorsFromGUI(False, except, "")
            End Try
        End If
        SQLRecordSet.Close()
        ' The container's map labels and containers are read whether or not a row was found above.
        MyReservoirsContainer.MapModel.ReadLabelsAndContainersFromDatabase(DbRunToOpen.ID, DbRunToOpen.Database, False)

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Fields)...")
        CommandString = "SELECT * FROM GUIHCFields WHERE  Run = '" & RunIDForSql & "' ORDER by HCField"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                Try
                    NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("HCField").Value, "")
                    Dim x = New HCField(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Reservoirs)...")
        ' Reservoirs are built before wells because each well finds its reservoir by name.
        CommandString = "SELECT * FROM GUIReservoirs WHERE  Run = '" & RunIDForSql & "' ORDER BY Reservoir"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                Try
                    NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Reservoir").Value, "")
                    reservoir = New Reservoir(Me, NodeName)
                    reservoir.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Networks)...")
        ' The helper returns its own error count, which is added to the running total. Networks
        ' must exist before their map labels are read and before nodes are set up.
        NumberOfObjectsWithErrorsInRead +=
            SetUpNetworksFromDbRun(DbRunToOpen)

        ' Each network's map model reads its labels and containers from the same run once all
        ' networks exist.
        For Each network In Networks
            network.MapModel.ReadLabelsAndContainersFromDatabase(DbRunToOpen.ID, DbRunToOpen.Database, False)
        Next

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Nodes)...")
        ' Nodes come after networks and before wells, because wells find their parent node by
        ' name.
        NumberOfObjectsWithErrorsInRead +=
            SetUpNodesFromDbRun(DbRunToOpen)

        'then the OTHER wells
        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Wells)...")
        CommandString = "SELECT * FROM GUIWells WHERE  Run = '" & RunIDForSql & "' ORDER BY Well"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                Try
                    NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Well").Value, "")
                    ' A missing reservoir does not stop the well from being built. The well is
                    ' attached to ActiveReservoir instead, and one error is counted.
                    reservoir = ReservoirFoundFromName(RemoveDBNullsFromString(SQLRecordSet.Fields("Reservoir").Value, ""), False)
                    If reservoir Is Nothing Then
                        reservoir = ActiveReservoir
                        NumberOfObjectsWithErrorsInRead += 1
                    End If
                    Dim ParentNodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Parent").Value, "")
                    Dim aNode = NodeFoundFromName(ParentNodeName, False, False)
                    ' In a single-line If, both statements after Then are conditional, so the
                    ' fallback to the head node and the extra count happen together. A well
                    ' missing both its reservoir and its parent adds 2 to the count but is still
                    ' created.
                    If aNode Is Nothing Then aNode = ActiveNetwork.HeadNode : NumberOfObjectsWithErrorsInRead += 1
                    Dim y = New Well(aNode, reservoir, NodeName)
                    y.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()
        ' This pass runs only after every well exists. A well that fails here is counted and
        ' reported, and the remaining wells are still processed.
        For Each reservoir In Reservoirs
            For Each well In reservoir.WellSegments
                Try
                    well.SetUpSingleWellForIncAccFromNameIfNecessary()
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & well.Name & "'.")
                End Try
            Next 'well
        Next 'reservoir

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Reporting Groups)...")
        ' DISTINCT over GroupLabel and Id gives one row per label and Id pair. A label stored with
        ' two Ids therefore yields two rows and two constructor calls.
        CommandString = "SELECT DISTINCT GroupLabel, Id FROM ReportingGroup WHERE  Run = '" & RunIDForSql & "' ORDER BY GroupLabel"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("GroupLabel").Value, "")
                Try
                    ' NameCheck runs inside the Try, so a name it rejects by throwing is counted
                    ' and reported like any other construction failure.
                    NameCheck(NodeName)
                    Dim x = New ReportingGroup(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Categorisations)...")
        CommandString = "SELECT * FROM Categorisations WHERE  Run = '" & RunIDForSql & "'  ORDER BY Name"
        ' Categorisations are read before the category-member table is built and before categories
        ' are read.
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Name").Value, "")
                Try
                    Dim x = New Categorisation(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        ' This table is built just before categories are read and disposed right after that loop.
        ' It exists only while Category objects read their properties.
        GetDataTableOfAllCategoryMembers()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Categories)...")
        CommandString = "SELECT * FROM Categories WHERE  Run = '" & RunIDForSql & "' ORDER BY Name"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Name").Value, "")
                Try
                    Dim x = New Category(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        DisposeOfDataTableOfAllCategoryMembers()

        ' This step runs after both categorisations and categories exist, and its returned error
        ' count is added.
        NumberOfObjectsWithErrorsInRead +=
            SetUpCategoriesForSalesAllocationIfNecessary()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Inter-Tank Flows)...")
        CommandString = "SELECT * FROM InterTankFlows WHERE  Run = '" & RunIDForSql & "'  ORDER BY Name"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Name").Value, "")
                Try
                    Dim x = New InterTankFlow(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Connectors)...")
        ' Connectors are read after inter-tank flows, and both are taken in Name order.
        CommandString = "SELECT * FROM Connectors WHERE  Run = '" & RunIDForSql & "'  ORDER BY Name"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Name").Value, "")
                Try
                    Dim x = New Connector(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()


        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Planned Changes)...")
        CommandString = "SELECT * FROM GUIPlannedChanges WHERE  Run = '" & RunIDForSql & "' ORDER BY NameOfChange"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                Try
                    NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("NameOfChange").Value, "")
                    Dim x = New PlannedChange(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Curbs)...")
        CommandString = "SELECT * FROM Curbs WHERE  Run = '" & RunIDForSql & "' ORDER BY Name"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Name").Value, "")
                Try
                    Dim x = New Curb(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Recurrent Payments)...")
        CommandString = "SELECT * FROM RecurrentPayments WHERE  Run = '" & RunIDForSql & "' ORDER BY PaymentName"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                Try
                    NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("PaymentName").Value, "")
                    Dim x = New RecurrentPayment(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Work Sequences)...")
        ' The third constructor argument is passed as False for every work sequence loaded here.
        CommandString = "SELECT * FROM WorkSequences  WHERE  Run = '" & RunIDForSql & "' ORDER BY WorkSequenceName"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                Try
                    NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("WorkSequenceName").Value, "")
                    Dim x = New WorkSequence(Me, NodeName, False)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()


        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (User Permissions)...")
        ' Permissions are read into the model's two user lists. Unlike the other sections, this
        ' loop has no Try, so a value that cannot be converted ends the method.
        CommandString = "SELECT * FROM RunAccessLists WHERE Run = '" & RunIDForSql & "' ORDER BY FutureUser"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                ' Each row puts its user into exactly one list. A nonzero WritePermission puts the
                ' user in the write list, and zero puts the user in the read list.
                If CInt(SQLRecordSet.Fields("WritePermission").Value) <> 0 Then
                    UsersWithWritePermission.Add(CStr(SQLRecordSet.Fields("FutureUser").Value))
                Else
                    UsersWithReadPermission.Add(CStr(SQLRecordSet.Fields("FutureUser").Value))
                End If
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        SQLRecordSet = Nothing

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Spreadsheet Calculations)...")
        ' Calculations are read before inputs and outputs because both find their parent
        ' calculation by name.
        CommandString = "SELECT * FROM SpreadsheetCalculations WHERE  Run = '" & RunIDForSql & "' ORDER BY Name"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Name").Value, "")
                Try
                    Dim x = New SpreadsheetCalculation(Me, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Spreadsheet Inputs)...")
        CommandString = "SELECT * FROM SpreadsheetInputs WHERE  Run = '" & RunIDForSql & "' ORDER BY Name"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Name").Value, "")
                Try
                    Dim CalculationName = RemoveDBNullsFromString(SQLRecordSet.Fields("ParentCalculationName").Value, "")
                    ' If the parent lookup throws, the Catch below counts the row as a failure,
                    ' and later inputs still load.
                    Dim ParentSpreadsheetcalculation = SpreadsheetCalculationFoundFromName(CalculationName, True)
                    Dim x = New SpreadsheetInput(ParentSpreadsheetcalculation, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Spreadsheet Outputs)...")
        CommandString = "SELECT * FROM SpreadsheetOutputs WHERE  Run = '" & RunIDForSql & "' ORDER BY Name"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Name").Value, "")
                Try
                    Dim CalculationName = RemoveDBNullsFromString(SQLRecordSet.Fields("ParentCalculationName").Value, "")
                    ' This uses the same parent lookup as the inputs, so outputs depend on the
                    ' calculations section in the same way.
                    Dim ParentSpreadsheetcalculation = SpreadsheetCalculationFoundFromName(CalculationName, True)
                    Dim x = New SpreadsheetOutput(ParentSpreadsheetcalculation, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()


        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Time Steps)...")
        ' The time-step specification is read after all model objects and before the currency
        ' conversion and scenario creation.
        ReadTimeStepsSpecificationFromDb()

        ' This must come after work sequences are loaded, because it rescales their work items. A
        ' run stored in "MM $" is switched to "USD", and each work item's FixedCostElement is
        ' multiplied by 1,000,000; for example, 2.5 becomes 2,500,000. Once m_CurrencyString has
        ' changed, the condition no longer holds, so the scaling is applied at most once per load.
        If m_CurrencyString = "MM $" Then
            m_CurrencyString = "USD"
            For Each workSeq In WorkSequences
                For Each scenarioEntity As WorkSequenceProperties In workSeq.ScenarioEntities
                    For Each workItem In scenarioEntity.WorkItems
                        workItem.FixedCostElement *= 1000000
                    Next 'workitem
                Next 'scenario entity
            Next 'worsequence
        End If

        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading " & DbRunToOpen.Name & " (Scenario Properties)...")
        ' Scenario or forecast properties are created once all model objects are in place, and the
        ' helper's error count is added.
        NumberOfObjectsWithErrorsInRead +=
           CreateScenariosOrForecastProperties()

        ' With no scenarios, the model gets a new ID and a base scenario is built. That scenario
        ' reads the same database run itself, its error count is added, and it gets its own new
        ' ID, the fixed name "Scenario_1" and a description stamped with today's long date.
        If Scenarios.Count = 0 Then 'could happen if this was not set up via forcasterm
            SetNewID() 'This is a forecast run, or probably was at some stage
            'need to create initial scenario deal with this - set up one on one with Runs (but have scenarios as discussed!)
            Dim baseScenario = (New Scenario(Me))
            NumberOfObjectsWithErrorsInRead += baseScenario.OpenAndReadDbRun(DbRunToOpen)
            baseScenario.SetNewID()
            baseScenario.ScenarioName = "Scenario_1"
            baseScenario.Description = "Scenario created at " & Now().ToLongDateString() & " during conversion of old, simple run to a run using scenarios"
        End If

        ' Forecasts are created before spreadsheet exports because each export finds its parent
        ' forecast by name.
        CreateForecastsFromDBrun()
        If UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & DbRunToOpen.Name & "' (Spreadsheet Exports)...")
        CommandString = "SELECT * FROM SpreadsheetExports WHERE  Run = '" & RunIDForSql & "' ORDER BY Name"
        SQLRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(CommandString)
        If Not SQLRecordSet.EOF Then
            SQLRecordSet.MoveFirst()
            Do While Not SQLRecordSet.EOF
                NodeName = RemoveDBNullsFromString(SQLRecordSet.Fields("Name").Value, "")
                Try
                    Dim CalculationName = RemoveDBNullsFromString(SQLRecordSet.Fields("ParentForecastName").Value, "")
                    ' An export whose forecast lookup throws is counted and reported through the
                    ' Catch, like any other row.
                    Dim ParentFC = ForecastFoundFromName(CalculationName)
                    Dim x = New SpreadsheetExport(ParentFC, NodeName)
                    x.ReadPropertiesFromRecordSet(SQLRecordSet)
                Catch except As Exception
                    NumberOfObjectsWithErrorsInRead += 1
                    Utilities.ErrorsFromGUI(False, except, "Error encountered when creating '" & NodeName & "'.")
                End Try
                SQLRecordSet.MoveNext()
            Loop
        End If
        SQLRecordSet.Close()

        ' The status text and the cursor saved at the start are restored only in GUI mode, which
        ' matches how they were changed.
        If UseGUIs Then fMainForm.UpdateStatusBarText("Ready")
        If UseGUIs Then Utilities.SetMicePointers(CursorStore)

        ' The flags are cleared before the background reads start, so those reads begin with
        ' checks enabled and reading marked as finished.
        OmitChecks = False
        m_IsReadingFromDatabase = False
        ' Neither background read adds anything to the returned count. The count covers only the
        ' synchronous steps above.
        ReadWellHistoricalsFromDatabase_Async()
        PopulateTablesFromDatabase_Async() 'run this async - that is don't wait for it to finish
        ' The total can count the same well twice when both its reservoir and its parent fell
        ' back, and it includes the counts returned by the helper steps.
        Return NumberOfObjectsWithErrorsInRead
    End Function
#End Region

End Class
