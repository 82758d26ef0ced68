Imports System.Reflection

''' <summary>
''' A filter on a property of the entity each row stands for (the row's Tag), such as the approval
''' status. Rows whose entity lacks the property show no text.
''' </summary>
Public Class FilterForDgvOnProperty
    Inherits FilterForDgv

    Private ReadOnly m_Property As PropertyInfo
    Private m_TypeNameOfEntityFiltered As String = ""

    ''' <summary>The column (often in a header grid) whose header shows that the filter is on.</summary>
    Public Property ColumnForIndicator As DataGridViewColumn

    Public Sub New(filteredProperty As PropertyInfo, grid As EvvezoDataGridView)
        MyBase.New(grid)
        m_Property = filteredProperty
    End Sub

    ''' <summary>The name of the entities filtered, used in the filter's description.</summary>
    Public Sub SetTypeNameOfEntityFiltered(typeName As String)
        m_TypeNameOfEntityFiltered = typeName
    End Sub

    Protected Overrides Function TextOfRow(row As DataGridViewRow) As String
        Dim entity As Object = row.Tag
        If entity Is Nothing OrElse Not m_Property.DeclaringType.IsInstanceOfType(entity) Then Return ""
        Dim value As Object = m_Property.GetValue(entity, Nothing)
        Return If(value Is Nothing, "", value.ToString)
    End Function

    Protected Overrides ReadOnly Property IndicatorColumn As DataGridViewColumn
        Get
            Return ColumnForIndicator
        End Get
    End Property

    Public Overrides Function ToString() As String
        If Not IsActive Then Return ""
        Return (m_TypeNameOfEntityFiltered & " " & m_Property.Name & " " & MyBase.ToString()).Trim
    End Function

End Class
