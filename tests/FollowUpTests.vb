''' <summary>
''' Follow-up jobs: Table Edit's jump buttons and its check of a typed number, and Import >
''' Properties from Excel into the wells, as a user runs them from the program's own handlers.
''' </summary>
Public Class FollowUpTests
    Implements IDisposable

    Private ReadOnly m_Folder As String = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(m_Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(m_Folder)
    End Sub

    <Fact>
    Public Sub TheWellsTableJumpsToAColumnGroupAndRefusesTextInAFractionCellWithAMessage()
        TestProgram.Run(
            Sub()
                Dim M = fMainForm.CreateNewModel("Jump")
                Dim Wells As New List(Of EntityInModel)(M.WellElements)
                Dim FirstColumn As Integer, ShownAt As Integer = -1, RowHeaders As Integer, Taken As Boolean = True
                EditInTable(Of TableEditWellSegmentForm)(Wells,
                    Sub(Table)
                        Dim Grid = Table.DGVEditTable
                        ' The user clicks once the table is drawn (Mono lays out the grid's scroll bars as it paints).
                        Dim Drawn As Boolean
                        AddHandler Grid.Paint, Sub() Drawn = True
                        Grid.Invalidate()
                        Do Until Drawn
                            Windows.Forms.Application.DoEvents()
                        Loop
                        FirstColumn = Grid.ColumnGroupByName("Cumulatives")(0).Index
                        Table.ToolStrip1.Items("CumulativesButton").PerformClick()
                        ShownAt = Grid.GetColumnDisplayRectangle(FirstColumn, False).X
                        RowHeaders = Grid.RowHeadersWidth
                        Taken = TypeIn(Grid(Grid.Columns("Well Uptime").Index, 0), "abc")
                        Table.btnCancel.PerformClick()
                    End Sub, "Please enter a valid fraction between 0 and 1.")
                Assert.True(FirstColumn > 5)
                ' The group's first column is now the first shown, just right of the row headers.
                Assert.InRange(ShownAt, RowHeaders, RowHeaders + 1)
                Assert.False(Taken)
            End Sub)
    End Sub

    <Fact>
    Public Sub TextTypedInANumberCellOfTheReservoirsTableIsRefusedWithAMessage()
        TestProgram.Run(
            Sub()
                Dim M = fMainForm.CreateNewModel("Typed text")
                Dim Reservoirs As New List(Of EntityInModel)(M.Reservoirs)
                Dim Taken As Boolean = True
                EditInTable(Of TableEditReservoirForm)(Reservoirs,
                    Sub(Table)
                        Taken = TypeIn(Table.DGVEditTable(Table.DGVEditTable.Columns("MatBalSTOIIP").Index, 0), "abc")
                        Table.BtnCancel.PerformClick()
                    End Sub, "Please enter a valid number.")
                Assert.False(Taken)
            End Sub)
    End Sub

    <Fact>
    Public Sub PropertiesFromExcelAreLoadedIntoTheWellsNamedInTheSheet()
        TestProgram.Run(
            Sub()
                Dim M = fMainForm.CreateNewModel("Properties")
                fMainForm.GUIAddNewEntity(GetType(Well), M, False)
                ' Well names in a column headed as the wells table heads them; uptimes under a
                ' heading the user assigns; a third well that the model doesn't have yet.
                Dim File = NewWorkbook(m_Folder, "uptimes", {"Well Name", "Uptime"}, {"NewWell_1", 0.8}, {"NewWell_2", 0.7}, {"NewWell_3", 0.6})

                Dim Mapped As String = "", Preview As (Rows As Integer, Columns As Integer)
                AsUser(Sub() fMainForm.ImportPropertiesFromExcelToolStripButton.PerformClick(),
                    Sub(f)
                        If TypeOf f Is TableEditWellSegmentForm Then CType(f, TableEditWellSegmentForm).btnOK.PerformClick() : Return
                        Dim Dialog = CType(f, LoadEntityPropsFromExcel)
                        Dialog.ExcelFileTextBox.Text = File
                        Dialog.ExcelFileTextBox.DataBindings(0).WriteValue()
                        Dialog.ExcelRangeTextBox.Text = "Sheet1!A1:B4"
                        Dialog.ExcelRangeTextBox.DataBindings(0).WriteValue()
                        Dialog.HeadersCheckBox.Checked = True
                        Dialog.EntityTypeComboBox.SelectedIndex = Dialog.EntityTypeComboBox.Items.IndexOf(GetType(Well))
                        Dim Grid = Dialog.MappingsDataGridView
                        Mapped = Grid(1, 0).FormattedValue.ToString
                        ' Uptime is picked for the second column from the cell's list.
                        Grid.CurrentCell = Grid(1, 1)
                        Grid.BeginEdit(True)
                        Dim List = DirectCast(Grid.EditingControl, Windows.Forms.ComboBox)
                        List.SelectedIndex = List.FindStringExact("Well Uptime")
                        Grid.EndEdit()
                        ' The name's cell, entered and left without a pick, keeps its property.
                        Grid.CurrentCell = Grid(1, 0)
                        Grid.BeginEdit(True)
                        Grid.EndEdit()
                        Preview = (Dialog.PreviewDataGridView.Rows.Count, Dialog.PreviewDataGridView.Columns.Count)
                        Dialog.OKButton.PerformClick()
                        If Dialog.Visible Then Dialog.CancelButton_Renamed.PerformClick()
                    End Sub, Expected:={"Number of new entities created: 1"})

                Assert.Equal("Well Name", Mapped)
                Assert.Equal((3, 2), Preview)
                Assert.Equal({0.8, 0.7, 0.6}, {"NewWell_1", "NewWell_2", "NewWell_3"}.Select(Function(n) DirectCast(M.NodeFoundFromName(n, True, True)(M.ActiveScenario), WellProperties).UptimeFactor))
            End Sub)
    End Sub

End Class
