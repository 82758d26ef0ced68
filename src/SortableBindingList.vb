Imports System.ComponentModel

''' <summary>
''' A BindingList that a bound DataGridView can sort by clicking a column header: items are ordered
''' by the value of the column's property (comparable values compared directly, others as text).
''' </summary>
Public Class SortableBindingList(Of T)
    Inherits BindingList(Of T)

    Private m_IsSorted As Boolean
    Private m_SortDirection As ListSortDirection
    Private m_SortProperty As PropertyDescriptor

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(items As IEnumerable(Of T))
        MyBase.New(New List(Of T)(items))
    End Sub

    Protected Overrides ReadOnly Property SupportsSortingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property IsSortedCore As Boolean
        Get
            Return m_IsSorted
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore As ListSortDirection
        Get
            Return m_SortDirection
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore As PropertyDescriptor
        Get
            Return m_SortProperty
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(prop As PropertyDescriptor, direction As ListSortDirection)
        Dim list = CType(Items, List(Of T))
        Dim sign As Integer = If(direction = ListSortDirection.Ascending, 1, -1)
        list.Sort(Function(a, b) sign * CompareValues(prop.GetValue(a), prop.GetValue(b)))
        m_SortProperty = prop
        m_SortDirection = direction
        m_IsSorted = True
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides ReadOnly Property SupportsSearchingCore As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>The index of the first item whose property holds the key (compared by reference or Equals), or -1.</summary>
    Protected Overrides Function FindCore(prop As PropertyDescriptor, key As Object) As Integer
        For i As Integer = 0 To Count - 1
            Dim value As Object = prop.GetValue(Items(i))
            If value Is key OrElse Object.Equals(value, key) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>The index of the first item whose named property holds the key, or -1.</summary>
    Public Overloads Function Find(propertyName As String, key As Object) As Integer
        Dim prop = TypeDescriptor.GetProperties(GetType(T)).Find(propertyName, False)
        If prop Is Nothing Then Throw New ArgumentException("No property " & propertyName & " on " & GetType(T).Name)
        Return FindCore(prop, key)
    End Function

    Protected Overrides Sub RemoveSortCore()
        m_IsSorted = False
        m_SortProperty = Nothing
    End Sub

    Private Shared Function CompareValues(x As Object, y As Object) As Integer
        If x Is Nothing AndAlso y Is Nothing Then Return 0
        If x Is Nothing Then Return -1
        If y Is Nothing Then Return 1
        Dim comparable = TryCast(x, IComparable)
        If comparable IsNot Nothing AndAlso x.GetType Is y.GetType Then Return comparable.CompareTo(y)
        Return String.Compare(x.ToString, y.ToString, StringComparison.CurrentCultureIgnoreCase)
    End Function

End Class
