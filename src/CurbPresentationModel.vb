''' <summary>
''' Presents a curb and its settings in one scenario for the table edit form.
''' </summary>
Public Class CurbPresentationModel
    Inherits ModificationPresentationModel

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The cast assumes this presentation model was bound to a Curb; any other entity type in
    ''' ModelEntity makes every property below fail.
    ''' </summary>
    Private ReadOnly Property MyCurb() As Curb
        Get
            Return CType(ModelEntity, Curb)
        End Get
    End Property

    Private ReadOnly Property MyCurbProperties() As CurbProperties
        Get
            Return CType(ScenarioEntity, CurbProperties)
        End Get
    End Property

    ''' <summary>
    ''' Unlike the two settings below, this one is read from and written to the curb entity itself
    ''' rather than to the scenario's CurbProperties.
    ''' </summary>
    Public Property InStochasticDurations As Boolean
        Get
            Return MyCurb.InStochasticDurations
        End Get
        Set(ByVal value As Boolean)
            MyCurb.InStochasticDurations = value
        End Set
    End Property

    ''' <summary>
    ''' Shown as text in GUI units and stored in field units, converted both ways as the ftOther
    ''' quantity.
    ''' </summary>
    Public Property LossOfUptime As String
        Get
            Return ConvertFromFieldToGuiUnitsString(MyCurbProperties.LossOfUptime, PhysicalQuantityList.ftOther)
        End Get
        Set(ByVal value As String)
            MyCurbProperties.LossOfUptime = ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftOther)
        End Set
    End Property

    Public Property UseRamping As Boolean
        Get
            Return MyCurbProperties.UseRamping
        End Get
        Set(ByVal value As Boolean)
            MyCurbProperties.UseRamping = value
        End Set
    End Property

End Class
