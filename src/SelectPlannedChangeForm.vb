' Supplies planned changes to the base selection form, filtered by three radio options: the node
' or well from GetNodeOrWellForFilter alone; that node plus all its lower nodes and every ancestor
' up to the head node; or every planned change in the run. Changing any option rebuilds the list,
' and the constructor starts on the single-node option while _initializing is set.
Imports System.ComponentModel

Friend Class SelectPlannedChangeForm
    Inherits SelectEntityForm

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Dim theEntityList As New List(Of EntityInModel)

        If currentNodeOption.Checked Or CurrentAndDescendantsOption.Checked Then
            Dim theNodeOrWell As Node = GetNodeOrWellForFilter
            theEntityList.AddRange(theNodeOrWell.PlannedChanges)

            If CurrentAndDescendantsOption.Checked Then
                For Each theNode As Node In theNodeOrWell.AllLowerNodes
                    theEntityList.AddRange(theNode.PlannedChanges)
                Next

                Dim ansNode As Node = theNodeOrWell
                ' This climbs ParentNode links until IsHeadNode is true, adding each ancestor's
                ' changes; if the chosen node is already the head, no ancestors are added.
                While ansNode.IsHeadNode = False
                    ansNode = ansNode.ParentNode
                    theEntityList.AddRange(ansNode.PlannedChanges)
                End While
            End If
        Else
            theEntityList.AddRange(Me.ParentRun.PlannedChanges)
        End If

        Return theEntityList
    End Function
    Private Sub ListFilterChanged(sender As Object, e As System.EventArgs) Handles listAllOption.CheckedChanged _
        , currentNodeOption.CheckedChanged, CurrentAndDescendantsOption.CheckedChanged

        Try

            ' Only the newly checked button triggers a rebuild, so one switch updates the list
            ' once.
            If DirectCast(sender, RadioButton).Checked Then
                UpdateListBox()
            End If


        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Public Sub New()
        _initializing = True
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ApplyOSFont(Me)
        currentNodeOption.Checked = True
        _initializing = False

    End Sub

    Protected Overrides Sub UpdateLabels()
        currentNodeOption.Text = "List PlannedChanges for current Node/Well (" & Me.GetNodeOrWellForFilter.Name & ")"

    End Sub
End Class
