''' <summary>
''' Identity and parent link for a hierarchy item, both stored as Double.
''' </summary>
Public Interface IHierarchyItemRules

    Property ID() As Double
    Property Name() As String
    Property ParentID() As Double

End Interface
