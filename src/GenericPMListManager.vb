''' <summary>
''' Keeps one presentation model of type T per scenario entity and holds the sortable list that the
''' grid is bound to. T must have a parameterless constructor so that new rows can be created here.
''' </summary>
Public Class GenericPMListManager(Of T As {New, ScenarioEntityPresentationModel})
    Implements IDataList

    Private m_bindSortListOfPM As SortableBindingList(Of T)

    ''' <summary>
    ''' Each entity gets its own new T, initialized from it, and the input order is kept.
    ''' </summary>
    Private Function CreateNewListOfPM(scenarioEntities As IEnumerable(Of EntityInScenario)) As SortableBindingList(Of T)
        Dim genericList = New List(Of T)
        For Each scenarioEntity In scenarioEntities
            Dim newListItem As T = New T
            newListItem.Initialize(scenarioEntity)
            genericList.Add(newListItem)
        Next
        Return New SortableBindingList(Of T)(genericList)
    End Function

    ''' <summary>
    ''' Bind the list of objects to a DataGridView, set all of the columns to read only and set the column header names to
    ''' match the property name
    ''' NOTE: This does not set visibility of columns or apply any formatting. This should be done in methods that inherit
    ''' from this one
    ''' </summary>
    ''' <param name="DGVToBindTo"></param>
    ''' <remarks></remarks>
    Public Sub BindToDataGridView(DGVToBindTo As DataGridView, scenarioEntities As IEnumerable(Of EntityInScenario)) Implements IDataList.BindToDataGridView
        'Create list
        m_bindSortListOfPM = CreateNewListOfPM(scenarioEntities)

        'And bind
        DGVToBindTo.DataSource = m_bindSortListOfPM
    End Sub

    Public Sub UpdateListOfScenarioEntities(scenarioEntities As IEnumerable(Of EntityInScenario)) Implements IDataList.UpdateListOfScenarioEntities
        If m_bindSortListOfPM Is Nothing Then
            m_bindSortListOfPM = CreateNewListOfPM(scenarioEntities)
        Else
            m_bindSortListOfPM.Clear()
            For Each newPM In CreateNewListOfPM(scenarioEntities)
                m_bindSortListOfPM.Add(newPM)
            Next
        End If
        m_bindSortListOfPM.ResetBindings()
    End Sub

    ''' <summary>
    ''' BindToDataGridView or UpdateListOfScenarioEntities must run first, or there is no list to
    ''' add to.
    ''' </summary>
    Public Function AddScenarioEntityPM(entityInScenarioToAdd As EntityInScenario) As Integer Implements IDataList.AddScenarioEntityPM
        Dim newPM As New T
        newPM.Initialize(entityInScenarioToAdd)

        ' The new row always goes at the end, so with 5 rows already present the method returns 5.
        m_bindSortListOfPM.Add(newPM)

        'Return the index where the new PM was added
        Return m_bindSortListOfPM.Count - 1
    End Function

    Public Sub RemoveScenarioEntityPM(entityInScenarioToRemove As EntityInScenario) Implements IDataList.RemoveScenarioEntityPM
        'Idea from http://visualbasicparadise.com/dynamic-linq-in-vb-net/
        Dim PMIndexToDelete As Integer = m_bindSortListOfPM.Find("ScenarioEntity", entityInScenarioToRemove)
        ' A negative index means no row holds this entity, and the list is left unchanged.
        If PMIndexToDelete > -1 Then
            m_bindSortListOfPM.RemoveAt(PMIndexToDelete)
        End If
    End Sub
End Class
