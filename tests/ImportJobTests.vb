Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The Import tab's jobs, each through its form as the ribbon opens it, read back from the database
''' or the model they wrote.
''' </summary>
Public Class ImportJobTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own empty folder under the temp path because the Guid name never repeats,
    ''' and xUnit builds a new instance of this class for every test. Workbooks, databases and files
    ''' from one test therefore never meet another's.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    ''' <summary>
    ''' The folder is created before TestProgram starts, so every helper below can write into it
    ''' straight away.
    ''' </summary>
    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        TestProgram.Start()
    End Sub

    ''' <summary>
    ''' xUnit calls Dispose after each test, and the folder is handed back to TestProgram along with
    ''' whatever the test opened.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(Folder)
    End Sub

    ''' <summary>
    ''' Another .ftrs database holding Table with Rows under the comma-separated Columns (each typed
    ''' as the first row's value), as a production database holds a query for FUTURES.
    ''' </summary>
    Private Function SourceDatabase(Table As String, Columns As String, ParamArray Rows As Object()()) As String
        ' The source is a second database next to the one under test, so the import forms read
        ' from one file and write to another.
        Dim Source As FUTUREDatabase = NewDatabase(Folder, "Source")
        ' The names are split on bare commas with no trimming, so a space after a comma would
        ' become part of the next column's name.
        Dim Names As String() = Columns.Split(","c)
        Using Connection = Source.CreateADONETConnection(), Command = Connection.CreateCommand
            ' Each column's SQL type comes from the first row's value at the same position: a
            ' String gives TEXT, a Date gives DATETIME, and anything else gives DOUBLE. For
            ' example, {"W1", Jan, 3100.0, …} gives "Well TEXT, OFMdate DATETIME, Oil DOUBLE, …".
            ' An empty Rows fails on Rows(0).
            Dim Types = Rows(0).Select(Function(v) If(TypeOf v Is String, " TEXT", If(TypeOf v Is Date, " DATETIME", " DOUBLE")))
            ' The table and column names go into the SQL text as written, so they must be plain
            ' identifiers. Zip pairs each name with its type in order.
            Command.CommandText = $"CREATE TABLE {Table} ({String.Join(", ", Names.Zip(Types, Function(n, t) n & t))})"
            Command.ExecuteNonQuery()
            ' The INSERT is positional, with one named parameter per column, such as "@Well" and
            ' "@OFMdate". Row(i) must therefore hold column i's value.
            Command.CommandText = $"INSERT INTO {Table} VALUES ({String.Join(", ", Names.Select(Function(n) "@" & n))})"
            For Each Row In Rows
                ' One Command is reused for every row, so its parameters are cleared first.
                ' Otherwise each row would add a second "@Well" beside the first.
                Command.Parameters.Clear()
                For i = 0 To Names.Length - 1
                    Dim Parameter = Command.CreateParameter
                    Parameter.ParameterName = "@" & Names(i)
                    Parameter.Value = Row(i)
                    Command.Parameters.Add(Parameter)
                Next
                Command.ExecuteNonQuery()
            Next
        End Using
        ' The forms take this address as the source database.
        Return Source.Address
    End Function

    ''' <summary>
    ''' These are the first days of three consecutive months. Jan to Feb spans 31 days and Jan to
    ''' Mar spans 59, and the expected cumulatives below are built from those numbers.
    ''' </summary>
    Private Shared ReadOnly Jan As New Date(2030, 1, 1), Feb As New Date(2030, 2, 1), Mar As New Date(2030, 3, 1)

    ''' <summary>
    ''' Import > Production from Excel into spectre DB:\Production: cumulatives (the form's default) on
    ''' the first of three months, W1 at 100 stb/d of oil and 10 of water, W2 at 200 stb/d, producing
    ''' every day (the last column); Import, then No to loading more, which closes the form.
    ''' </summary>
    Private Sub ImportProductionFromExcel(Db As FUTUREDatabase, Historical As Boolean)
        ' Each row is well, date, seven cumulative columns, then producing days. W1's oil is 3100
        ' = 100 × 31 at Feb and 5900 = 100 × 59 at Mar. W2's is 6200 and 11800 at 200 stb/d. The
        ' days column equals the calendar days since Jan, so both wells produce every day.
        Dim Book As String = NewWorkbook(Folder, "Production",
            {"W1", Jan, 0, 0, 0, 0, 0, 0, 0}, {"W1", Feb, 3100, 310, 310, 0, 0, 0, 31}, {"W1", Mar, 5900, 590, 590, 0, 0, 0, 59},
            {"W2", Jan, 0, 0, 0, 0, 0, 0, 0}, {"W2", Feb, 6200, 620, 0, 0, 0, 0, 31}, {"W2", Mar, 11800, 1180, 0, 0, 0, 0, 59})
        ' "Sheet1!A1:I6" covers exactly the six rows and nine columns A to I, with no header row.
        ' Historical is passed through, so the well-test tests can ask for a historical spectre to
        ' interpolate in.
        ImportProdDataFromExcel(Db.Address, "DB:\Production", Book, "Sheet1!A1:I6", Historical)
    End Sub

    <Fact>
    Public Sub ProductionFromExcelIsStoredAsASpectre()
        TestProgram.Run(
            Sub()
                Dim Db As FUTUREDatabase = NewDatabase(Folder, "Spectres")
                ImportProductionFromExcel(Db, False)
                ' The spectre is read only after the database's background transactions have run,
                ' so the asserts see what the import wrote.
                Db.PauseUntilBackgroundTransactionsExecuted("")
                Dim Spectre As DatabaseRun = Db.DatabaseRunFromLongName("DB:\Production")
                Assert.Equal(DatabaseRun.RunTypes.Spectre, Spectre.RunType)
                ' Each tuple is a well and its daily oil rate, matching the workbook.
                For Each W In {("W1", 100.0), ("W2", 200.0)}
                    Dim Profile As DatabaseProductionProfile = Spectre.GetDatabaseProfile(W.Item1)
                    Assert.Equal({Jan, Feb, Mar}, Profile.Dates)
                    ' The expected cumulative is days × rate. For W2 that gives 0, 6200 and 11800,
                    ' the same figures the workbook holds.
                    Assert.Equal({0, 31 * W.Item2, 59 * W.Item2}, Profile.Oil.Cumulative)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub SpectreFromExcelOnTheExplorersMenuIsStoredInItsDatabase()
        TestProgram.Run(
            Sub()
                Dim Db As FUTUREDatabase = NewDatabase(Folder, "Explored")
                ' This workbook has just W1's first two months, which the range "Sheet1!A1:I2"
                ' below covers.
                Dim Book As String = NewWorkbook(Folder, "Rates", {"W1", Jan, 0, 0, 0, 0, 0, 0, 0}, {"W1", Feb, 3100, 310, 310, 0, 0, 0, 31})
                ' The explorer is opened on the database so the menu item acts on that database's
                ' list.
                Dim Browser As EvvezoBrowser = Explorer(Db.Address)
                ' Spectre > From Excel on the list's menu: a name, then the import form given the database and the name.
                AsUser(AddressOf Browser.FromExcelToolStripMenuItem1.PerformClick,
                    Sub(f)
                        ' The handler is called for each form that appears. The name prompt comes
                        ' first, and Return keeps it out of the import-form branch.
                        If TypeOf f Is frmExplorerNewItemName Then
                            CType(f, frmExplorerNewItemName).NewItemNameTextBox.Text = "Rates"
                            CType(f, frmExplorerNewItemName).OK_Button.PerformClick()
                            Return
                        End If
                        With CType(f, LoadProductionTableFromExcel)
                            ' The import form opens already pointed at the explorer's database.
                            ' Only the file and range are filled in here.
                            Assert.Equal(Db.Address, .DatabaseTextBox.Text)
                            .ExcelFileTextBox.Text = Book
                            .ExcelRangeTextBox.Text = "Sheet1!A1:I2"
                            .ImportButton.PerformClick()
                        End With
                    End Sub, Expected:={"Data successfully imported. Would you like to load more data?"})
                Db.PauseUntilBackgroundTransactionsExecuted("")
                ' The item is named after the text given in the prompt. Its cumulative oil is the
                ' workbook's 0 then 3100.
                Assert.Equal({0.0, 3100.0}, Db.DatabaseRunFromLongName("DB:\Rates").GetDatabaseProfile("W1").Oil.Cumulative)
            End Sub)
    End Sub

    <Fact>
    Public Sub ProductionFromAnotherDatabaseIsStoredAsAHistoricalSpectre()
        TestProgram.Run(
            Sub()
                Dim Db As FUTUREDatabase = NewDatabase(Folder, "Spectres")
                ' The query the form offers, of monthly volumes (the form's choice for a database).
                Dim Source As String = SourceDatabase("EVVEZOFUTUREDOWNLOAD", "Well,OFMdate,Oil,TotalGas,Water,GasLift,GasInj,WaterInj,Days",
                    {"W1", Jan, 3100.0, 310.0, 0.0, 0.0, 0.0, 0.0, 31.0}, {"W1", Feb, 2800.0, 280.0, 0.0, 0.0, 0.0, 0.0, 28.0},
                    {"W2", Jan, 1550.0, 0.0, 155.0, 0.0, 0.0, 0.0, 31.0})

                AsUser(AddressOf fMainForm.ProdDataFromDatabaseToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, LoadProductionTableFromDatabase)
                            ' The form offers this query name by default, and the source table is
                            ' created under that same name.
                            Assert.Equal("EVVEZOFUTUREDOWNLOAD", .SourceDBQueryTextBox.Text)
                            .SourceDBTextBox.Text = Source
                            .DatabaseTextBox.Text = Db.Address
                            .RunNameTextBox.Text = "DB:\History"
                            .ImportButton.PerformClick()
                        End With
                    End Sub, Expected:={"Data successfully imported. Would you like to load more data?"})

                Db.PauseUntilBackgroundTransactionsExecuted("")
                Dim Spectre As DatabaseRun = Db.DatabaseRunFromLongName("DB:\History")
                ' A spectre read from a database is historical, while the one from Excel with
                ' Historical False is a plain spectre.
                Assert.Equal(DatabaseRun.RunTypes.HistoricalSpectre, Spectre.RunType)
                ' Each month's volume lands at its start; the last closes a month later.
                Dim W1 As DatabaseProductionProfile = Spectre.GetDatabaseProfile("W1")
                ' W1's two monthly rows give three dates. Each volume lands at its month's start,
                ' and one more date closes February. The cumulatives are 0, then 3100, then 3100 +
                ' 2800 = 5900.
                Assert.Equal({Jan, Feb, Mar}, W1.Dates)
                Assert.Equal({0.0, 3100, 5900}, W1.Oil.Cumulative)
                Dim W2 As DatabaseProductionProfile = Spectre.GetDatabaseProfile("W2")
                ' W2's single January row gives Jan plus the closing Feb, with water of 0 then
                ' 155.
                Assert.Equal({Jan, Feb}, W2.Dates)
                Assert.Equal({0.0, 155}, W2.Water.Cumulative)
            End Sub)
    End Sub

    ''' <summary>A fixed-width line of an Eclipse RSM file: 13 characters a column.</summary>
    Private Shared Function RsmLine(ParamArray Fields As String()) As String
        ' Each field is padded to 12 characters and preceded by a space, giving 13 characters a
        ' column. For example, ("DATE", "WOPT") becomes " DATE" plus 8 spaces, then " WOPT" plus 8
        ' spaces: 26 characters. Longer fields are not cut and widen the line.
        Return " " & String.Join(" ", Fields.Select(Function(f) f.PadRight(12)))
    End Function

    ''' <summary>An RSM page: the header, a column of dates, then a column a (keyword, well) pair.</summary>
    Private Shared Function RsmPage(Keywords As String(), Wells As String(), Values As Double(,)) As IEnumerable(Of String)
        ' The dashed rule spans the date column plus one column per keyword, at 13 characters
        ' each.
        Dim Dashes As String = New String("-"c, 13 * (Keywords.Length + 1))
        ' The header lines are the "1" that starts a page, a rule, the title, a rule, then four
        ' rows. Those rows are keywords, units (STB for each), a blank row and well names,
        ' followed by a closing rule. Each row starts with an empty field so it lines up under
        ' DATE.
        Dim Page As New List(Of String) From {"1", Dashes, RsmLine("SUMMARY", "OF", "RUN", "BASE"), Dashes,
            RsmLine({"DATE"}.Concat(Keywords).ToArray), RsmLine({""}.Concat(Keywords.Select(Function(k) "STB")).ToArray),
            RsmLine({""}.Concat(Keywords.Select(Function(k) "")).ToArray), RsmLine({""}.Concat(Wells).ToArray), Dashes}
        ' There is one data line per row of Values. Row 0 is left at zero by the callers, so every
        ' well starts at a cumulative of 0.
        For r = 0 To Values.GetUpperBound(0)
            ' The row index is copied into a local so the lambda below does not capture the loop
            ' variable.
            Dim Row As Integer = r
            ' Dates are formatted as "d-MMM-yyyy" in the invariant culture and uppercased, so the
            ' month reads like "FEB". Values are written with a dot decimal whatever the machine's
            ' culture. Only Wells.Length values are taken from each row.
            Page.Add(RsmLine({Jan.AddMonths(r).ToString("d-MMM-yyyy", Globalization.CultureInfo.InvariantCulture).ToUpper}.Concat(
                Enumerable.Range(0, Wells.Length).Select(Function(c) Values(Row, c).ToString(Globalization.CultureInfo.InvariantCulture))).ToArray))
        Next
        Return Page
    End Function

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub EclipseRsmFileIsStoredAsASpectre(OnePage As Boolean)
        TestProgram.Run(
            Sub()
                Dim Db As FUTUREDatabase = NewDatabase(Folder, "Spectres")
                ' Six monthly dates; page 1 holds the oil of W1 (100 stb/d) and W2 (200), page 2 the water of W1 (10),
                ' or one page holds both for four dates, its data running to the end of the file at line 13.
                Dim Dates As Integer = If(OnePage, 4, 6)
                ' Oil and Water have six rows for two wells. Both has four rows for four columns:
                ' W1 oil, W2 oil, W1 water and W2 water, the last left at zero.
                Dim Oil(5, 1), Water(5, 1), Both(3, 3) As Double
                For r = 1 To 5
                    ' Days counts from Jan, so r = 1 gives 31, where Oil is 3100 and 6200 and
                    ' Water is 310. r = 3 gives 90.
                    Dim Days As Double = (Jan.AddMonths(r) - Jan).TotalDays
                    Oil(r, 0) = 100 * Days : Oil(r, 1) = 200 * Days : Water(r, 0) = 10 * Days
                    ' In a single-line If, every colon-separated statement belongs to Then. All
                    ' three assignments are skipped for r = 4 and 5, which lie outside Both's four
                    ' rows.
                    If r < 4 Then Both(r, 0) = Oil(r, 0) : Both(r, 1) = Oil(r, 1) : Both(r, 2) = Water(r, 0)
                Next
                Dim File As String = Path.Combine(Folder, "Base.RSM")
                ' In the two-page file, the oil page's nine header lines and six rows come before
                ' the water page's. In the one-page file, each keyword appears twice, once per
                ' well.
                Dim Lines As String() = If(OnePage, RsmPage({"WOPT", "WOPT", "WWPT", "WWPT"}, {"W1", "W2", "W1", "W2"}, Both),
                    RsmPage({"WOPT", "WOPT"}, {"W1", "W2"}, Oil).Concat(RsmPage({"WWPT", "WWPT"}, {"W1", "W2"}, Water))).ToArray
                ' The file exists before the form opens, so the form can read it once its name is
                ' entered.
                IO.File.WriteAllLines(File, Lines)

                ' The file given and left, which lists its wells and names the spectre; Select All, Import.
                ' The simulator can write the file again once the form has checked it.
                AsUser(AddressOf fMainForm.ProdDataFromRSMToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, LoadRSMData)
                            .DatabaseTextBox.Text = Db.Address
                            ' Validating after the database and again after the file makes the
                            ' form react to each in that order, as it would when the user leaves
                            ' each box.
                            .ValidateChildren()
                            .RSMTextBox.Text = File
                            .ValidateChildren()
                            ' The wells are listed once each, although W1 and W2 head columns on
                            ' both pages.
                            Assert.Equal({"W1", "W2"}, .EntitiesListBox.Items.Cast(Of String))
                            ' The run name is taken from the file name, Base.RSM, under DB:\.
                            Assert.Equal("DB:\Base", .RunNameTextBox.Text)
                            IO.File.WriteAllLines(File, Lines)
                            .SelectAllButton.PerformClick()
                            .ImportButton.PerformClick()
                        End With
                    End Sub, Expected:={"Data successfully imported. Would you like to load more data?"})

                Db.PauseUntilBackgroundTransactionsExecuted("")
                Dim Spectre As DatabaseRun = Db.DatabaseRunFromLongName("DB:\Base")
                Dim W1 As DatabaseProductionProfile = Spectre.GetDatabaseProfile("W1")
                ' Expected dates run from Jan over Dates consecutive months. Expected cumulatives
                ' are the matching rows of Oil and Water, starting from row 0's zero.
                Assert.Equal(Enumerable.Range(0, Dates).Select(Function(m) Jan.AddMonths(m)), W1.Dates)
                Assert.Equal(Enumerable.Range(0, Dates).Select(Function(r) Oil(r, 0)), W1.Oil.Cumulative)
                Assert.Equal(Enumerable.Range(0, Dates).Select(Function(r) Water(r, 0)), W1.Water.Cumulative)
                ' Only W2's last oil cumulative is checked. With one page that is Oil(3, 1) = 200
                ' × 90 = 18000. With two pages it is Oil(5, 1).
                Assert.Equal(Oil(Dates - 1, 1), Spectre.GetDatabaseProfile("W2").Oil.Cumulative(Dates - 1))
            End Sub)
    End Sub

    ' Well tests: W1 on Jan 15 and Feb 15, W3 (which has no history) on Jan 20; rates of oil, water,
    ' gas and lift gas, then FBHP, FTHP and choke.
    Private Shared ReadOnly WellTests As Object()() = {
        New Object() {"W1", Jan.AddDays(14), 95.0, 9.0, 900.0, 0.0, 1500.0, 300.0, 32.0},
        New Object() {"W1", Feb.AddDays(14), 90.0, 9.0, 850.0, 0.0, 1450.0, 290.0, 32.0},
        New Object() {"W3", Jan.AddDays(19), 50.0, 5.0, 400.0, 0.0, 1200.0, 250.0, 24.0}}

    ''' <summary>
    ''' Checks the well-test spectre DB:\Tests: a row a test, the oil rate and FBHP as given, W1's
    ''' cumulative oil interpolated in its history at the test date (100 stb/d from Jan 1) and W3's 0.
    ''' </summary>
    Private Shared Sub AssertWellTestsStored(Db As FUTUREDatabase)
        ' The spectre is read only after the background writes have run.
        Db.PauseUntilBackgroundTransactionsExecuted("")
        Dim Spectre As DatabaseRun = Db.DatabaseRunFromLongName("DB:\Tests")
        Assert.Equal(DatabaseRun.RunTypes.WellTestSpectre, Spectre.RunType)
        ' The query has no run filter. The next check, that every row belongs to the spectre,
        ' therefore also proves the table holds no other run's rows. Ordering by name then date
        ' lines the rows up with WellTests: W1 on Jan 15, W1 on Feb 15, then W3.
        Dim Rows = Db.OpenDataTable("SELECT Run, Name, DatePoint, Oil, OilPerCalendarDay, ReservoirOrInPressure FROM CumulativesandPressures ORDER BY Name, DatePoint", Nothing).Rows.Cast(Of DataRow).ToList
        Assert.All(Rows, Sub(r) Assert.Equal(Spectre.ID, CStr(r("Run"))))
        ' Each stored row must match its test on name, date, oil rate (stored as
        ' OilPerCalendarDay) and FBHP (column 6, stored as ReservoirOrInPressure).
        Assert.Equal(WellTests.Select(Function(t) (CStr(t(0)), CDate(t(1)), CDbl(t(2)), CDbl(t(6)))),
                     Rows.Select(Function(r) (CStr(r("Name")), CDate(r("DatePoint")), CDbl(r("OilPerCalendarDay")), CDbl(r("ReservoirOrInPressure")))))
        ' W1's cumulative is 100 stb/d × 14 days = 1400 at Jan 15 and 100 × 45 = 4500 at Feb 15.
        ' W3 gets 0. Rounding to six places absorbs interpolation error.
        Assert.Equal({1400.0, 4500, 0}, Rows.Select(Function(r) Math.Round(CDbl(r("Oil")), 6)))
    End Sub

    <Fact>
    Public Sub WellTestsFromADatabaseAreStoredWithCumulativesFromHistory()
        TestProgram.Run(
            Sub()
                Dim Db As FUTUREDatabase = NewDatabase(Folder, "Spectres")
                ' The historical spectre DB:\Production is written first, because the well tests
                ' take their cumulatives from it.
                ImportProductionFromExcel(Db, True)
                ' The source table has the query name the form offers and the same nine columns as
                ' each WellTests row.
                Dim Source As String = SourceDatabase("EVVEZOFUTUREWELLTESTDOWNLOAD", "Well,DateOfTest,OilRate,WaterRate,TotalGasRate,LiftGasRate,FBHP,FTHP,Choke", WellTests)

                AsUser(AddressOf fMainForm.WellTestFromDatabaseToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, LoadWellTestData)
                            ' The query name is prefilled, so only the databases and the two
                            ' spectres are entered.
                            Assert.Equal("EVVEZOFUTUREWELLTESTDOWNLOAD", .QueryNameTextBox.Text)
                            .OFMDatabaseBrowseControl.Text = Source
                            .FuturesDBBrowseControl.Text = Db.Address
                            .WelltestSpectreBrowseControl.Text = "DB:\Tests"
                            .HistoricalSpectreBrowseControl.Text = "DB:\Production"
                            .CommandButtonOK.PerformClick()
                        End With
                    End Sub, Expected:={"Well 'W3' has test data, but no loaded historical data. "})
                ' Although W3 was reported as having no history, its test is still stored, with a
                ' cumulative of 0.
                AssertWellTestsStored(Db)

                ' Loaded again with Keep, no test is later than the stored ones: none is added, and
                ' the spectre keeps its period.
                AsUser(AddressOf fMainForm.WellTestFromDatabaseToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, LoadWellTestData)
                            .OFMDatabaseBrowseControl.Text = Source
                            .FuturesDBBrowseControl.Text = Db.Address
                            .WelltestSpectreBrowseControl.Text = "DB:\Tests"
                            .HistoricalSpectreBrowseControl.Text = "DB:\Production"
                            ' Keep is chosen this time, and the same three tests are read again.
                            .OptionKeep.Checked = True
                            .CommandButtonOK.PerformClick()
                        End With
                    End Sub, Expected:={"Well 'W3' has test data, but no loaded historical data. "})
                AssertWellTestsStored(Db)
                ' The spectre's period is read from the Runs table by the spectre's ID.
                Dim Period As DataRow = Db.OpenDataTable("SELECT StartDate, EndDate FROM Runs WHERE Run = '" & Db.DatabaseRunFromLongName("DB:\Tests").ID & "'", Nothing).Rows(0)
                ' The period runs from W1's first test to its last. W3's Jan 20 test lies inside
                ' it.
                Assert.Equal((Jan.AddDays(14), Feb.AddDays(14)), (CDate(Period("StartDate")), CDate(Period("EndDate"))))
            End Sub)
    End Sub

    <Fact>
    Public Sub WellTestsFromExcelAreStoredWithCumulativesFromHistory()
        TestProgram.Run(
            Sub()
                Dim Db As FUTUREDatabase = NewDatabase(Folder, "Spectres")
                ImportProductionFromExcel(Db, True)
                ' The workbook gets the same three tests, with no header row, so the range below
                ' is "Sheet1!A1:I3".
                Dim Book As String = NewWorkbook(Folder, "Tests", WellTests)

                AsUser(AddressOf fMainForm.WelltestFromExcelToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, LoadWellTestFromExcelForm)
                            .ExcelBrowseControl.Text = Book
                            ' The three rows fill columns A to I, one per test.
                            .ExcelRangeTextBox.Text = "Sheet1!A1:I3"
                            .DatabaseBrowseControl.Text = Db.Address
                            .WelltestBrowseControl.Text = "DB:\Tests"
                            .HistoricalSpectreBrowseControl.Text = "DB:\Production"
                            .OK_Button.PerformClick()
                        End With
                    End Sub, Expected:={"Well 'W3' has test data, but no loaded historical data. ", "WellTest data successfully loaded."})
                AssertWellTestsStored(Db)

                ' A test of W1 without its date is refused before W1's stored tests are deleted.
                Dim Undated As String = NewWorkbook(Folder, "Undated", New Object() {"W1", Nothing, 80.0, 8.0, 800.0, 0.0, 1400.0, 280.0, 32.0})
                AsUser(AddressOf fMainForm.WelltestFromExcelToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, LoadWellTestFromExcelForm)
                            .ExcelBrowseControl.Text = Undated
                            .ExcelRangeTextBox.Text = "Sheet1!A1:I1"
                            .DatabaseBrowseControl.Text = Db.Address
                            .WelltestBrowseControl.Text = "DB:\Tests"
                            .HistoricalSpectreBrowseControl.Text = "DB:\Production"
                            .OK_Button.PerformClick()
                            ' The form is closed with Cancel after the refusal, so no form is left
                            ' open.
                            .Cancel_Button.PerformClick()
                        End With
                    End Sub, Expected:={"Welltest data contains a row with a missing or invalid date."})
                ' The three stored tests are unchanged, including W1's two.
                AssertWellTestsStored(Db)
            End Sub)
    End Sub

    <Fact>
    Public Sub VfpProdTableIsStoredAsAPipeline()
        TestProgram.Run(
            Sub()
                Dim Db As FUTUREDatabase = NewDatabase(Folder, "Pipelines")
                ' Three liquid rates, two THPs, two water cuts, one GOR and ALQ; a BHP record each
                ' THP and water cut (their indexes first).
                Dim File As String = Path.Combine(Folder, "Well.VFP")
                ' After a "--" comment line and the VFPPROD keyword come the table's header and
                ' then five lists. Those are liquid rates (100, 500, 1000), THPs (100, 200), water
                ' cuts (0, 0.5), a GOR (1000) and an ALQ (0). Each record gives THP, WCT, GOR and
                ' ALQ indexes, then one BHP per liquid rate. Lines are joined with a bare line
                ' feed.
                IO.File.WriteAllText(File, String.Join(vbLf, "-- from a well model", "VFPPROD",
                    "  1  2000.0  'LIQ'  'WCT'  'GOR'  'THP'  ' '  'FIELD'  'BHP' /", " 100 500 1000 /", " 100 200 /", " 0 0.5 /", " 1000 /", " 0 /",
                    " 1 1 1 1  1000 1100 1200 /", " 2 1 1 1  1500 1600 1700 /", " 1 2 1 1  1200 1300 1400 /", " 2 2 1 1  1700 1800 1900 /"))

                ' OK, then Cancel once it has said so.
                AsUser(AddressOf fMainForm.ImportVFPTableToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, LoadVFPTables)
                            .DatabaseBrowseControl.Text = Db.Address
                            .VFPFileNameTextBox.Text = File
                            .PipelineBrowseControl.Text = "DB:\Tubing"
                            .OKButton.PerformClick()
                            ' Cancel closes the form once the import has reported success.
                            .CancelButton_Renamed.PerformClick()
                        End With
                    End Sub, Expected:={$"'{File}' successfully imported to 'DB:\Tubing'."})

                ' Opened (as the explorer opens it), the viewer lists a row a THP and water cut with its BHPs.
                Db.DatabasePipelineFromLongName("DB:\Tubing").Open()
                ' The pipeline's viewer is found docked in the main form, and its grid is what is
                ' checked.
                Dim Grid = Docked(Of DBPipelineViewer).DBItemDataGridView
                ' Line breaks are removed from the header texts before comparing. There is one BHP
                ' column per liquid rate, from 100 to 1000.
                Assert.Equal({"THP(psi)", "WCT(stb/stb)", "GOR(kscf/stb)", "OTHER", "BHP (psi) at LIQ=100 stb", "BHP (psi) at LIQ=500 stb", "BHP (psi) at LIQ=1000 stb"},
                             Grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText.Replace(Environment.NewLine, "")))
                ' Record "2 1 1 1" maps to THP 200 and water cut 0, and record "1 2 1 1" maps to
                ' THP 100 and water cut 0.5. Rows follow the file's record order, and GOR 1000 and
                ' ALQ 0 are repeated on each row. The grid's empty new row is skipped.
                Assert.Equal({"100 0 1000 0 1000 1100 1200", "200 0 1000 0 1500 1600 1700", "100 0.5 1000 0 1200 1300 1400", "200 0.5 1000 0 1700 1800 1900"},
                             Grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))))
            End Sub)
    End Sub

    <Fact>
    Public Sub ImageIsStoredInTheDatabase()
        TestProgram.Run(
            Sub()
                Dim Db As FUTUREDatabase = NewDatabase(Folder, "Images")
                Dim File As String = Path.Combine(Folder, "logo.png")
                ' This is a 30 × 20 bitmap with one red pixel at (3, 4), saved as PNG so the pixel
                ' survives the round trip.
                Using Picture As New Drawing.Bitmap(30, 20)
                    Picture.SetPixel(3, 4, Drawing.Color.Red)
                    Picture.Save(File, Drawing.Imaging.ImageFormat.Png)
                End Using

                ' The database, then the file, which names the image; OK, then Cancel once it has said so.
                AsUser(AddressOf fMainForm.ImportImageToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, LoadImage)
                            .DatabaseBrowseControl.Text = Db.Address
                            .ImageFileBrowseControl.Text = File
                            ' Once the file is chosen, the item name becomes the file's name under
                            ' DB:\.
                            Assert.Equal("DB:\logo.png", .DBItemBrowseControl.Text)
                            .OKButton.PerformClick()
                            .CancelButton_Renamed.PerformClick()
                        End With
                    End Sub, Expected:={$"'{File}' successfully imported to 'DB:\logo.png'."})

                Dim Stored As DatabaseImage = Db.DatabaseImageFromLongName("DB:\logo.png")
                Stored.ImageFile = Nothing
                ' The stored bytes must be exactly the file's bytes.
                Assert.Equal(IO.File.ReadAllBytes(File), Stored.ImageFile)
                Using Read As Drawing.Bitmap = Stored.GetImage()
                    ' Colours are compared as ARGB so the check does not depend on how Color
                    ' objects compare.
                    Assert.Equal(Drawing.Color.Red.ToArgb, Read.GetPixel(3, 4).ToArgb)
                End Using
            End Sub)
    End Sub

    <Theory>
    <InlineData("Reservoir")>
    <InlineData("Node")>
    Public Sub EntitiesListedInExcelAreCreated(Kind As String)
        TestProgram.Run(
            Sub()
                ' The new model already holds NewWell_1, the name the workbook tries to reuse.
                Dim M As Model = fMainForm.CreateNewModel("Import")
                ' A name in use is refused, and said so.
                CreateFromExcel(If(Kind = "Node", fMainForm.CreateFromExcelNodesToolStripMenuItem, fMainForm.CreateFromExcelReservoirsToolStripMenuItem), Folder,
                                {$"Successful creation of 2 {Kind}s, but the following could not be created", "2 entities created or updated."}, {"North"}, {"NewWell_1"}, {"South"})
                ' Each created entity's class name must equal Kind, so "Node" rows make Node
                ' objects and "Reservoir" rows make Reservoir objects.
                Assert.Equal({Kind, Kind}, {"North", "South"}.Select(Function(n) M.EntityFoundFromName(n).GetType.Name))
                ' NewWell_1 is still the model's Well. The row naming it was refused, as the first
                ' expected message says.
                Assert.IsType(Of Well)(M.EntityFoundFromName("NewWell_1"))
            End Sub)
    End Sub

    <Fact>
    Public Sub CurbsListedInExcelAreCreated()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Import")
                ' The row gives curb name, entity, implementation date, termination date and
                ' remarks.
                CreateFromExcel(fMainForm.CreateFromExcelCurbsToolStripMenuItem, Folder, {"1 entities created or updated."}, {"Cap 1", "NewWell_1", Jan, Mar, "Export limit"})
                Dim Curb As Curb = M.CurbFoundFromName("Cap 1")
                Assert.Same(M.NodeFoundFromName("NewWell_1", True), Curb.EntityForModification)
                Assert.Equal("Export limit", Curb.Remarks.ToString)
                ' Every scenario's properties carry the same dates, not just the active
                ' scenario's.
                Assert.All(Curb.ScenarioEntities.Cast(Of CurbProperties), Sub(p) Assert.Equal((Jan, Mar), (p.ImplementationDate, p.TerminationDate)))
            End Sub)
    End Sub

    <Fact>
    Public Sub PlannedChangesListedInExcelAreCreated()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Import")
                ' The row gives name, entity, a date that becomes the termination date, and
                ' remarks.
                CreateFromExcel(fMainForm.CreateFromExcelPlannedChangesToolStripMenuItem, Folder, {"1 entities created or updated."}, {"Workover", "NewWell_1", Feb, "Pump change"})
                Dim Change As PlannedChange = M.PlannedChangeFoundFromName("Workover")
                Assert.Same(M.NodeFoundFromName("NewWell_1", True), Change.EntityForModification)
                Assert.Equal("Pump change", Change.Remarks.ToString)
                ' Every scenario gets Feb as the termination date.
                Assert.All(Change.ScenarioEntities.Cast(Of PlannedChangeProperties), Sub(p) Assert.Equal(Feb, p.TerminationDate))
            End Sub)
    End Sub

    <Fact>
    Public Sub ActivityGroupsListedInExcelAreCreated()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Import")
                ' The well ends 30 days after its group (drilling), to which it is linked.
                CreateFromExcel(fMainForm.CreateFromExcelActivityGroupsToolStripMenuItem, Folder, {"1 entities created or updated."}, {"Rig A", "NewWell_1", 30})
                ' The row names an existing well, so the well is linked to the new group rather
                ' than a well being created.
                Dim Well As Well = M.NodeFoundFromName("NewWell_1", True)
                Assert.Same(M.ActivityGroupFoundFromName("Rig A"), Well.ActivityGroup)
                ' The lag of 30 from the row becomes the completion lag, linked to the group's
                ' end, in every scenario.
                Assert.All(Well.ScenarioEntities.Cast(Of ActivityProperties),
                           Sub(p) Assert.Equal((ActivityProperties.LinkageToGroup.ToGroupEnd, 30.0), (p.CompletionLinkage, p.CompletionLag)))
            End Sub)
    End Sub

    ''' <summary>
    ''' A second row with its lag cell left empty: that well ends with its group, not with the lag
    ''' of the row before.
    ''' </summary>
    <Fact>
    Public Sub ActivityGroupRowWithoutLagEndsWithItsGroup()
        TestProgram.Run(
            Sub()
                ' TwoWellModel supplies NewWell_2 for the second row.
                Dim M As Model = TwoWellModel(fMainForm.CreateNewModel("Import"))
                ' The second row's lag is Nothing, so its cell is left empty.
                CreateFromExcel(fMainForm.CreateFromExcelActivityGroupsToolStripMenuItem, Folder, {"1 entities created or updated."}, {"Rig A", "NewWell_1", 30}, {"Rig A", "NewWell_2", Nothing})
                Dim Well As Well = M.NodeFoundFromName("NewWell_2", True)
                Assert.Same(M.ActivityGroupFoundFromName("Rig A"), Well.ActivityGroup)
                ' The empty cell gives a lag of 0, not the 30 from the row above.
                Assert.All(Well.ScenarioEntities.Cast(Of ActivityProperties),
                           Sub(p) Assert.Equal((ActivityProperties.LinkageToGroup.ToGroupEnd, 0.0), (p.CompletionLinkage, p.CompletionLag)))
            End Sub)
    End Sub

    ''' <summary>
    ''' A planned change listed with no TGLR, calculated past its date: the well keeps the TGLR
    ''' target it had.
    ''' </summary>
    <Fact>
    Public Sub PlannedChangeListedInExcelLeavesTheTglrTarget()
        TestProgram.Run(
            Sub()
                Dim M As Model = TwoWellModel(fMainForm.CreateNewModel("Import"))
                ' The TGLR target of 500 is set in the active scenario before the import, so the
                ' forecast can show whether the planned change cleared it.
                CType(M.NodeFoundFromName("NewWell_1", True)(M.ActiveScenario), WellProperties).TGLRConstraint = 500
                CreateFromExcel(fMainForm.CreateFromExcelPlannedChangesToolStripMenuItem, Folder, {"1 entities created or updated."}, {"Workover", "NewWell_1", Feb, "Pump change"})
                ' The model is calculated to a database in the folder after the change's Feb date.
                Dim Run As ForecastRun = Calculate(M, 1, Path.Combine(Folder, "Tglr.ftrs"))
                ' The forecast value is read from the calculated run, not from the model.
                Assert.Equal(500.0, Run.NodeFoundFromName("NewWell_1", True).ForecastProperties.TGLRConstraint)
            End Sub)
    End Sub

    <Fact>
    Public Sub CategoryMembershipListedInExcelIsSet()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Import")
                ' The categorisation exists before the import, so the form can offer it.
                Dim Area As New Categorisation(M, "Area")
                CreateFromExcel(fMainForm.CreateFromExcelCategoryMembershipToolStripMenuItem, Folder, {"2 entities created or updated."}, {"NewWell_1", "East"}, {"Reservoir 1", "West"})
                ' Both categories were made in the categorisation the form offered.
                Assert.Equal("East", M.NodeFoundFromName("NewWell_1", True).GetCategory(Area).Name)
                ' Neither category existed before. Both were created by the import in Area.
                Assert.Equal("West", M.ReservoirFoundFromName("Reservoir 1").GetCategory(Area).Name)
            End Sub)
    End Sub

    <Fact>
    Public Sub UncompressWritesTheForecastsProfilesAsRows()
        TestProgram.Run(
            Sub()
                ' The saved two-well model calculated for a year into the database (compressed, the
                ' model's default).
                Dim M As Model = TwoWellModel(NewModelInNewDatabase(Folder, "Declines"))
                Calculate(M, 1)
                ' The run is fetched again from the database by ID, so its flag reflects what was
                ' stored.
                Dim Forecast As DatabaseRun = M.Database.DatabaseRunFromId(M.ForecastDefinitions(0).ForecastRun.ID)
                Assert.True(Forecast.UseCompressedProfiles)

                ' The form offers the active model: OK.
                AsUser(AddressOf fMainForm.UncompressProfileToolStripButton.PerformClick, Sub(f) CType(f, UncompressProfilesForm).OK_Button.PerformClick(), Expected:={"4 profiles written uncompressed."})

                ' Rows are read only after the background writes have run.
                M.Database.PauseUntilBackgroundTransactionsExecuted("")
                Dim Rows = M.Database.OpenDataTable("SELECT Run, Name, DatePoint, OilPerCalendarDay FROM CumulativesandPressures ORDER BY Name, DatePoint", Nothing).Rows.Cast(Of DataRow).ToList
                ' Distinct keeps first-seen order, and the query sorts by name, so the four nodes
                ' appear alphabetically.
                Assert.Equal({"Head Node", "NewWell_1", "NewWell_2", "Reservoir 1"}, Rows.Select(Function(r) CStr(r("Name"))).Distinct)
                ' Every uncompressed row is written under the forecast's own run ID.
                Assert.All(Rows, Sub(r) Assert.Equal(Forecast.ID, CStr(r("Run"))))
                Dim Well = Rows.Where(Function(r) CStr(r("Name")) = "NewWell_1").ToList
                ' The well's rows carry exactly the dates of the forecast's stored profile.
                Assert.Equal(Forecast.GetDatabaseProfile("NewWell_1").Dates, Well.Select(Function(r) CDate(r("DatePoint"))))
                Assert.Equal({Jan, Feb}, Well.Take(2).Select(Function(r) CDate(r("DatePoint"))))
                ' As an uncompressed forecast writes them: January's rate on the row ending January.
                Assert.True(IsDBNull(Well(0)("OilPerCalendarDay")))
                ' January's rate of 500 stb/d is on the row dated Feb, which ends January. The
                ' comparison is to six decimal places.
                Assert.Equal(500.0, CDbl(Well(1)("OilPerCalendarDay")), 6)
            End Sub)
    End Sub

    <Fact>
    Public Sub EntityPropertiesFromExcelFollowASavedTemplate()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Import")
                Dim Well1 As Well = M.NodeFoundFromName("NewWell_1", True)
                ' A second well is added through the GUI so the workbook can name two wells.
                Dim Well2 As Well = fMainForm.GUIAddNewEntity(GetType(Well), M, False)
                ' There is a header row and one row per well, which the range "Sheet1!A1:B3"
                ' covers.
                Dim Book As String = NewWorkbook(Folder, "Remarks", {"Well", "Note"}, {Well1.Name, "Sand control"}, {Well2.Name, "ESP"})
                Dim Template As String = Path.Combine(Folder, "Remarks.xml")

                ' The workbook and range with headers, wells, the columns assigned to the well's name and
                ' its remarks (the headers name neither); Save Template, Cancel.
                AsUser(AddressOf fMainForm.ImportPropertiesFromExcelToolStripButton.PerformClick,
                    Sub(f)
                        ' NameFile handles the file dialog for the template path and returns True
                        ' when it did, so the form code below is skipped for that dialog.
                        If NameFile(f, Template) Then Return
                        With CType(f, LoadEntityPropsFromExcel)
                            .ExcelFileTextBox.Text = Book
                            .ExcelRangeTextBox.Text = "Sheet1!A1:B3"
                            .HeadersCheckBox.Checked = True
                            ' Validation runs once the workbook, range and header choice are set,
                            ' and before the entity type and mappings are chosen.
                            .ValidateChildren()
                            .EntityTypeComboBox.SelectedItem = GetType(Well)
                            ' The property column's choices are EntityPropertyInformation items,
                            ' looked up by display name.
                            Dim Properties = DirectCast(.PropertyColumn.DataSource, IEnumerable).Cast(Of EntityPropertyInformation)
                            ' Select's index maps "Well Name" to mapping row 0 and "Remarks" to
                            ' row 1, the workbook's two columns in order. Single fails if a
                            ' display name is missing or appears twice.
                            For Each Assigned In {"Well Name", "Remarks"}.Select(Function(p, i) (Properties.Single(Function(x) x.DisplayName = p), i))
                                .MappingsDataGridView.Rows(Assigned.i).Cells(.PropertyColumn.Index).Value = Assigned.Item1
                            Next
                            .SaveTemplateButton.PerformClick()
                            .CancelButton_Renamed.PerformClick()
                        End With
                    End Sub)
                ' Saving wrote the template file even though the form was then cancelled.
                Assert.True(File.Exists(Template))
                ' Cancel imported nothing, so the remarks are still empty.
                Assert.Equal("", Well1.Remarks.ToString)

                ' Again: Load Template, OK, and OK in the table of wells it fills in.
                AsUser(AddressOf fMainForm.ImportPropertiesFromExcelToolStripButton.PerformClick,
                    Sub(f)
                        If NameFile(f, Template) Then Return
                        ' In a single-line If, the colon-separated Return belongs to Then, so only
                        ' the table form returns early after its OK.
                        If TypeOf f Is TableEditWellSegmentForm Then CType(f, TableEditWellSegmentForm).btnOK.PerformClick() : Return
                        ' The template restores the workbook, range and mappings, so OK is pressed
                        ' with nothing else entered.
                        CType(f, LoadEntityPropsFromExcel).LoadTemplateButton.PerformClick()
                        CType(f, LoadEntityPropsFromExcel).OKButton.PerformClick()
                    End Sub)
                ' Each well gets the remark from its own workbook row.
                Assert.Equal({"Sand control", "ESP"}, {Well1.Remarks.ToString, Well2.Remarks.ToString})
            End Sub)
    End Sub

End Class
