' Image list key strings for scenario states, each equal to the name of its constant.
Namespace ImageListKeys
Public Class ScenarioState
    Public Const Scenario As String = "Scenario"
    Public Const ShutIn As String = "ShutIn"
    Public Const ShutInLight As String = "ShutInLight"
End Class
End Namespace
