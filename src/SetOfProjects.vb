''' <summary>
''' A set of project is used to classify projects in a standardized way. 
''' A project will normally belong to one, but in some cases more,
''' Set of projects.
''' </summary>
''' <remarks></remarks>
Public Class SetOfProjects
    Inherits System.Collections.Specialized.StringCollection

    ''' <summary>
    ''' The project names are the strings held by the inherited collection. This field only stores
    ''' the name of the set.
    ''' </summary>
    Private m_name As String

    ''' <summary>
    ''' The name of the Set of projects
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Name As String
        Get
            Return m_name
        End Get
        Set(value As String)
            m_name = value
        End Set
    End Property
End Class
