' A modal dialog lists a Model's editable scenarios by name, preselects the active scenario, and
' lets the user pick some or all of them. On OK an empty selection becomes a selection of every
' listed scenario, the setting to ask again may be switched off, and the form closes with
' DialogResult OK, leaving the choices in the list's selection.
Imports System.Windows.Forms
Public Class PickScenario
    Inherits FutureBaseModalForm

    Private m_MSRun As Model

    Public Sub New(ByVal MSRun As Model)

        InitializeComponent()

        ' Scale subordinate controls for OS font.
        Call FormTools.ApplyOSFont(Me)

        m_MSRun = MSRun

        Me.ScenariosListBox.Items.Clear()
        Dim scen As Scenario
        For Each scen In MSRun.Scenarios
            ' Non-editable scenarios are skipped, so list positions need not match positions in
            ' MSRun.Scenarios.
            If scen.IsEditable Then
                Me.ScenariosListBox.Items.Add(scen.ScenarioName)
            End If
        Next

        ' set the selected item to the current scenario
        Me.ScenariosListBox.SelectedItem = MSRun.ActiveScenario.Name_ReadOnly

    End Sub
    Public ReadOnly Property MSRun() As Model
        Get
            Return Me.m_MSRun
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' if no scenario is selected, pick them all
        If Me.ScenariosListBox.SelectedItems.Count = 0 Then
            Dim index As Integer
            For index = 0 To Me.ScenariosListBox.Items.Count - 1 Step 1
                ' With an empty list the loop does not run and nothing is selected.
                Me.ScenariosListBox.SelectedIndices.Add(index)
            Next
        End If

        ' set the checkbox
        If Me.DoNotShowAgainCheckBox.Checked Then
            ' The setting is only ever cleared here; leaving the box unchecked keeps its current
            ' value.
            MyFutureUserSettings.SelectScenariosWhenEditingTableOfEntities = False
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub SelectAllButton_Click(sender As Object, e As EventArgs) Handles SelectAllButton.Click
        Dim index As Integer
        For index = 0 To Me.ScenariosListBox.Items.Count - 1 Step 1
            Me.ScenariosListBox.SetSelected(index, True) ' select the item at index 
        Next
    End Sub

End Class
