' Holds a work sequence's model-wide settings: cash flow name, currency unit and whether the
' schedule is kept during calculation. Per-scenario data lives in the WorkSequenceProperties
' objects that AddNewScenarioEntity creates. The settings are written to the WorkSequences table
' through GetSqlInsertion and WritePropertiesToSqlInsertion, whose field names must agree.
' ReadPropertiesFromRecordSet restores them using the same defaults the fields start with.
Option Explicit On

Imports Microsoft.Data.SqlClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu


Public Class WorkSequence
    Inherits EntityInModel


    Public Overrides Sub RaiseUserActionCompletionEvents(Trigger As Object)
        ' Completion events are raised on the entity first and then forwarded to the parent model.
        MyBase.RaiseUserActionCompletionEvents(Trigger)
        Me.ParentModel.RaiseUserActionCompletedEvent(Trigger)
    End Sub

    '**** Properties ****


    Friend Overloads Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return Me.ParentModel.WorkSequences
        End Get
    End Property

    Private m_CurrencyUnit As String
    ''' <summary>
    ''' "CAPEX" is also the fallback when the stored cash flow name is null on load.
    ''' </summary>
    Private m_CashFlowName As String = "CAPEX"
    Public KeepScheduleDuringCalculation As Boolean = False

    Public Sub New()
    End Sub


    '**** Others ****

    Friend Overloads Overrides Function AddNewScenarioEntity(ByVal ParentScenario As FUTURE.Scenario) As FUTURE.EntityInScenario
        Return New FUTURE.WorkSequenceProperties(ParentScenario, Me)
    End Function

    Protected Overloads Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As FUTURE.SqlInsertion)
        SharedSqlInsertion.ChangeValue("WorkSequenceName", Me.Name)
        SharedSqlInsertion.ChangeValue("KeepScheduleDuringCalculation", Me.KeepScheduleDuringCalculation)
        SharedSqlInsertion.ChangeValue("CashFlowName", Me.CashFlowName)
        SharedSqlInsertion.ChangeValue("CurrencyUnit", Me.CurrencyUnit)
    End Sub


    Friend Overloads Overrides Function GetSqlInsertion(ByVal Database As FUTURE.FUTUREDatabase) As FUTURE.SqlInsertion
        Dim SI As New SqlInsertion(Database) With {.TableName = Me.DatabaseTableName}
        SI.AddField("Run")
        SI.AddField("WorkSequenceName")
        SI.AddField("KeepScheduleDuringCalculation", , Module1.FutureDataType.ftBoolean)
        SI.AddField("CashFlowName")
        SI.AddField("CurrencyUnit")
        Return SI
    End Function

    Public ReadOnly Property ForecastProperties As WorkSequenceProperties
        Get
            ' The forecast properties are taken to be the first scenario entity.
            Return Me.ScenarioEntities(0)
        End Get
    End Property


    Protected Overloads Overrides Sub Delete_EntitySpecific()

    End Sub

    Public Overrides Sub CopySettingsTo(AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        ' Base settings are copied first, and the target must be a WorkSequence for the cast to
        ' succeed; the currency passes through its setter, so "$" is normalised here too.
        With CType(AnotherEntity, WorkSequence)
            .KeepScheduleDuringCalculation = Me.KeepScheduleDuringCalculation
            .CashFlowName = Me.CashFlowName
            .CurrencyUnit = Me.CurrencyUnit
        End With
    End Sub

    Public Property CashFlowName As String
        Get
            Return Me.m_CashFlowName
        End Get
        Set(value As String)
            Me.m_CashFlowName = value
        End Set
    End Property

    Public Property CurrencyUnit As String
        Get
            Return m_CurrencyUnit
        End Get
        Set(value As String)
            ' Only the exact string "$" is mapped to "USD"; any other text is stored as given, and
            ' loads, copies and the presentation model all pass through here.
            If value = "$" Then value = "USD"
            m_CurrencyUnit = value
        End Set
    End Property

    Public Sub New(ParentRun As Model, NameOfWorkSequence As String, CreateDefaultWorkItem As Boolean)
        MyBase.New(ParentRun, NameOfWorkSequence)
        ' This goes through the CurrencyUnit setter, so the model's currency string is mapped
        ' from "$" to "USD" here as well.
        Me.CurrencyUnit = ParentRun.CurrencyString
    End Sub


    ''' <summary>
    ''' Initializes model entity properties with those from database.  Called when opening a model that was saved in a database.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Overloads Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FutureDatabase)
        ' Null flags and cash flow names fall back to False and "CAPEX", and a null currency falls
        ' back to the model's currency string, matching what the constructor sets.
        Me.Name = RS.Fields("WorkSequenceName").Value
        Me.KeepScheduleDuringCalculation = Utilities.RemoveDBNullsFromBoolean(RS.Fields("KeepScheduleDuringCalculation").Value, False)
        Me.CashFlowName = Utilities.RemoveDBNullsFromString(RS.Fields("CashFlowName").Value, "CAPEX")
        Me.CurrencyUnit = Utilities.RemoveDBNullsFromString(RS.Fields("CurrencyUnit").Value, Me.ParentModel.CurrencyString)
    End Sub

    ''' <summary>
    ''' These must agree with GetSqlInsertion above: the table name set as TableName and the
    ''' WorkSequenceName field.
    ''' </summary>
    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "WorkSequenceName"
    End Function

    Friend Overrides Function DatabaseTableName() As String
        Return "WorkSequences"
    End Function
End Class
