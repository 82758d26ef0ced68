' Contract for lists of scenario entities bound to a DataGridView, with add, remove and bulk
' update operations. Add returns an Integer.
Imports System.Windows.Forms

Public Interface IDataList
    Sub BindToDataGridView(ByVal DGVToBindTo As DataGridView, ByVal scenarioEntities As IEnumerable(Of EntityInScenario))

    Function AddScenarioEntityPM(ByVal entityInScenarioToAdd As EntityInScenario) As Integer

    Sub RemoveScenarioEntityPM(ByVal entityInScenarioToRemove As EntityInScenario)

    Sub UpdateListOfScenarioEntities(ByVal scenarioEntities As IEnumerable(Of EntityInScenario))

End Interface
