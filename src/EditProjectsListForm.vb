''' <summary>
''' Lists the projects of a model and lets the user add, rename, describe and delete them.
''' </summary>
Public Class EditProjectsListForm

    ''' <summary>
    ''' Lists the model's projects in a list box and edits them through the name and description
    ''' boxes. Picking a project copies its values into the boxes. Each button handler changes the
    ''' model, rebuilds the list from m_Model.Projects through RefreshList, then marks the model
    ''' unsaved and raises the user-action event. Any exception goes to ErrorsFromGUI.
    ''' </summary>
    Private ReadOnly m_Model As Model

    Public Sub New(ByVal ForModel As Model)
        InitializeComponent()
        m_Model = ForModel
        Me.Text = "Projects - " & ForModel.Name
        ' Passing Nothing leaves nothing selected, so the boxes start empty.
        RefreshList(Nothing)
    End Sub

    Private Sub RefreshList(ByVal ToSelect As Project)
        ProjectsListBox.Items.Clear()
        For Each xProject As Project In m_Model.Projects
            ProjectsListBox.Items.Add(xProject)
        Next
        ' Setting SelectedItem after the clear fires SelectedIndexChanged, which refills the boxes
        ' from this project.
        If ToSelect IsNot Nothing Then ProjectsListBox.SelectedItem = ToSelect
    End Sub

    Private ReadOnly Property SelectedProject As Project
        Get
            ' Gives Nothing when no row is selected, which each handler checks before use.
            Return TryCast(ProjectsListBox.SelectedItem, Project)
        End Get
    End Property

    Private Sub ProjectsListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProjectsListBox.SelectedIndexChanged
        If SelectedProject Is Nothing Then Exit Sub
        NameTextBox.Text = SelectedProject.Name
        DescriptionTextBox.Text = SelectedProject.Description
    End Sub

    Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        Try
            Dim xProject As New Project(m_Model, NameTextBox.Text)
            xProject.Description = DescriptionTextBox.Text
            ' The project is selected only if it is now among m_Model.Projects.
            RefreshList(xProject)
            m_Model.ChangesMadeButNotSaved = True
            m_Model.RaiseUserActionCompletedEvent(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
        Try
            If SelectedProject Is Nothing Then Exit Sub
            SelectedProject.Name = NameTextBox.Text
            SelectedProject.Description = DescriptionTextBox.Text
            RefreshList(SelectedProject)
            m_Model.ChangesMadeButNotSaved = True
            m_Model.RaiseUserActionCompletedEvent(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        Try
            If SelectedProject Is Nothing Then Exit Sub
            ' The project's wells and planned changes are left without a project.
            For Each Activity As ActivityBase In SelectedProject.GetActivities()
                Activity.Project = Nothing
            Next
            SelectedProject.Delete()
            ' With no selection, the handler above exits early, so the boxes keep the deleted
            ' project's text.
            RefreshList(Nothing)
            m_Model.ChangesMadeButNotSaved = True
            m_Model.RaiseUserActionCompletedEvent(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
