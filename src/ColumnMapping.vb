Imports System.ComponentModel

''' <summary>
''' Assignment of one column of the imported data (SourceColumnName) to an entity property. A new
''' mapping ignores its column. Choosing the separator line also means the column is ignored.
''' </summary>
Public Class ColumnMapping
    Implements INotifyPropertyChanged

    Private ReadOnly m_ParentList As BindingList(Of ColumnMapping)
    Private m_PropertyInfo As EntityPropertyInformation = EntityPropertyInformation.IgnoredPropInfo

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New(ParentList As BindingList(Of ColumnMapping), SourceColumnName As String)
        m_ParentList = ParentList
        Me.SourceColumnName = SourceColumnName
    End Sub

    Public ReadOnly Property SourceColumnName As String

    Public Property PropertyInfo As EntityPropertyInformation
        Get
            Return m_PropertyInfo
        End Get
        Set(value As EntityPropertyInformation)
            If value Is Nothing OrElse value Is EntityPropertyInformation.SeparatorPropInfo Then value = EntityPropertyInformation.IgnoredPropInfo
            If value Is m_PropertyInfo Then Exit Property
            m_PropertyInfo = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("PropertyInfo"))
        End Set
    End Property

    ''' <summary>Position of the column in the imported data.</summary>
    Public ReadOnly Property ColumnIndex As Integer
        Get
            Return m_ParentList.IndexOf(Me)
        End Get
    End Property
End Class
