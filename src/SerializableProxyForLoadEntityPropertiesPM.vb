' Stores an XML-serializable snapshot of the Excel load-properties presentation model under the
' root FUTURE_LoadProperties, keeping names and strings instead of live objects. The model
' constructor fills it, and the parameterless one lets XmlSerializer rebuild it.
Option Strict Off
Option Explicit On
Imports FutureUtilities
Imports System.ComponentModel


<Serializable, System.Xml.Serialization.XmlRoot("FUTURE_LoadProperties")> Public Class SerializableProxyForLoadEntityPropertiesPM
    Public Property SelectedEntityTypeName As String

    Public Property ScenarioOptionString As String

    Public Property SelectedScenarioName As String

    Public Property SourceExcelFile As String
    Public Property SourceExcelRange As String
    Public Property SourceHasDataHeaders As Boolean

    Public Property MappedPropertyNames As New List(Of String)

    'Need Parameterless constructor to serialize and for serialized objects
    Public Sub New()
    End Sub

    Public Sub New(itemToProxy As LoadEntityPropsFromExcelPresentationModel)
        With itemToProxy
            SelectedEntityTypeName = .SelectedEntityType.FullName
            ScenarioOptionString = .ScenarioOption.ToString
            ' A scenario name is captured only for ApplyToSingleScenario; in every other case it
            ' stays Nothing.
            If .ScenarioOption = LoadEntityPropsFromExcelPresentationModel.ScenarioOptions.ApplyToSingleScenario Then
                SelectedScenarioName = .SelectedScenario.ScenarioName

            End If

            SourceExcelFile = .SourceExcelFilePath
            SourceExcelRange = .SourceExcelRange
            SourceHasDataHeaders = .SourceHasDataHeaders

            ' Display names are kept in the order of the column mappings.
            For Each mapping In .ColumnMappingsList
                MappedPropertyNames.Add(mapping.PropertyInfo.DisplayName)
            Next
        End With
    End Sub
End Class
