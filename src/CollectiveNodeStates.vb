''' <summary>
''' The state shared by a node's or a well's elements (see NodeStates): all enabled, all disabled
''' or a mix. NotInitialized marks a value that still has to be worked out.
''' </summary>
Public Enum CollectiveNodeStates
    NotInitialized = 0
    AllEnabled = 1
    AllDisabled = 2
    MixedState = 3
End Enum
