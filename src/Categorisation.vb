' Defines a named grouping of Category objects that classify entities of one type, Well by
' default, and holds a place in the model's Categorisations list. Changing the type it applies to
' first sets each member entity's category to Nothing, so memberships made under the old type are
' cleared. Deleting it deletes each of its categories before dropping the list, and its position
' is read or moved through IndexOf.
Imports System.Linq
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Runtime.CompilerServices
Imports System.ComponentModel
Imports System.Collections

<Serializable()> Public Class Categorisation
    Inherits EntityInModel
    Private m_Categories As List(Of Category)
    Private m_AppliesToType As Type
    Private m_IsInApprovalManager As Boolean = True
    Property ColumnInWellApprovalManager As DataGridViewColumn
    Property ColumnInNodeApprovalManager As DataGridViewColumn
    ''' <summary>
    ''' Copies only the applied type and the approval-manager flag; the categories stay with this
    ''' instance, and assigning a different type to the other object clears that object's
    ''' memberships.
    ''' </summary>
    Public Overrides Sub CopySettingsTo(AnotherEntityInRun As Entity)
        MyBase.CopySettingsTo(AnotherEntityInRun)
        Dim ecAnother = DirectCast(AnotherEntityInRun, Categorisation)
        ecAnother.AppliesToType = Me.AppliesToType
        ecAnother.IsInApprovalManager = Me.IsInApprovalManager
    End Sub
    ''' <summary>
    ''' Unlike the other constructor, leaves the category list and the applied type unassigned.
    ''' </summary>
    Public Sub New()
        'purely for xmlserialisation
        m_UsesAutomaticSchema = True
    End Sub
    Public Sub New(ByVal Parent_Model As Model, ByVal Name As String)
        MyBase.New(Parent_Model, Name)
        m_UsesAutomaticSchema = True
        m_AppliesToType = GetType(Well)
        m_Categories = New List(Of Category)
    End Sub

    Friend Overrides ReadOnly Property HasScenarioProperties As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property TextForTableEditColumn As String
        Get
            Return Name & " Category"
        End Get
    End Property
    Public ReadOnly Property Categories As List(Of Category)
        Get
            Return m_Categories
        End Get
    End Property
    ''' <summary>
    ''' Returns the first category whose name equals the argument, or Nothing when none does.
    ''' </summary>
    Public Function CategoryFoundFromName(ByVal NameOfCategory As String) As Category
        For Each foundSc As Category In Categories
            If foundSc.Name = NameOfCategory Then Return foundSc
        Next
        Return Nothing
    End Function
    Property IsInApprovalManager As Boolean
        Get
            Return m_IsInApprovalManager
        End Get
        Set(value As Boolean)
            m_IsInApprovalManager = value
        End Set
    End Property

    Friend Overrides ReadOnly Property CollectionOfParentModel As System.Collections.IList
        Get
            Return ParentModel.Categorisations
        End Get
    End Property

    Public Property AppliesToType As Type
        Get
            Return m_AppliesToType
        End Get
        Set(value As Type)
            If value Is m_AppliesToType Then Exit Property
            ' delete any membership of categoy that won't be permitted (must zero for all cases)
            For Each iCategory As Category In Me.Categories
                ' GetRange copies the member list so the loop still works if SetCategoryToNothing
                ' alters it.
                For Each iEntity As EntityInModelWithForecastProfile In iCategory.EntitiesWithMyValue.GetRange(0, iCategory.EntitiesWithMyValue.Count)
                    iEntity.SetCategoryToNothing(Me)
                Next
            Next
            m_AppliesToType = value
            NotifyPropertyChanged()
        End Set
    End Property
    Public Property AppliesToTypeOfName As String
        Get
            Return AppliesToType.ToString
        End Get
        Set(value As String)
            ' Round-trips through Type.ToString and Type.GetType; a name that Type.GetType cannot
            ' resolve yields Nothing, which is then assigned.
            AppliesToType = Type.GetType(value)
        End Set
    End Property

    Protected Overrides Sub Delete_EntitySpecific()
        ColumnInWellApprovalManager = Nothing
        ColumnInNodeApprovalManager = Nothing
        ' Iterates a copy because each category's deletion removes it from Categories; the list is
        ' set to Nothing only after all categories are deleted.
        For Each iCategory As Category In Me.Categories.GetRange(0, Me.Categories.Count)
            iCategory.Delete(Nothing)
        Next
        m_Categories = Nothing
    End Sub
    Public Overrides ReadOnly Property SubEntities As List(Of EntityInModel)
        Get
            ' Builds a fresh list on each call, so callers adding to it do not change Categories.
            Dim returnList As New List(Of EntityInModel)
            returnList.AddRange(Categories)
            Return returnList
        End Get
    End Property

    Public Property IndexOf As Integer
        Get
            Dim orderWithinParent As List(Of Categorisation) = ParentModel.Categorisations
            Return orderWithinParent.IndexOf(Me)
        End Get
        Set(value As Integer)
            ' Negative indexes are clamped to 0, and indexes past the end append.
            If value < 0 Then value = 0
            MoveInCollection(value)
        End Set
    End Property
    Private Sub MoveInCollection(MoveToIndex As Integer)
        Dim orderWithinParent As List(Of Categorisation) = ParentModel.Categorisations
        ' The target index applies after removal: moving A in [A,B,C] to 1 gives [B,A,C], and
        ' moving it to 5 gives [B,C,A].
        Dim oldIndex% = orderWithinParent.IndexOf(Me)
        If MoveToIndex = oldIndex Then Exit Sub
        orderWithinParent.Remove(Me)
        If MoveToIndex < orderWithinParent.Count Then
            orderWithinParent.Insert(MoveToIndex, Me)
        Else
            orderWithinParent.Add(Me)
        End If
    End Sub
End Class
