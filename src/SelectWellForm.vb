Friend Class SelectWellForm
    Inherits SelectEntityForm

    ''' <summary>
    ''' Which wells the form lists first: those below the current node, or those of the current
    ''' reservoir. The main form keeps the choice that matches the active view.
    ''' </summary>
    Friend Enum filterOptions
        currentNode
        currentReservoir
    End Enum

    ''' <summary>
    ''' Base nodes are listed only; a well segment appears once per network or reservoir holding it.
    ''' </summary>
    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Dim theWellList As New List(Of EntityInModel)

        If currentNodeOption.Checked Then
            Dim theNode As Node = GetNodeForFilter
            For Each lowerNode As Node In theNode.AllLowerNodes
                If lowerNode.NodeTypeIsBase Then theWellList.Add(lowerNode)
            Next
        ElseIf currentReservoirOption.Checked Then
            Dim theReservoir As Reservoir = GetReservoirForFilter
            If theReservoir IsNot Nothing Then theWellList.AddRange(theReservoir.WellSegments)
        Else
            For Each theNetwork As Network In ParentRun.Networks
                theWellList.AddRange(theNetwork.Wells)
            Next
        End If
        Return theWellList

    End Function

    ''' <summary>
    ''' Only the newly checked option rebuilds the list, so each switch refreshes it once.
    ''' </summary>
    Private Sub ListFilterChanged(sender As Object, e As System.EventArgs) Handles listAllOption.CheckedChanged _
        , currentNodeOption.CheckedChanged, currentReservoirOption.CheckedChanged

        Try

            If DirectCast(sender, RadioButton).Checked Then
                UpdateListBox()
            End If


        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Public Sub New(filterOption As filterOptions)
        _initializing = True
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFont(Me)
        If filterOption = filterOptions.currentReservoir Then
            currentReservoirOption.Checked = True
        Else
            currentNodeOption.Checked = True
        End If
        _initializing = False

    End Sub

    Protected Overrides Sub UpdateLabels()
        currentNodeOption.Text = "List wells below current node (" & Me.GetNodeForFilter.Name & ")"
        Dim theReservoir As Reservoir = GetReservoirForFilter
        If theReservoir IsNot Nothing Then
            currentReservoirOption.Text = "List wells of current reservoir (" & theReservoir.Name & ")"
        End If

    End Sub
End Class
