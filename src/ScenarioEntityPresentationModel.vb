''' <summary>
''' Base for presentation models that each wrap one EntityInScenario, set through Initialize either
''' by the parameterised constructor or by a caller after the parameterless one. Name, remarks, ID
''' and approval status are read from and written to the model-level entity reached through
''' ScenarioEntity.ModelEntity. Unit conversions pass through to the parent Model. Derived classes
''' call isValid for the checks owned by this base class.
''' </summary>
Public MustInherit Class ScenarioEntityPresentationModel

    Private m_EntityInScenario As EntityInScenario

    Public Sub New()
        ' Empty on purpose
    End Sub

    ''' <summary>
    ''' Until this runs, m_EntityInScenario is Nothing, so ParentModel and every property that goes
    ''' through ModelEntity would throw a NullReferenceException.
    ''' </summary>
    Public Overridable Sub Initialize(ByVal baseEntityInScenario As EntityInScenario)
        m_EntityInScenario = baseEntityInScenario
    End Sub

    ''' <summary>
    ''' Because Initialize is Overridable, a derived override runs here, before the derived
    ''' constructor's own body has run.
    ''' </summary>
    Public Sub New(ByVal baseEntityInScenario As EntityInScenario)
        Me.New()
        Initialize(baseEntityInScenario)
    End Sub

    Friend Function ConvertFromFieldToGuiUnitsString(ByVal Value As Double, ByVal PhyQuantity As PhysicalQuantityList, Optional ByVal MetricMultiplier As Double = 1.0, Optional ByVal FieldMultiplier As Double = 1.0) As String
        Return ParentModel.ConvertFromFieldToGuiUnitsString(Value, PhyQuantity, MetricMultiplier, FieldMultiplier)
    End Function

    ''' <summary>
    ''' The multipliers are passed ByRef, so any value the Model's conversion assigns to them comes
    ''' back to the caller.
    ''' </summary>
    Friend Function ConvertFromGuiStringToFieldUnits(ByVal Value As String, ByVal PhyQuantity As PhysicalQuantityList, Optional ByRef MetricMultiplier As Double = 1, Optional ByRef FieldMultiplier As Double = 1) As Double
        Return ParentModel.ConvertFromGuiStringToFieldUnits(Value, PhyQuantity, MetricMultiplier, FieldMultiplier)
    End Function

    Public ReadOnly Property ScenarioEntity() As EntityInScenario
        Get
            Return m_EntityInScenario
        End Get
    End Property

    Public ReadOnly Property ModelEntity() As EntityInModel
        Get
            Return ScenarioEntity.ModelEntity
        End Get
    End Property

    Public ReadOnly Property ParentModel() As Model
        Get
            Return m_EntityInScenario.ParentModel
        End Get
    End Property

    Public Property Name() As String
        Get
            Return ModelEntity.Name
        End Get
        Set(ByVal value As String)
            ModelEntity.Name = value
        End Set
    End Property

    Public ReadOnly Property ScenarioName() As String
        Get
            Return ScenarioEntity.ParentScenario.ScenarioName
        End Get
    End Property

    Public Property Remarks() As String
        Get
            Return ModelEntity.Remarks.ToString
        End Get
        Set(ByVal value As String)
            ' The setter replaces the entity's StringBuilder with a new one rather than editing
            ' the existing one.
            ModelEntity.Remarks = New System.Text.StringBuilder(value)
        End Set
    End Property
    Public Property RemarksAsSingleString() As String
        Get
            Return ModelEntity.RemarksAsSingleLineString
        End Get
        Set(ByVal value As String)
            ModelEntity.SetRemarksFromSingleLineString(value)
        End Set
    End Property
    Public ReadOnly Property ID() As String
        Get
            Return ModelEntity.Id
        End Get
    End Property
    Public ReadOnly Property ApprovalStatus As EntityInModel.ApprovalStates
        Get
            Return ModelEntity.ApprovalStatus
        End Get
    End Property

    Public ReadOnly Property IsAtWorkingLevel() As Boolean
        Get
            Return ModelEntity.ApprovalStatus = EntityInModel.ApprovalStates.Working
        End Get
    End Property

    Public Property ApprovalStatusString() As String
        Get
            Return ModelEntity.ApprovalStatus.ToString
        End Get
        Set(ByVal value As String)
            Dim ApprovalStatusValue As EntityInModel.ApprovalStates

            ' The parse ignores case, so "working" yields Working. Numeric text is accepted as
            ' well. Text that does not parse is ignored, and the approval status stays as it was.
            If System.Enum.TryParse(value, True, ApprovalStatusValue) Then
                ModelEntity.SetApprovalStatusWithChecks(ApprovalStatusValue)
            End If
        End Set
    End Property

    Protected Function isValid(ByVal propertyName As String, ByVal valueToValidate As [Object], ByRef validationMessage As String) As Boolean
        ' This function is invoked from the derived class.
        ' Do not implement any functionality in here.  Only validation checks that are for the base class go here.
        validationMessage = String.Empty

        Select Case propertyName
            Case "Name"
                Try
                    ' NameCheck reports a bad name by throwing InvalidEntityNameException, and
                    ' that exception's message becomes the validation message.
                    ParentModel.NameCheck(CStr(valueToValidate), ModelEntity, False)
                Catch ex As InvalidEntityNameException
                    validationMessage = ex.Message
                End Try
            Case Else
                ' Any property other than Name is reported as invalid at this level.
                validationMessage = "Unrecognized property '" + propertyName + "'."
        End Select
        ' The result is True exactly when no non-blank message was set.
        Return (If(String.IsNullOrWhiteSpace(validationMessage), True, False))
    End Function

End Class
