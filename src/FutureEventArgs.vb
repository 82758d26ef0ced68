''' <summary>
''' Event data that can carry a message, a trigger object, a model item and a property name, each
''' set by a constructor or through its read-write property. ModelEntity and Model are worked out
''' from Item: Model returns Item itself when it is a Model, or the ParentModel of Item when it is
''' an EntityInModel, and Nothing otherwise.
''' </summary>
Public Class FutureEventArgs
    Inherits EventArgs

    ' In case this event needs a trigger object
    Private m_Trigger As Object
    ' In case this event needs a message to be sent
    Private m_Message As String
    ' In this case, in addition of the trigger there is an entity in the model
    Private m_Item As Object
    Private m_PropertyName As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal NewMessage As String)
        m_Message = NewMessage
    End Sub

    Public Sub New(ByVal item As Object)
        m_Item = item
    End Sub

    ''' <summary>
    ''' Sets only Item and PropertyName; Trigger and Message stay Nothing until they are assigned
    ''' through their properties.
    ''' </summary>
    Public Sub New(ByVal item As Object, ByVal PropertyName As String)
        m_Item = item
        m_PropertyName = PropertyName
    End Sub

    Public Property Trigger() As Object
        Get
            Return m_Trigger
        End Get
        Set(ByVal value As Object)
            m_Trigger = value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return m_Message
        End Get
        Set(ByVal value As String)
            m_Message = value
        End Set
    End Property

    Public Property Item() As Object
        Get
            Return m_Item
        End Get
        Set(ByVal value As Object)
            m_Item = value
        End Set
    End Property

    Public Property PropertyName() As String
        Get
            Return m_PropertyName
        End Get
        Set(ByVal value As String)
            m_PropertyName = value
        End Set
    End Property

    ReadOnly Property ModelEntity() As EntityInModel
        Get
            ' Nothing when Item is Nothing or is not an EntityInModel, so callers must check the
            ' result before using it.
            Return TryCast(Item, EntityInModel)
        End Get
    End Property

    ReadOnly Property Model() As Model
        Get
            Dim model1 = TryCast(Item, Model)
            If model1 IsNot Nothing Then
                Return model1
            End If
            Dim dest = TryCast(Item, EntityInModel)
            If dest IsNot Nothing Then
                Return dest.ParentModel
            End If
            Return Nothing
        End Get
    End Property

End Class
