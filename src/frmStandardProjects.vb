' Modal dialog that shows named sets of standard project names and the projects in whichever set
' is selected. On load the sets come either from the built-in StandardProjectGroups arrays, when
' no database address was given, or from the StandardProjects table of that database. Each set is
' added to the left list as an object, and the selection handler later casts it back to fill the
' right list. OK and Cancel set DialogResult and hide the form rather than closing it.
Imports System.Windows.Forms

Public Class frmStandardProjects
    Inherits FutureBaseModalForm

    ''' <summary>
    ''' Database address passed to the constructor; an empty string selects the built-in sets at
    ''' load.
    ''' </summary>
    Private InputDatabase As String
    ''' <summary>
    ''' Filled once at load; its order is the order of the selection list.
    ''' </summary>
    Private SetsOfProjects As New List(Of SetOfProjects)

    Sub New(ByRef SourceDatabase As String)
        MyBase.New()
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        InputDatabase = SourceDatabase
    End Sub

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub frmStandardProjects_Load(sender As System.Object, e As EventArgs) Handles MyBase.Load
        Dim ProjIndex, ItemIndex As Integer
        Dim AnSetOfProjects As SetOfProjects


        ' Only the first two built-in sets are copied.
        If InputDatabase = "" Then
            StandardProjectGroups.CreateStandardProjects()
            For ProjIndex = 0 To 1
                AnSetOfProjects = New SetOfProjects
                AnSetOfProjects.Name = StandardProjectGroups.StdSetOfProjectsArray(ProjIndex)
                For ItemIndex = 0 To StandardProjectGroups.StdProjectsArray(ProjIndex).GetUpperBound(0) - 1
                    AnSetOfProjects.Add(StandardProjectGroups.StdProjectsArray(ProjIndex)(ItemIndex))
                Next
                SetsOfProjects.Add(AnSetOfProjects)
            Next
        Else
            ' On success this fills SetsOfProjects itself; the loop below then lists whatever it
            ' managed to add.
            GetProjectsfromDatabase(InputDatabase)
        End If

        For ProjIndex = 0 To SetsOfProjects.Count - 1
            SelectionListingsListBox.Items.Add(SetsOfProjects(ProjIndex))
        Next


    End Sub


    Private Sub SelectionListingsListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SelectionListingsListBox.SelectedIndexChanged
        Dim AnAssociatedProjectName As String
        Dim ProjectsEnumerator As Specialized.StringEnumerator

        ' SelectedItem is Nothing when the selection is cleared, so the project list keeps its old
        ' contents.
        If SelectionListingsListBox.SelectedItem Is Nothing Then
            Exit Sub
        End If

        ProjectsListBox.Items.Clear()
        ' The cast holds because load adds only SetOfProjects objects to this list.
        ProjectsEnumerator = DirectCast(SelectionListingsListBox.SelectedItem, SetOfProjects).GetEnumerator
        While ProjectsEnumerator.MoveNext
            AnAssociatedProjectName = ProjectsEnumerator.Current
            ProjectsListBox.Items.Add(AnAssociatedProjectName)
        End While
    End Sub

    Private Sub GetProjectsfromDatabase(ByRef DatabaseAddressString As String)
        Dim QueryString As String
        Dim ANewSetOfProjects As SetOfProjects
        Dim DocumentationRecordSet As FutureRecordSet
        Dim RSIndex As Integer
        Dim TheDatabase As FUTUREDatabase

        ' Any error jumps to L0; sets added before the failure remain in SetsOfProjects.
        On Error GoTo L0

        TheDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseAddressString)
        ' DISTINCT covers only the name, so each name becomes one set holding every row of that name.
        QueryString = "SELECT DISTINCT StandardProjectName FROM StandardProjects"
        DocumentationRecordSet = TheDatabase.OpenReadOnlyRecordSet(QueryString)
        If Not DocumentationRecordSet.EOF Then
            DocumentationRecordSet.MoveFirst()

            Do While (Not DocumentationRecordSet.EOF)
                ANewSetOfProjects = New SetOfProjects
                ANewSetOfProjects.Name = DocumentationRecordSet.Fields("StandardProjectName").Value
                DocumentationRecordSet.MoveNext()
                SetsOfProjects.Add(ANewSetOfProjects)
            Loop
        End If
        DocumentationRecordSet.Close()
        DocumentationRecordSet = Nothing

        ' Second pass runs one query per set name, so each set is filled with its rows ordered by
        ' IndexNumber.
        For RSIndex = 0 To SetsOfProjects.Count - 1
            ' Single quotes are doubled so a name such as Site's List is sent as 'Site''s List'
            ' and stays one string literal.
            QueryString = "SELECT * FROM StandardProjects WHERE StandardProjectName = '" & Replace(SetsOfProjects(RSIndex).Name, "'", "''") & _
                                               "' ORDER by IndexNumber"

            DocumentationRecordSet = TheDatabase.OpenReadOnlyRecordSet(QueryString)
            If Not DocumentationRecordSet.EOF Then
                DocumentationRecordSet.MoveFirst()

                Do While (Not DocumentationRecordSet.EOF)
                    SetsOfProjects(RSIndex).Add(DocumentationRecordSet.Fields("Project").Value)
                    DocumentationRecordSet.MoveNext()
                Loop
            End If
            DocumentationRecordSet.Close()
            DocumentationRecordSet = Nothing
        Next RSIndex

        Exit Sub

L0:
        ' The record set variable may still refer to one opened by the query that failed, so it is
        ' closed before the error is reported.
        If DocumentationRecordSet IsNot Nothing Then DocumentationRecordSet.Close()
        Utilities.ErrorsFromGUI(True, Nothing, "", Nothing)
    End Sub


End Class
