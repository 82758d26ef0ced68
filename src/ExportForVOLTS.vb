' Exports monthly volumes per entity to the ExportForVOLTS table, either from one run or as the
' difference between two runs in the same database. The Load handler fills the form from the
' active model, and the browse buttons let the user change the database and pick runs. The OK
' handler does the export: it empties the table, then for each entity name in the first run it
' loads the profile columns as xyFunction curves. It steps month by month from the first to the
' last profile date, writing one row per month through a SqlInsertion batch that is submitted at
' the end.
Option Strict Off
Option Explicit On

Imports FUTUREdata
Imports FUTUREsupportingclasses

Friend Class ExportForVOLTS
	Inherits FutureBaseModalForm

''' <summary>
''' Builds the designer controls first, so that ApplyOSFont has controls on the form to restyle.
''' </summary>
Public Sub New()
    MyBase.New()
    'This call is required by the Windows Form Designer.
    InitializeComponent()
    FormTools.ApplyOSFont(Me)
End Sub

''' <summary>
''' Lets the user pick a database file and puts its path in dbBox. Changing that text also clears
''' both run boxes through DBBox_TextChanged. Any error goes to the Handler label, which reports it
''' and restores the cursor.
''' </summary>
Private Sub browse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles browse.Click
    Dim dbfileOpen As System.Windows.Forms.OpenFileDialog
    On Error GoTo Handler   'Fix 8720
    Utilities.SetMicePointers(System.Windows.Forms.Cursors.WaitCursor)

    dbfileOpen = New FutureOpenFileDialog().OFD

    With dbfileOpen
        .FileName = ""
        .Title = "Specify database"
        .ShowDialog(Module1.fMainForm)
        ' An empty FileName after ShowDialog means no file was chosen. In that case dbBox is left
        ' as it was, and the wait cursor set above is reset before leaving.
        If Len(.FileName) = 0 Then
            Utilities.SetMicePointers(System.Windows.Forms.Cursors.Default)
            Exit Sub
        End If

        dbBox.Text = .FileName
    End With

    dbfileOpen = Nothing
    Utilities.SetMicePointers(System.Windows.Forms.Cursors.Default)
    Exit Sub
Handler:
    Utilities.ErrorsFromGUI(True, Nothing, "", Nothing)
    Utilities.SetMicePointers(System.Windows.Forms.Cursors.Default)
End Sub

