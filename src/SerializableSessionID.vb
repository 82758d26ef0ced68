''' <summary>
''' Stores a session ID string in a serializable object, taking the value from Module1.FutureApp
''' when constructed.
''' </summary>
<Serializable()> Public Class SerializableSessionID
    Public Sub New()
        ' The value is read once here, so later changes to FutureApp.SessionID do not change this
        ' object.
        SessionID = Module1.FutureApp.SessionID
    End Sub
    Private _SessionID As String
    Public Property SessionID() As String
        Get
            Return _SessionID
        End Get
        Set(ByVal value As String)
            _SessionID = value
        End Set
    End Property
End Class
