' Contract for a table-editing dialog over model and scenario entities. It fills its grid rows and
' returns an Integer, and it is shown modally and then disposed.
Imports System.Windows.Forms

Public Interface ITableEditForm
    ReadOnly Property EntitiesCollection() As List(Of EntityInModel)

    ReadOnly Property ScenarioEntitiesCollection() As List(Of EntityInScenario)

    ReadOnly Property DGVEditTable() As EvvezoDataGridView

    Function PopulateRows() As Integer

    Function ShowDialog(Owner As IWin32Window) As DialogResult

    Sub UserSelectsScenarios()

    Sub Dispose()
End Interface
