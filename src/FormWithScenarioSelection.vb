' A base form that ties itself to one model entity and its parent model, and works out that
' entity's view in the model's active scenario. SetModelEntity and the ParentModel setter clear
' the cached scenario entity and presentation model and point the ScenarioSelection control at the
' parent model. When the active scenario changes, the cache is cleared again, so the next access
' resolves against the new scenario. On close the entity is detached and the parent model raises a
' user-action-completed notification. Several model and entity handlers are empty overridables for
' derived forms.
Imports FUTURE_BAT.Modeller
Imports System.ComponentModel
Public Class FormWithScenarioSelection

    ''' <summary>
    ''' WithEvents routes this entity's UserActionCompleted to ActOnGuiNeedsUpdating, and assigning
    ''' Nothing unhooks it.
    ''' </summary>
    Private WithEvents m_MyModelEntity As EntityInModel
    Private m_MyScenarioPM As ScenarioEntityPresentationModel
    Private m_MyScenarioEntity As EntityInScenario
    Private WithEvents m_ParentModel As Model
    ''' <summary>
    ''' True when the entity has scenario properties, or when ParentModel is set directly to a
    ''' non-null model.
    ''' </summary>
    Private m_EditingMultiScenarioRun As Boolean = False
    Private m_Initialising As Boolean = False 'indicates that the form is initialising, rather than actually loading
    Public UseMetricUnits As Boolean
    ''' <summary>
    ''' Makes Load move the form only the first time, so later loads keep whatever location it has.
    ''' </summary>
    Private m_IsFirstTimeLoading As Boolean = True

    Public Property ParentModel() As Model
        Get
            Return m_ParentModel
        End Get
        Set(ByVal value As Model)
            m_ParentModel = value
            ' Setting the model directly drops any entity, and the reset stops cached scenario
            ' objects from referring to the previous entity.
            m_MyModelEntity = Nothing
            ResetScenarioEntity()
            If m_ParentModel IsNot Nothing Then
                m_EditingMultiScenarioRun = True
            Else
                m_EditingMultiScenarioRun = False
            End If
            Me.ScenarioSelection.ParentModel = m_ParentModel
        End Set
    End Property

    Private Sub ResetScenarioEntity()
        m_MyScenarioEntity = Nothing
        m_MyScenarioPM = Nothing
    End Sub

    Protected ReadOnly Property MyScenarioPM() As ScenarioEntityPresentationModel
        Get
            ' Built once and cached, and rebuilt only after ResetScenarioEntity. It stays Nothing
            ' while there is no scenario entity.
            If m_MyScenarioPM Is Nothing AndAlso Me.MyScenarioEntity IsNot Nothing Then
                m_MyScenarioPM = CreatePresentationModel(Me.MyScenarioEntity)
            End If
            Return m_MyScenarioPM
        End Get
    End Property

    Protected ReadOnly Property MyScenarioEntity() As EntityInScenario
        Get
            ' Only entities with scenario properties have a per-scenario counterpart. The first
            ' access after a reset takes the one in the model's current active scenario.
            If m_MyScenarioEntity Is Nothing AndAlso Me.MyModelEntity IsNot Nothing AndAlso Me.MyModelEntity.HasScenarioProperties Then
                m_MyScenarioEntity = MyModelEntity.EntityInActiveScenario
            End If
            Return m_MyScenarioEntity
        End Get
    End Property

    Protected ReadOnly Property MyModelEntity() As EntityInModel
        Get
            Return m_MyModelEntity
        End Get
    End Property
    ''' <summary>
    ''' Returns the same field converted to the subtype, so it is only usable when the entity really
    ''' is an EntityInModelWithForecastProfile.
    ''' </summary>
    Protected ReadOnly Property MyModelEntityWithForecastProfile() As EntityInModelWithForecastProfile
        Get
            Return m_MyModelEntity
        End Get
    End Property

    Friend ReadOnly Property ActiveScenario() As Scenario
        Get
            ' Requires ParentModel to be set.
            Return ParentModel.ActiveScenario
        End Get
    End Property

    Protected Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Friend Overridable Sub SetModelEntity(ByVal NewModelEntity As EntityInModel)
        ResetScenarioEntity()
        m_MyModelEntity = NewModelEntity

        ' Detaching returns before ScenarioSelection is updated, so that control and
        ' m_EditingMultiScenarioRun keep their previous values.
        If NewModelEntity Is Nothing Then
            m_ParentModel = Nothing
            Exit Sub
        Else
            If Not NewModelEntity.HasScenarioProperties Then
                m_EditingMultiScenarioRun = False
            Else
                m_EditingMultiScenarioRun = True
            End If
        End If

        m_ParentModel = MyModelEntity.ParentModel
        Me.ScenarioSelection.ParentModel = m_ParentModel

        ' Exact string comparison, so any other spelling or case gives False.
        If MyModelEntity.ParentModel.Units = "Metric" Then
            UseMetricUnits = True
        Else
            UseMetricUnits = False
        End If

        UpdateFormTextProperty()

    End Sub

    Friend Overridable Sub UpdateFormTextProperty()
        ' For example, entity "Pump 1" in model "Site A" gives the title "Pump 1 [Site A]". An
        ' entity must be set.
        Me.Text = MyModelEntity.Name & " [" & MyModelEntity.ParentModel.Name & "]"
    End Sub

    Public ReadOnly Property EditingMultiScenarioRun() As Boolean
        Get
            Return m_EditingMultiScenarioRun
        End Get
    End Property

    Private Sub FormWithScenarioSelection_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim MyParent As Model

        Try
            If MyModelEntity IsNot Nothing Then
                ' The parent is captured before SetModelEntity(Nothing) clears the entity, so the
                ' notification can still be raised afterwards.
                MyParent = MyModelEntity.ParentModel
            End If
            Me.SetModelEntity(Nothing)
            If MyParent IsNot Nothing Then
                ' By this point m_ParentModel is Nothing, so this form's own handler does not
                ' receive this notification.
                MyParent.RaiseUserActionCompletedEvent(Me)
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Protected Sub FormWithScenarioSelection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' This method serves to replace the load method, so you add an override to that and make it private. The original on is marked private, but perhaps because 
        ' it is within a namespace this doesn't work.
        Try
            If DesignMode Then
                Exit Sub
            End If

            m_Initialising = True

            If m_IsFirstTimeLoading Then
                ' The next line ensures we don't show parent forms you couldn't see with their bottom right beyond the screen, so they are always visible.
                Me.Location = Screen.FromControl(fMainForm).WorkingArea.Location
                m_IsFirstTimeLoading = False
            End If

            ' Now calculate actual size.
            FormTools.ConstrainSizeToVisibleScreenArea(Me)
            m_Initialising = False
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Protected Overridable Sub ParentModel_ActiveScenarioChanging(ByVal sender As Object, ByVal e As CancelEventArgs) Handles m_ParentModel.ActiveScenarioChanging

    End Sub

    Protected Overridable Sub ParentModel_ActiveScenarioChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_ParentModel.ActiveScenarioChanged
        Try
            ' Or evaluates all three tests. While the model is closing, is deleted or has no
            ' active scenario, the cached objects are left as they are.
            If m_ParentModel.ActiveScenario Is Nothing Or _
                    m_ParentModel.IsClosing Or m_ParentModel.IsDeleted Then
                Exit Sub
            End If

            ' Clearing the cache makes MyScenarioEntity fetch the new active scenario's entity on
            ' its next access.
            ResetScenarioEntity()

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            Try
                ' Closes the form after a failed refresh, and any error raised during that close
                ' is ignored.
                ShutdownAfterException()
            Catch
                'I suppose we are probably already doing this, so ignore errors
            End Try
        End Try
    End Sub

    Friend Sub ShutdownAfterException()

        Me.ResetScenarioEntity()
        ' Clearing the WithEvents field unhooks the model's events, so Close can run without
        ' further scenario callbacks. Close then raises FormClosed, which detaches the entity.
        m_ParentModel = Nothing

        If Not Me.IsDisposed Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Handles UserActionCompleted from both the entity and the model. It does nothing here.
    ''' </summary>
    Protected Overridable Sub ActOnGuiNeedsUpdating(ByVal sender As Object, ByVal e As EventArgs) Handles m_MyModelEntity.UserActionCompleted, m_ParentModel.UserActionCompleted

    End Sub

    Protected Overridable Sub model_EntityChanged(ByVal e As FutureEventArgs) Handles m_ParentModel.EntityChanged

    End Sub
End Class