''' <summary>
''' Closes the dialog without exporting; any error during Close is ignored.
''' </summary>
Private Sub cancelbutton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cancelbutton_Renamed.Click
    On Error Resume Next
    Close()
End Sub

''' <summary>
''' Run names are looked up in the database named in dbBox. Whenever that path changes, the run
''' boxes are emptied so a run name is never paired with a different database.
''' </summary>
Private Sub DBBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dbBox.TextChanged
    On Error Resume Next
    futureRunBox.Clear()
    futureRunBox2.Clear()
End Sub

''' <summary>
''' Shows the second run's label, box and browse button for the difference export. Nothing happens
''' when the option is unchecked, because singleRunOption_CheckedChanged hides them when its own
''' option becomes checked. eventSender is late-bound here (Option Strict Off) so that Checked can
''' be read.
''' </summary>
Private Sub differenceOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles differenceOption.CheckedChanged
    On Error Resume Next
    If eventSender.Checked Then
        run1Label.Text = "FUTURES Case 1"
        run2Label.Visible = True
        futureRunBox2.Visible = True
        runBrowse2.Visible = True
    End If
End Sub

''' <summary>
''' Fills the dialog from the active model so the user need not retype the database, run and target
''' run name. With On Error Resume Next, a failing step is skipped and the rest still runs.
''' </summary>
Private Sub ExportForVOLTS_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    On Error Resume Next
    FormTools.ConstrainSizeToVisibleScreenArea(Me)    'Fix 8255

    ' Sets the initial single-run or two-run layout by calling the handler directly with the
    ' option button as sender.
    singleRunOption_CheckedChanged(singleRunOption, New System.EventArgs())
    Dim rs As FutureRecordSet
    Dim sqlStr As String

    Dim thisRun As Run

    ' With no active model, the boxes and layout are left as the designer and the call above set
    ' them.
    thisRun = Module1.FutureApp.ActiveModel
    If thisRun Is Nothing Then Exit Sub

    ' dbBox is set before futureRunBox because setting dbBox fires DBBox_TextChanged, which clears
    ' the run boxes. In the other order, the run name filled in below would be wiped.
    dbBox.Text = thisRun.Database.Address
    If Not thisRun.DatabaseRunOpenedFrom(False) Is Nothing Then
        futureRunBox.Text = thisRun.DatabaseRunOpenedFrom(False).LongName
    End If

    'The following code loads the boxes with the values already initialised. so that
    'the user does not have to enter it all in himself
    If Not thisRun.Database Is Nothing Then
        ' Reuses the run name written by an earlier export. Only the first distinct value is
        ' shown, and an empty table leaves voltsRunBox unchanged.
        sqlStr = "SELECT DISTINCT RunNameForVOLTS FROM ExportForVOLTS"
        rs = thisRun.Database.OpenReadOnlyRecordSet(sqlStr)
        If Not (rs.EOF Or rs.BOF) Then
            rs.MoveFirst()
            voltsRunBox.Text = rs.Fields("RunNameForVOLTS").Value
        End If
        rs.Close()
        rs = Nothing
    End If
End Sub

''' <summary>
''' Runs the whole export. Each Return or Exit Sub inside the Try still passes through Finally, so
''' the cursor is restored and the dialog closes on every path, including the validation failures
''' below.
''' </summary>
Private Sub okButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
    Try
        Dim runBox As String
        Dim runBox2 As String
        Dim voltsRunBoxSelection As String
        Dim runNameForFuture As String
        Dim future_db As FUTUREDatabase

        ' Start time for the elapsed-time message shown after the background writes have finished.
        Dim startTime As Date = Now
        Dim timeTaken As TimeSpan
        Dim msg As String

        Utilities.SetMicePointers(System.Windows.Forms.Cursors.WaitCursor)

        runBox = Trim(futureRunBox.Text)
        If differenceOption.Checked Then
            runBox2 = Trim(futureRunBox2.Text)
            ' In the difference case, the name stored in RunNameForFUTURE records both runs. For
            ' example, runs "Base" and "Alt" give "(Base) - (Alt)".
            runNameForFuture = "(" & runBox & ") - (" & runBox2 & ")"
        Else
            runNameForFuture = runBox
        End If

        voltsRunBoxSelection = Trim(voltsRunBox.Text)

        ' The database is resolved from the text in dbBox, not from the active model, so a
        ' database picked with the browse button is used even if it differs from the model's.
        future_db = Module1.FutureApp.FutureDatabaseFromAddress(dbBox.Text)
        If future_db Is Nothing Then
            EvvezoTaskDialog.EvvezoMsgBox("Unable to connect to database " & dbBox.Text, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
            Utilities.SetMicePointers(System.Windows.Forms.Cursors.Default)
            Exit Sub
        End If

        Dim run As DatabaseRun
        ' The run is found by its long name as typed or picked, and it must allow reading before
        ' any rows are deleted.
        run = future_db.DatabaseRunFromLongName(runBox)
        If run Is Nothing Then
            EvvezoTaskDialog.EvvezoMsgBox("Unable to find the run '" & runBox & "'", MsgBoxStyle.Critical, "Evvezo FUTURES")
            Return
        End If
        If Not run.ReadPermission Then
            EvvezoTaskDialog.EvvezoMsgBox("You do not have read permission for the run '" & runBox & "'.", MsgBoxStyle.Critical, "Evvezo FUTURES")
            Return
        End If

        Dim run2 As DatabaseRun
        If differenceOption.Checked Then
            ' The second run is resolved and checked only in difference mode; otherwise run2 stays
            ' Nothing and is never read.
            run2 = future_db.DatabaseRunFromLongName(runBox2)
            If run2 Is Nothing Then
                EvvezoTaskDialog.EvvezoMsgBox("Unable to find the run '" & runBox2 & "'", MsgBoxStyle.Critical, "Evvezo FUTURES")
                Return
            End If
            If Not run2.ReadPermission Then
                EvvezoTaskDialog.EvvezoMsgBox("You do not have read permission for the run '" & runBox2 & "'.", MsgBoxStyle.Critical, "Evvezo FUTURES")
                Return
            End If
        End If

        ''Code added 25 September 2003 to delete all existing rows before the new ones are written
        ''_______________________________________________________________________________
        Dim sqlExportOilStr As String = "DELETE FROM ExportForVOLTS"
        ' Every existing row in ExportForVOLTS is removed, not just rows for this run, so the
        ' table only ever holds the latest export.
        future_db.Execute(sqlExportOilStr, True)

        ' Entity names come from the first run's profile table only. An entity that exists only in
        ' the second run is not exported.
        Dim ssql As String = "SELECT DISTINCT Name FROM " & run.NameOfTableContainingProfiles & " WHERE Run = '" & Replace(CStr(run.ID), "'", "''") & "'  ORDER BY Name"

        Dim nameRS As FutureRecordSet = future_db.OpenReadOnlyRecordSet(ssql)

        ' Err.Raise throws an exception here, which the Catch below reports, so a run with no
        ' entities writes nothing after the delete.
        If nameRS.EOF Then
            nameRS.Close()
            Err.Raise(7001, "FUTURE.ExportForVOLTS.okButton_Click", "No wells found in the run " & runBox)
        Else
            nameRS.MoveFirst()
        End If

        Dim prod_plot_sql As String
        Dim prod_plot_record_set As FutureRecordSet

        Dim sqlInsert As SqlInsertion
        ' The AddField calls fix the column list and types of the insert. Every column is then set
        ' through ChangeValue before each row is submitted.
        sqlInsert = New SqlInsertion(future_db)
        With sqlInsert
            .TableName = "ExportForVOLTS"

            .AddField("RunNameForFUTURE", runNameForFuture, FutureDataType.ftString)
            .AddField("RunNameForVOLTS", voltsRunBoxSelection, FutureDataType.ftString)
            .AddField("EntityName", "Dummy6984783", FutureDataType.ftString)
            .AddField("DateAtStartOfMonth", Date.MinValue, FutureDataType.ftDate)
            'Potentially there are different time periods for difference plots for different variables
            'So start and end dates will have to be done on variable-by-variable basis in the difference case
            .AddField("Oil", 0.0, FutureDataType.ftdouble)
            .AddField("ProducedGas", 0.0, FutureDataType.ftdouble)
            .AddField("InjectionGas", 0.0, FutureDataType.ftdouble)
            .AddField("InjectionWater", 0.0, FutureDataType.ftdouble)
            .AddField("ProducedWater", 0.0, FutureDataType.ftdouble)
            .AddField("LiftGas", 0.0, FutureDataType.ftdouble)

            ' Do...Loop Until runs the body before testing EOF, which is safe because the EOF
            ' check above ensured at least one name.
            Do        'until all the wells processed
                Dim entityName As String

                ' Each pass handles the entity at the current cursor position of nameRS; MoveNext
                ' at the end of the body advances it.
                entityName = nameRS.Fields("Name").Value

                sqlInsert.ChangeValue("EntityName", entityName)
                ' Only the columns the entity has volumes for are changed below, so each starts at 0
                ' here rather than keeping the last value of the entity before.
                For Each column As String In {"Oil", "ProducedGas", "InjectionGas", "InjectionWater", "ProducedWater", "LiftGas"}
                    sqlInsert.ChangeValue(column, 0.0)
                Next

                Dim bValidOil As Boolean
                Dim bValidGas As Boolean
                Dim bValidWater As Boolean
                Dim bValidGasInj As Boolean
                Dim bValidWaterInj As Boolean
                Dim bValidLiftGas As Boolean

                'Each well is to be processed in turn

                prod_plot_sql = "SELECT * FROM CumulativesandPressures WHERE Name = '" & Replace(entityName, "'", "''") & "' AND Run = '" & Replace(CStr(run.ID), "'", "''") & "' ORDER BY DatePoint"
                ' Only the chosen branch of If() is evaluated. Compressed profiles are expanded
                ' into a data table wrapped as a record set, and otherwise the SQL built just
                ' above is run; both give rows ordered by date.
                prod_plot_record_set = If(run.UseCompressedProfiles, New FutureRecordSet(run.GetDatabaseProfile(entityName).CreateDataTableOfRows()), future_db.OpenReadOnlyRecordSet(prod_plot_sql))

                Dim oilFunction1 As xyFunction
                Dim gasFunction1 As xyFunction
                Dim waterFunction1 As xyFunction
                Dim injGasFunction1 As xyFunction
                Dim injWaterFunction1 As xyFunction
                Dim liftGasFunction1 As xyFunction
                Dim firstDate As Date
                Dim lastDate As Date

                ' An entity with no rows gets all six flags False, so none of its curves is loaded
                ' or read in the month loop.
                If prod_plot_record_set.EOF Then
                    bValidOil = False
                    bValidWater = False
                    bValidGas = False
                    bValidWaterInj = False
                    bValidGasInj = False
                    bValidLiftGas = False
                Else
                    prod_plot_record_set.MoveFirst()
                    ' The first and last DatePoint bound the months to be written, because the
                    ' rows are ordered by date.
                    firstDate = prod_plot_record_set.Fields("DatePoint").Value
                    prod_plot_record_set.MoveLast()
                    lastDate = prod_plot_record_set.Fields("DatePoint").Value

                    'bValidOil referred to further on to see whether any "Cumulative Oil lines exist for the well in the databacse

                    If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("Oil").Value, 0) > 0 Then bValidOil = True Else bValidOil = False
                    ' Each flag is read on the last row, where MoveLast left the cursor, with 0 as
                    ' the fallback from RemoveDBNulls. A column is exported only if its last value
                    ' is greater than 0.
                    If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("Oil").Value, 0) > 0 Then bValidOil = True Else bValidOil = False
                    If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("Gas").Value, 0) > 0 Then bValidGas = True Else bValidGas = False
                    If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("Water").Value, 0) > 0 Then bValidWater = True Else bValidWater = False
                    If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("InjectionGas").Value, 0) > 0 Then bValidGasInj = True Else bValidGasInj = False
                    If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("InjectionWater").Value, 0) > 0 Then bValidWaterInj = True Else bValidWaterInj = False
                    If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("LiftGas").Value, 0) > 0 Then bValidLiftGas = True Else bValidLiftGas = False

                    If bValidOil = True Then
                        oilFunction1 = New xyFunction
                        ' Each curve maps DatePoint to one column and is later sampled at month
                        ' starts to get monthly volumes.
                        oilFunction1.LoadFromRecordSet(prod_plot_record_set, "DatePoint", "Oil", Nothing, Nothing)
                    End If

                    If bValidGas = True Then
                        gasFunction1 = New xyFunction
                        gasFunction1.LoadFromRecordSet(prod_plot_record_set, "DatePoint", "Gas", Nothing, Nothing)
                    End If

                    If bValidWater = True Then
                        waterFunction1 = New xyFunction
                        waterFunction1.LoadFromRecordSet(prod_plot_record_set, "DatePoint", "Water", Nothing, Nothing)
                    End If

                    If bValidGasInj = True Then
                        injGasFunction1 = New xyFunction
                        injGasFunction1.LoadFromRecordSet(prod_plot_record_set, "DatePoint", "InjectionGas", Nothing, Nothing)
                    End If

                    If bValidWaterInj = True Then
                        injWaterFunction1 = New xyFunction
                        injWaterFunction1.LoadFromRecordSet(prod_plot_record_set, "DatePoint", "InjectionWater", Nothing, Nothing)
                    End If

                    'Volts only has GasLift recorded - better to calculate produced gas justGL than reduced value produced gas by injected GL
                    'This is for the first run
                    If bValidLiftGas = True Then
                        liftGasFunction1 = New xyFunction
                        liftGasFunction1.LoadFromRecordSet(prod_plot_record_set, "DatePoint", "LiftGas", Nothing, Nothing)
                    End If

                End If

                ' The record set is closed once the curves are loaded; the month loop reads only
                ' the xyFunction objects.
                prod_plot_record_set.Close()
                'are ok so far NB Have not yet dealt with dates

                Dim oilFunction2 As xyFunction
                Dim gasFunction2 As xyFunction
                Dim waterFunction2 As xyFunction
                Dim injGasFunction2 As xyFunction
                Dim injWaterFunction2 As xyFunction
                Dim liftGasFunction2 As xyFunction

                Dim bValidOil2 As Boolean
                Dim bValidGas2 As Boolean
                Dim bValidWater2 As Boolean
                Dim bValidGasInj2 As Boolean
                Dim bValidWaterInj2 As Boolean
                Dim bValidLiftGas2 As Boolean

                ' In difference mode, the same entity's profile is read from the second run and
                ' its curves and flags are built the same way.
                If differenceOption.Checked Then
                    prod_plot_sql = "SELECT * FROM CumulativesandPressures WHERE Name = '" & Replace(entityName, "'", "''") & "' AND Run = '" & Replace(CStr(run2.ID), "'", "''") & "' ORDER BY DatePoint"

                    prod_plot_record_set = If(run2.UseCompressedProfiles, New FutureRecordSet(run2.GetDatabaseProfile(entityName).CreateDataTableOfRows()), future_db.OpenReadOnlyRecordSet(prod_plot_sql))

                    If prod_plot_record_set.EOF Then
                        bValidOil2 = False
                        bValidWater2 = False
                        bValidGas2 = False
                        bValidWaterInj2 = False
                        bValidGasInj2 = False
                        bValidLiftGas2 = False
                    Else
                        prod_plot_record_set.MoveFirst()

                        ' The date range is widened to cover both runs. For example, run 1
                        ' covering March to June and run 2 covering January to May gives January
                        ' to June.
                        If firstDate > prod_plot_record_set.Fields("DatePoint").Value Then firstDate = prod_plot_record_set.Fields("DatePoint").Value
                        prod_plot_record_set.MoveLast()

                        If lastDate < prod_plot_record_set.Fields("DatePoint").Value Then lastDate = prod_plot_record_set.Fields("DatePoint").Value

                        If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("Oil").Value, 0) > 0 Then bValidOil2 = True Else bValidOil2 = False
                        If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("Oil").Value, 0) > 0 Then bValidOil2 = True Else bValidOil2 = False
                        If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("Gas").Value, 0) > 0 Then bValidGas2 = True Else bValidGas2 = False
                        If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("Water").Value, 0) > 0 Then bValidWater2 = True Else bValidWater2 = False
                        If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("InjectionGas").Value, 0) > 0 Then bValidGasInj2 = True Else bValidGasInj2 = False
                        If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("InjectionWater").Value, 0) > 0 Then bValidWaterInj2 = True Else bValidWaterInj2 = False
                        If Utilities.RemoveDBNulls(prod_plot_record_set.Fields("LiftGas").Value, 0) > 0 Then bValidLiftGas2 = True Else bValidLiftGas2 = False

                        If bValidOil2 = True Then
                            oilFunction2 = New xyFunction
                            oilFunction2.LoadFromRecordSet(prod_plot_record_set, "DatePoint", "Oil", Nothing, Nothing)
                        End If

                        If bValidGas2 = True Then
                            gasFunction2 = New xyFunction
                            gasFunction2.LoadFromRecordSet(prod_plot_record_set, "DatePoint", "Gas", Nothing, Nothing)
                        End If

                        If bValidWater2 = True Then
                            waterFunction2 = New xyFunction
                            waterFunction2.LoadFromRecordSet(prod_plot_record_set, "DatePoint", "Water", Nothing, Nothing)
                        End If

                        If bValidGasInj2 = True Then
                            injGasFunction2 = New xyFunction
                            injGasFunction2.LoadFromRecordSet(prod_plot_record_set, "DatePoint", "InjectionGas", Nothing, Nothing)
                        End If

                        If bValidWaterInj2 = True Then
                            injWaterFunction2 = New xyFunction
                            injWaterFunction2.LoadFromRecordSet(prod_plot_record_set, "DatePoint", "InjectionWater", Nothing, Nothing)
                        End If

                        'Volts only has GasLift recorded - better to calculate produced gas justGL than reduced value produced gas by injected GL
                        'This is for the second run - the one being subtracted
                        If bValidLiftGas2 = True Then
                            liftGasFunction2 = New xyFunction
                            liftGasFunction2.LoadFromRecordSet(prod_plot_record_set, "DatePoint", "LiftGas", Nothing, Nothing)
                        End If
                    End If
                    prod_plot_record_set.Close()
                    'are ok so far NB Have not yet dealt with dates
                End If

                'Changed this to work on a monthly basis because it then gets monthly values from data
                Dim dateVal As Date = DateSerial(Year(firstDate), Month(firstDate), 1)
                ' Months are stepped from the first day of the first date's month while that start
                ' is before lastDate. For example, firstDate 15 March and lastDate 10 June give
                ' rows for March, April, May and June, and the loop stops at 1 July.
                Do While dateVal < lastDate
                    Dim nextDate As Date = DateAdd(DateInterval.Month, 1, dateVal)

                    ' Each submitted row carries the start of its month; the volume columns keep
                    ' whatever the flags below allow, having been reset to 0 for each entity.
                    sqlInsert.ChangeValue("DateAtStartOfMonth", dateVal)

                    Dim oil As Double = 0
                    Dim liftGas As Double = 0
                    Dim prodGas As Double = 0
                    Dim injGas As Double = 0
                    Dim prodWater As Double = 0
                    Dim injWater As Double = 0

                    Dim oil2 As Double
                    Dim liftGas2 As Double = 0
                    Dim prodGas2 As Double
                    Dim injGas2 As Double
                    Dim prodWater2 As Double
                    Dim injWater2 As Double

                    If bValidOil = True Then
                        ' The monthly volume is the curve at next month's start minus the curve at
                        ' this month's start, floored at 0. For example, 1000 on 1 March and 1300
                        ' on 1 April give 300 for March, while a fall from 1300 to 1250 gives 0.
                        oil = Utilities.Max(0.0, oilFunction1.f(Utilities.ftCDbl(nextDate), True, False, Double.NaN) - oilFunction1.f(Utilities.ftCDbl(dateVal), True, False, Double.NaN))
                        sqlInsert.ChangeValue("Oil", oil)
                    End If

                    'Volts only has GasLift recorded - better to calculate produced gas justGL than reduced value produced gas by injected GL

                    If bValidLiftGas = True Then
                        liftGas = Utilities.Max(0.0, liftGasFunction1.f(Utilities.ftCDbl(nextDate), True, False, Double.NaN) - liftGasFunction1.f(Utilities.ftCDbl(dateVal), True, False, Double.NaN))
                        sqlInsert.ChangeValue("LiftGas", liftGas)
                    End If

                    'Produced gas is reduced by the lift gas
                    If bValidGas = True Then
                        ' Lift gas is taken off the month's gas change before the floor. For
                        ' example, a gas rise of 500 with lift gas 120 gives 380; with lift gas
                        ' 600 it gives 0. liftGas stays 0 when the entity has no lift gas.
                        prodGas = Utilities.Max(0.0, gasFunction1.f(Utilities.ftCDbl(nextDate), True, False, Double.NaN) - gasFunction1.f(Utilities.ftCDbl(dateVal), True, False, Double.NaN) - liftGas)
                        sqlInsert.ChangeValue("ProducedGas", prodGas)
                    End If

                    If bValidGasInj = True Then
                        injGas = Utilities.Max(0.0, injGasFunction1.f(Utilities.ftCDbl(nextDate), True, False, Double.NaN) - injGasFunction1.f(Utilities.ftCDbl(dateVal), True, False, Double.NaN))
                        sqlInsert.ChangeValue("InjectionGas", injGas)
                    End If

                    'Fix 4007 changed condition from "If bValidGas = True Then" to "If bValidWater = True Then"
                    If bValidWater = True Then
                        prodWater = Utilities.Max(0.0, waterFunction1.f(Utilities.ftCDbl(nextDate), True, False, Double.NaN) - waterFunction1.f(Utilities.ftCDbl(dateVal), True, False, Double.NaN))
                        sqlInsert.ChangeValue("ProducedWater", prodWater)
                    End If

                    If bValidWaterInj = True Then
                        injWater = Utilities.Max(0.0, injWaterFunction1.f(Utilities.ftCDbl(nextDate), True, False, Double.NaN) - injWaterFunction1.f(Utilities.ftCDbl(dateVal), True, False, Double.NaN))
                        sqlInsert.ChangeValue("InjectionWater", injWater)
                    End If

                    If differenceOption.Checked Then
                        If bValidOil2 = True Then
                            oil2 = Utilities.Max(0.0, oilFunction2.f(Utilities.ftCDbl(nextDate), True, False, Double.NaN) - oilFunction2.f(Utilities.ftCDbl(dateVal), True, False, Double.NaN))
                            ' In difference mode, the stored value is run 1's monthly value minus
                            ' run 2's, and this subtraction is not floored. For example, 200 minus
                            ' 260 stores -60. If run 2 has no such column, run 1's value written
                            ' above is kept.
                            sqlInsert.ChangeValue("Oil", oil - oil2)
                        End If

                        'Volts only has GasLift recorded - better to calculate produced gas justGL than reduced value produced gas by injected GL

                        If bValidLiftGas2 = True Then
                            liftGas2 = Utilities.Max(0.0, liftGasFunction2.f(Utilities.ftCDbl(nextDate), True, False, Double.NaN) - liftGasFunction2.f(Utilities.ftCDbl(dateVal), True, False, Double.NaN))
                            ' liftGas2 is computed before prodGas2 because run 2's produced gas is
                            ' reduced by run 2's own lift gas, in the same way as for run 1.
                            sqlInsert.ChangeValue("LiftGas", liftGas - liftGas2)
                        End If

                        'Produced gas is reduced by the lift gas
                        If bValidGas2 = True Then
                            prodGas2 = Utilities.Max(0.0, gasFunction2.f(Utilities.ftCDbl(nextDate), True, False, Double.NaN) - gasFunction2.f(Utilities.ftCDbl(dateVal), True, False, Double.NaN) - liftGas2)
                            sqlInsert.ChangeValue("ProducedGas", prodGas - prodGas2)
                        End If

                        If bValidGasInj2 = True Then
                            injGas2 = Utilities.Max(0.0, injGasFunction2.f(Utilities.ftCDbl(nextDate), True, False, Double.NaN) - injGasFunction2.f(Utilities.ftCDbl(dateVal), True, False, Double.NaN))
                            sqlInsert.ChangeValue("InjectionGas", injGas - injGas2)
                        End If

                        If bValidWater2 = True Then
                            prodWater2 = Utilities.Max(0.0, waterFunction2.f(Utilities.ftCDbl(nextDate), True, False, Double.NaN) - waterFunction2.f(Utilities.ftCDbl(dateVal), True, False, Double.NaN))
                            sqlInsert.ChangeValue("ProducedWater", prodWater - prodWater2)
                        End If

                        If bValidWaterInj2 = True Then
                            injWater2 = Utilities.Max(0.0, injWaterFunction2.f(Utilities.ftCDbl(nextDate), True, False, Double.NaN) - injWaterFunction2.f(Utilities.ftCDbl(dateVal), True, False, Double.NaN))
                            sqlInsert.ChangeValue("InjectionWater", injWater - injWater2)
                        End If
                    End If
                    ' Queues the current field values as one row; nothing reaches the table until
                    ' SubmitGroup runs after all entities.
                    sqlInsert.SubmitCurrentValuesToGroup()

                    dateVal = nextDate
                Loop
                'NB if a given variable does not exist, then oiluAmount will remain at zero and will only be written to the database
                'ending with a line containing the date but zero production - logical
                nameRS.MoveNext()
            Loop Until nameRS.EOF
            ' All queued rows are submitted together after the last entity.
            sqlInsert.SubmitGroup()
            nameRS.Close()
            prod_plot_record_set = Nothing
            nameRS = Nothing
        End With
        ' Waits for the queued inserts to finish so that the success message and time taken
        ' reflect completed writes.
        future_db.PauseUntilBackgroundTransactionsExecuted("Export to VOLTS")

        timeTaken = Now - startTime
        Utilities.SetMicePointers(System.Windows.Forms.Cursors.Default)
        msg = "Data successfully written to ExportForVOLTS table" & vbLf & "Time taken = "
        ' TimeSpan.Minutes is only the minutes part, so hours are not shown. For example, 75
        ' seconds gives "1 mins; 15 secs", and 40 seconds gives "40 secs".
        If timeTaken.Minutes > 0 Then
            msg &= timeTaken.Minutes & " mins; "
        End If
        msg &= timeTaken.Seconds & " secs"

        EvvezoTaskDialog.EvvezoMsgBox(msg, MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")

        Exit Sub
    Catch ex As Exception
        ' Any exception, including the raised no-entities error, is reported here; Finally still
        ' closes the dialog.
        Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Exit Sub
    Finally
        ' Runs on success, on early Return and after Catch, so the wait cursor is always reset and
        ' the form always closes after OK.
        Utilities.SetMicePointers(System.Windows.Forms.Cursors.Default)
        Close()
    End Try
End Sub

''' <summary>
''' Sets the form to single-run mode by renaming the first run's label and hiding the second run's
''' controls. Only the option that became checked acts, as in differenceOption_CheckedChanged.
''' </summary>
Private Sub singleRunOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles singleRunOption.CheckedChanged
    On Error Resume Next
    If eventSender.Checked Then
        run1Label.Text = "FUTURES Case name"
        run2Label.Visible = False
        futureRunBox2.Visible = False
        runBrowse2.Visible = False
    End If
End Sub

''' <summary>
''' One handler serves both run browse buttons, and sender decides which box receives the chosen
''' run. Runs are listed from the database path currently in dbBox, so a changed path lists runs
''' from the new database.
''' </summary>
Private Sub runBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles runBrowse.Click, runBrowse2.Click
    On Error Resume Next

    If sender Is runBrowse Then
        Utilities.ShowOpenRunDialog(futureRunBox, dbBox.Text, FUTUREDatabase.RecentFolderTypes.ExportForVOLTS, EvvezoBrowser.TypesToOpen.Forecasts, False)
    Else
        Utilities.ShowOpenRunDialog(futureRunBox2, dbBox.Text, FUTUREDatabase.RecentFolderTypes.ExportForVOLTS, EvvezoBrowser.TypesToOpen.Forecasts, False)
    End If

End Sub
End Class
