' Represents one value within a Categorisation and keeps two links: it sits in its parent's
' Categories list, while EntitiesWithMyValue lists the entities holding it. Moving it to another
' categorisation or deleting it clears those members and updates the parent lists. Memberships are
' written as one CategoryMembership row per entity and read back from a table already loaded in
' the model or by a query for the run. Weighted nodes and change notifications are passed through
' its members.
Imports System.Linq
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Data
Imports System.Collections

<Serializable()> Public Class Category
    Inherits EntityInModelWithForecastProfile
    Private m_ParentCategorisation As Categorisation
    ''' <summary>
    ''' Loops that call SetCategoryToNothing walk a GetRange copy of this list so they still work if
    ''' that call alters it.
    ''' </summary>
    Friend EntitiesWithMyValue As New List(Of EntityInModelWithForecastProfile)
    Public Sub New()
        'purely for xmlserialisation
        m_UsesAutomaticSchema = True
    End Sub
    Public Sub New(ByVal Parent_Model As Model, ByVal Name As String)
        ' Attaches the new category to the model's first categorisation, so the model needs at
        ' least one.
        Me.New(Parent_Model.Categorisations(0), Name)
    End Sub
    Public Sub New(ByVal Parent_Categorisation As Categorisation, ByVal Name As String)
        MyBase.New(Parent_Categorisation.ParentModel, Name)
        m_UsesAutomaticSchema = True
        m_ParentCategorisation = Parent_Categorisation
        ' Registering here means every category built this way is already listed in its
        ' Categorisation.
        ParentCategorisation.Categories.Add(Me)
    End Sub
    Public Property ParentCategorisationName As String
        Get
            If m_ParentCategorisation IsNot Nothing Then
                Return m_ParentCategorisation.Name
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            ParentCategorisation = ParentModel.CategorisationFoundFromName(value, True)
        End Set
    End Property
    Friend Overrides Function DatabaseTableName() As String
        Return "Categories"
    End Function

    Friend Overrides ReadOnly Property HasScenarioProperties As Boolean
        Get
            Return False
        End Get
    End Property
    Public Property ParentCategorisation As Categorisation
        Get
            Return m_ParentCategorisation
        End Get
        Set(value As Categorisation)
            ' Member entities have their category under the old categorisation set to Nothing
            ' first; then this category leaves the old list and joins the new one.
            If value Is m_ParentCategorisation Then Exit Property
            ' delete any existing membership of old parent
            For Each EntityWithForecasts As EntityInModelWithForecastProfile In EntitiesWithMyValue.GetRange(0, EntitiesWithMyValue.Count)
                EntityWithForecasts.SetCategoryToNothing(
                    m_ParentCategorisation)
            Next
            m_ParentCategorisation.Categories.Remove(Me)
            m_ParentCategorisation = value
            m_ParentCategorisation.Categories.Add(Me)
        End Set
    End Property

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return Me.ParentModel.Categories
        End Get
    End Property
    Friend Overrides ReadOnly Property IsWellBased As Boolean
        Get
            ' Any applied type other than Node counts as well-based, including the default Well.
            Return Not (ParentCategorisation.AppliesToType Is GetType(Node))
        End Get
    End Property
    Protected Overrides Function GetWeightedNodes() As WeightedSet(Of Node)
        'should still return a valid reference for calculations, but assume no changes to additional well pad membership during a case.
        Dim returnWeightedSet As New WeightedSet(Of Node)
        ' Each member's node pairs are added one by one, so a node reached through several members
        ' is added once per member; WeightedSet.Add decides how repeats combine.
        For Each EntityWithForecasts As EntityInModelWithForecastProfile In EntitiesWithMyValue
            For Each NodeAndFluidVol As KeyValuePair(Of Node, DoubleFluidSet) In EntityWithForecasts.WeightedNodes.InternalDictionary
                returnWeightedSet.Add(New ItemWeightPair(Of Node)(NodeAndFluidVol.Key, NodeAndFluidVol.Value))
            Next
        Next
        Return returnWeightedSet
    End Function

    Protected Overrides Sub Delete_EntitySpecific()
        ' Base cleanup runs first, then members are cleared and the category leaves its parent's
        ' list; the parent link is dropped last because the steps before it use it.
        MyBase.Delete_EntitySpecific()
        For Each EntityWithForecasts As EntityInModelWithForecastProfile In EntitiesWithMyValue.GetRange(0, EntitiesWithMyValue.Count)
            EntityWithForecasts.SetCategoryToNothing(ParentCategorisation)
        Next
        ParentCategorisation.Categories.Remove(Me)
        m_ParentCategorisation = Nothing
    End Sub

    Friend Overrides Sub WritePropertiesToDatabase(Database As FUTUREDatabase, RunID As String)
        MyBase.WritePropertiesToDatabase(Database, RunID)
        ' Run and Category are set once, then each member changes only Entity and submits, so 3
        ' members give 3 rows for this run and category.
        With Database.SqlInsertionForMembershipOfCategory
            .ChangeValue("Run", RunID)
            .ChangeValue("Category", Name)
            For Each EntityWithForecasts As EntityInModelWithForecastProfile In EntitiesWithMyValue
                .ChangeValue("Entity", EntityWithForecasts.Name)
                .SubmitCurrentValuesToGroup()
            Next
        End With
    End Sub
    Friend Shared Function GetSqlInsertionForMembershipOfCategory(ByVal ForDatabase As FUTUREDatabase) As SqlInsertion
        ' Defines the three string fields Run, Category and Entity that WritePropertiesToDatabase
        ' fills.
        GetSqlInsertionForMembershipOfCategory = New SqlInsertion(ForDatabase) With {.TableName = "CategoryMembership"}
        GetSqlInsertionForMembershipOfCategory.AddField("Run", Nothing, FutureDataType.ftString)
        GetSqlInsertionForMembershipOfCategory.AddField("Category", Nothing, FutureDataType.ftString)
        GetSqlInsertionForMembershipOfCategory.AddField("Entity", Nothing, FutureDataType.ftString)
    End Function
    Friend Overrides Sub ReadPropertiesFromRecordSet(RS As FutureRecordSet, RunID As String, DatabaseToRead As FUTUREDatabase)
        MyBase.ReadPropertiesFromRecordSet(RS, RunID, DatabaseToRead)
        ' read entities with my category
        If ParentModel.DataTableOfAllCategoryMembers IsNot Nothing And ParentModel(False) IsNot Nothing _
               AndAlso RunID = ParentModel(False).ID Then
            ' Reached when the model holds a preloaded membership table and the run being read is
            ' the model's own, so memberships come from that table without a query.
            Const useDataTableReadAlreadyInParentModel As Boolean = True
            If useDataTableReadAlreadyInParentModel Then
                ' Single quotes in the name are doubled for the filter: a category named A'B is
                ' matched by Category = 'A''B'.
                Dim rows() As DataRow = ParentModel.DataTableOfAllCategoryMembers.Select("Category = '" & Name.Replace("'", "''") & "'")
                For Each iRow As DataRow In rows
                    If rows.Count > 0 Then
                        Dim nameOfEntity As String = iRow.Field(Of String)("Entity")
                        ' Each entity is looked up by name within the type the parent
                        ' categorisation applies to, then given this category.
                        DirectCast(ParentModel.EntityFoundFromNameAndType(nameOfEntity, Me.ParentCategorisation.AppliesToType, False), EntityInModelWithForecastProfile).SetCategory(Me)
                    End If
                Next
            End If
            Exit Sub
        End If
        ' else: legacy, or not reading base run
        Dim SelectStmt As String = "SELECT Entity FROM CategoryMembership WHERE " &
                                   " Run = '" & RunID.Replace("'", "''") & "' AND Category = '" & Name.Replace("'", "''") & "'"
        ' Otherwise the membership rows are queried directly for this run and category, with the
        ' same quote doubling in both values.
        Dim Results As DataTable = DatabaseToRead.OpenDataTable(SelectStmt, Nothing)
        For Each iRow As DataRow In Results.Rows
            DirectCast(ParentModel.EntityFoundFromNameAndType(CStr(iRow("Entity")), Me.ParentCategorisation.AppliesToType, False), EntityInModelWithForecastProfile).SetCategory(Me)
        Next
    End Sub

    Public Overrides Sub NotifyPropertyChanged(<CallerMemberName> Optional ByVal propertyName As String = "")
        ' Raises the model-wide change event for this category, then tells each member that its
        ' Category property changed, so listeners on members hear of it too.
        ParentModel.RaiseEntityChanged(New FutureEventArgs(Me, propertyName))
        For Each EntityWithForecasts As EntityInModelWithForecastProfile In EntitiesWithMyValue
            EntityWithForecasts.NotifyPropertyChanged("Category")
        Next
    End Sub
End Class
