''' <summary>
''' Builds the selectable node list for the base selection form, filtered by a radio choice between
''' the active network and every network in the run, and skips nodes whose NodeTypeIsBase flag is
''' set. Either radio button's CheckedChanged event rebuilds the list, and the constructor selects
''' the current-network option while _initializing is set.
''' </summary>
Friend Class SelectNodeForm
    Inherits SelectEntityForm

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Dim theNodeList As New List(Of EntityInModel)

        If currentNetworkOption.Checked Then
            For Each theNode As Node In Me.ParentRun.ActiveNetwork.Nodes
                If theNode.NodeTypeIsBase = False Then
                    theNodeList.Add(theNode)
                End If
            Next
        Else
            For Each theNetwork As Network In ParentRun.Networks
                For Each theNode As Node In theNetwork.Nodes
                    If theNode.NodeTypeIsBase = False Then
                        theNodeList.Add(theNode)
                    End If
                Next
            Next
        End If
        Return theNodeList

    End Function
    Private Sub ListFilterChanged(sender As Object, e As System.EventArgs) Handles listAllOption.CheckedChanged _
        , currentNetworkOption.CheckedChanged

        Try

            ' Switching options raises CheckedChanged on both buttons, so acting only on the newly
            ' checked one rebuilds the list once.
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
        currentNetworkOption.Checked = True
        _initializing = False

    End Sub

    Protected Overrides Sub UpdateLabels()
        Dim theNetwork As Network = ParentRun.ActiveNetwork
        ' The label names the active network, which is the one the current-network filter reads.
        currentNetworkOption.Text = "List nodes for current network (" & theNetwork.Name & ")"

    End Sub

End Class
