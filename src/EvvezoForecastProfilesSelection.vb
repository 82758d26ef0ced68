' Lists the profile runs of a parent database run in a grid with a tick column and hands back the
' ticked ones. Setting ParentDBRun rebuilds a sortable binding list of SelectableDBRun wrappers,
' binds it to the grid and shows the "no profiles" label when there is nothing to list. The two
' menu items set every row's flag, and double-clicking a row toggles that row's flag. Each wrapper
' raises PropertyChanged so that bound views can pick up the change, and GetSelectedForecasts
' reads the same shared list.
Imports System.ComponentModel

Public Class EvvezoForecastProfilesSelection

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        InitializeDGV(forecastsDGV)
        ' Add any initialization after the InitializeComponent() call.
        ForecastNameColumn.DataPropertyName = "DisplayName"
        IsSelectedColumn.DataPropertyName = "IsSelected"

    End Sub

    Private Sub InitializeDGV(DGVToInitialize As EvvezoDataGridView)

        With DGVToInitialize
            ' With column generation off, the grid shows only the designer columns, each filled
            ' through the DataPropertyName set in the constructor.
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .AllowUserToResizeColumns = True
            .CellBorderStyle = DataGridViewCellBorderStyle.None
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .DoubleBuffered(True)
        End With

    End Sub

    Private m_parentDBRun As DatabaseRun
    Public Property ParentDBRun() As DatabaseRun
        Get
            Return m_parentDBRun
        End Get
        Set(ByVal value As DatabaseRun)
            m_parentDBRun = value
            ' Every assignment rebuilds the list, even one with the same run, so any earlier ticks
            ' are lost and all rows come back selected.
            PopulateWithProfileRuns()
        End Set
    End Property

    ''' <summary>
    ''' This is Nothing until a non-null parent is set, or after the parent is cleared. Every reader
    ''' checks for Nothing first.
    ''' </summary>
    Private m_SubRunsBindingList As SortableBindingList(Of SelectableDBRun)

    Private Sub SetIsSelectedValueForAllRows(newValue As Boolean)
        If m_SubRunsBindingList IsNot Nothing Then
            For Each aRun As SelectableDBRun In m_SubRunsBindingList
                ' This goes through the IsSelected setter rather than the field, so each row
                ' raises PropertyChanged.
                aRun.IsSelected = newValue
            Next
        End If
    End Sub

    Private Class SelectableDBRun

        Implements INotifyPropertyChanged

        Private m_DBRun As DatabaseRun
        Private m_Name As String
        ''' <summary>
        ''' New wrappers start ticked, so every profile run is included until the user removes it.
        ''' </summary>
        Private m_IsSelected As Boolean = True

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub New(ByVal dbRun As DatabaseRun)
            m_DBRun = dbRun
            m_Name = GetDisplayName(m_DBRun)
        End Sub

        ''' <summary>
        ''' This reads the field, not its parameter, so the constructor must assign m_DBRun before
        ''' calling it.
        ''' </summary>
        Private Function GetDisplayName(ByVal dbRun As DatabaseRun) As String
            If m_DBRun Is Nothing Then
                Return String.Empty
            Else
                ' For example, a Scenario run shows ScenarioName and a Forecast run shows
                ' CaseName. Any other type trips the assert in debug builds and falls back to
                ' Name.
                Select Case m_DBRun.RunType
                    Case DatabaseRun.RunTypes.Scenario
                        Return m_DBRun.ScenarioName
                    Case DatabaseRun.RunTypes.Forecast
                        Return m_DBRun.CaseName
                    Case Else
                        Debug.Assert(False)
                        Return m_DBRun.Name
                End Select
            End If
        End Function

        Public ReadOnly Property DBRun() As DatabaseRun
            Get
                Return m_DBRun
            End Get
        End Property

        Public ReadOnly Property DisplayName() As String
            Get
                Return m_Name
            End Get
        End Property

        Public Property IsSelected() As Boolean
            Get
                Return m_IsSelected
            End Get
            Set(ByVal value As Boolean)
                m_IsSelected = value
                ' The event is raised on every set, even when the value does not change.
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsSelected"))
            End Set
        End Property

        Public Sub ToggleSelectedValue()
            IsSelected = Not IsSelected
        End Sub

    End Class

    ''' <summary>
    ''' This returns a new list each call, which is empty when no parent is set.
    ''' </summary>
    Public Function GetSelectedForecasts() As List(Of DatabaseRun)
        Dim alist As New List(Of DatabaseRun)
        If m_SubRunsBindingList IsNot Nothing Then
            For Each profileRun As SelectableDBRun In m_SubRunsBindingList
                If profileRun.IsSelected Then
                    alist.Add(profileRun.DBRun)
                End If
            Next
        End If
        Return alist
    End Function

    Private Sub PopulateWithProfileRuns()
        If ParentDBRun IsNot Nothing Then
            ' Each run returned by GetProfileRuns is wrapped once.
            m_SubRunsBindingList = New SortableBindingList(Of SelectableDBRun)(Me.ParentDBRun.GetProfileRuns.Select(Function(x) New SelectableDBRun(x)))
            forecastsDGV.DataSource = m_SubRunsBindingList
        Else
            forecastsDGV.DataSource = Nothing
            m_SubRunsBindingList = Nothing
        End If
        ' The label covers both cases, no parent and a parent with zero profile runs.
        If m_SubRunsBindingList Is Nothing OrElse m_SubRunsBindingList.Count = 0 Then
            NoProfilesFoundLabel.Visible = True
        Else
            NoProfilesFoundLabel.Visible = False
        End If
    End Sub

    Private Sub IncludeAllItemsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles IncludeAllItemsToolStripMenuItem.Click
        Try
            SetIsSelectedValueForAllRows(True)
        Catch ex As Exception
            ' Exceptions are reported through ErrorsFromGUI instead of escaping the menu handler.
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub RemoveAllItemsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveAllItemsToolStripMenuItem.Click
        Try
            SetIsSelectedValueForAllRows(False)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub forecastsDGV_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles forecastsDGV.CellDoubleClick
        Try
            ' Clicks on header cells give an index of -1, and this check skips them.
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                ' Because the grid is bound to m_SubRunsBindingList, each row's bound item is its
                ' SelectableDBRun wrapper.
                Dim selectedRun As SelectableDBRun = forecastsDGV.Rows(e.RowIndex).DataBoundItem
                selectedRun.ToggleSelectedValue()
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
