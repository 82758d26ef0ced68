''' <summary>
''' A property that a column of imported spreadsheet data can be assigned to: the property (or
''' grid column) name the data table column is renamed to, the name shown to the user and its unit.
''' The shared entries stand for the entity name, the scenario name, an ignored column and a
''' separator line in the list of properties.
''' </summary>
Public Class EntityPropertyInformation
    Public Shared ReadOnly IgnoredPropInfo As New EntityPropertyInformation("<Ignore>", "<Ignore>", "")
    Public Shared ReadOnly SeparatorPropInfo As New EntityPropertyInformation("<Separator>", "----------------", "")
    Public Shared ReadOnly EntityNamePropInfo As New EntityPropertyInformation("EntityName", "Entity Name", "")
    Public Shared ReadOnly ScenarioNamePropInfo As New EntityPropertyInformation("ScenarioName", "Scenario Name", "")

    Public Sub New(PropertyName As String, DisplayName As String, Unit As String)
        Me.PropertyName = PropertyName
        Me.DisplayName = DisplayName
        Me.Unit = Unit
    End Sub

    Public ReadOnly Property PropertyName As String
    Public Property DisplayName As String
    Public ReadOnly Property Unit As String

    ''' <summary>The display name, followed by the unit in brackets when there is one.</summary>
    Public ReadOnly Property DisplayText As String
        Get
            If String.IsNullOrEmpty(Unit) Then Return DisplayName
            Return DisplayName & " [" & Unit & "]"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return DisplayText
    End Function
End Class
