''' <summary>
''' Table of the model's wells and planned changes, each with a project drop-down; OK assigns the
''' chosen projects (blank for none).
''' </summary>
Public Class AssignWellsAndModsToProjectsForm

    ''' <summary>
    ''' Wells come first, then planned changes, in the order the grid rows are added, so row i of
    ''' AssignmentsGrid belongs to the activity at index i; the OK handler depends on that pairing.
    ''' </summary>
    Private ReadOnly m_Model As Model
    Private ReadOnly m_Activities As New List(Of ActivityBase)

    Public Sub New(ByVal ForModel As Model)
        InitializeComponent()
        m_Model = ForModel
        ' The blank first entry lets a row show and choose no project, and it matches activities
        ' whose Project is Nothing.
        ProjectColumn.Items.Add("")
        For Each xProject As Project In ForModel.Projects
            ProjectColumn.Items.Add(xProject.Name)
        Next
        m_Activities.AddRange(ForModel.WellElements())
        m_Activities.AddRange(ForModel.PlannedChanges)
        For Each Activity As ActivityBase In m_Activities
            AssignmentsGrid.Rows.Add(Activity.Name, If(TypeOf Activity Is Well, "Well", "Planned Change"), If(Activity.Project Is Nothing, "", Activity.Project.Name))
        Next
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            ' Commits a drop-down choice still being edited, so the loop reads the value the user
            ' sees.
            AssignmentsGrid.EndEdit()
            For i As Integer = 0 To m_Activities.Count - 1
                Dim ProjectName As String = CStr(AssignmentsGrid.Rows(i).Cells(ProjectColumn.Index).Value)
                m_Activities(i).Project = m_Model.ProjectFoundFromName(ProjectName, False)
                m_Activities(i).NotifyPropertyChanged("Project")
            Next
            ' The model is marked unsaved and the event raised only after every row is assigned;
            ' an exception skips these and leaves the dialog open.
            m_Model.ChangesMadeButNotSaved = True
            m_Model.RaiseUserActionCompletedEvent(Me)
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
