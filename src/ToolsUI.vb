''' <summary>
''' These three derive from ApplicationException, not FUTUREException. A handler catching
''' FUTUREException does not catch them.
''' </summary>
Public Class DeclineCurveParameterClashException
    Inherits System.ApplicationException

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class


Public Class ConnectionFailsException
    Inherits System.ApplicationException
    ''' <summary>
    ''' The inner exception carries the underlying failure.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal InnerException As Exception)
        MyBase.New(message, InnerException)
    End Sub
End Class

Public Class LinearSolverNumericalException
    Inherits System.ApplicationException
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>Base class for exceptions thrown by FUTURE code.
''' Derived classes categorize the type of exception thrown.
''' </summary>
''' <history>24/10/12 Created</history>
Public Class FUTUREException
    Inherits Exception
    ''' <summary>
    ''' Catching this type also catches FUTUREInvalidDataException and its subclasses.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

Public Class FUTUREInvalidDataException
    Inherits FUTUREException
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>Thrown when a user tries to assign an invalid parent node to 
''' a reference node.</summary>
''' <history>2/1/13 Created</history>
Public Class InvalidParentNodeException
    Inherits FUTUREInvalidDataException
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>Thrown when a user attempts to create a new well
''' with a name that is already in the database.
''' </summary>
''' <history>2/1/13 Created</history>
Public Class InvalidEntityNameException
    Inherits FUTUREInvalidDataException
    ''' <summary>
    ''' This is Nothing when the message-only constructor is used.
    ''' </summary>
    Private m_ExistingEntityWithSameName As EntityInModel
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, EntityWithSameName As EntityInModel)
        MyBase.New(message)
        m_ExistingEntityWithSameName = EntityWithSameName
    End Sub

    Public ReadOnly Property ExistingEntityWithSameName As EntityInModel
        Get
            Return m_ExistingEntityWithSameName
        End Get
    End Property
End Class
