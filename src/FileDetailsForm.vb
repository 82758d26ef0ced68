''' <summary>
''' Displays information about file names etc currently in use by FUTURE 
''' </summary>
''' <remarks></remarks>
Public Class FileDetailsForm

    ''' <summary>
    ''' The grid is set up after InitializeComponent, so the designer-created grid exists before its
    ''' properties are changed.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        InitializeDataGridView()
        Me.CopyToolStripMenuItem.Image = fMainForm.GetFuturesImage("copy")
    End Sub

    Private Sub FileDetailsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Any exception from setting the title or filling the table is swallowed, so the form
        ' still opens, possibly with only some rows filled.
        Try
            Me.Text = String.Format("About {0}", My.Application.Info.ProductName)
            FillTable()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub InitializeDataGridView()
        With Me.EvvezoDataGridView1
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            ' Fill mode makes the columns share the grid's full width instead of sizing to their
            ' content.
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .RowHeadersVisible = False
        End With
    End Sub

    Private Sub FillTable()
        With Me.EvvezoDataGridView1
            ' CurrentCell is cleared before and after adding rows, so no cell appears selected
            ' when the form opens.
            .CurrentCell = Nothing
            .AddNewRow("Executable File", Application.ExecutablePath)
            .AddNewRow("Startup Path", Application.StartupPath)
            .AddNewRow("User Settings File", FuturesUserSettings.NameOfSettingsFileOrPrevious)
            ' This is the executing assembly's location, which can differ from ExecutablePath when
            ' this code is loaded from a separate DLL.
            .AddNewRow("DLL File", System.Reflection.Assembly.GetExecutingAssembly().Location)
            .CurrentCell = Nothing
        End With
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        Try
            Me.EvvezoDataGridView1.CopySelectedCellsToClipboard()
        Catch ex As Exception
            ' Unlike on load, copy failures are reported to the user rather than ignored.
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
End Class
