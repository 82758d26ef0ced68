''' <summary>
''' Gas and oil composition at each date of a production profile, one array per component in
''' CompositionSet order. The arrays follow the dates of the parent profile.
''' </summary>
Public Class DatabaseCompositionProfile

    Friend Shared ReadOnly ColumnNames() As String = {"Gas_SpecificGravity", "Gas_C1", "Gas_C2", "Gas_C3", "Gas_C4", "Gas_C5", "Gas_C6", "Gas_C7", "Gas_CO2", "Gas_N2", "Gas_H2S", "Gas_Other", "OilDensity_SG"}
    Public ReadOnly ParentDbProductionProfile As DatabaseProductionProfile
    Private ReadOnly m_CompositionArrays As New CompositionSet(Of Double())

    Public Sub New(ByVal Parent As DatabaseProductionProfile)
        ParentDbProductionProfile = Parent
    End Sub

    Public ReadOnly Property UpperBound As Integer
        Get
            Return ParentDbProductionProfile.UpperBound
        End Get
    End Property
    Public ReadOnly Property Dates As Date()
        Get
            Return ParentDbProductionProfile.Dates
        End Get
    End Property
    ''' <summary>
    ''' The component arrays, each sized to the parent's dates (new entries zero).
    ''' </summary>
    Public ReadOnly Property CompositionArrays As CompositionSet(Of Double())
        Get
            For i As Integer = 0 To CompositionSet(Of Double()).UpperBound
                Dim Values() As Double = m_CompositionArrays(i)
                If Values Is Nothing OrElse Values.Length <> UpperBound + 1 Then
                    Array.Resize(Values, UpperBound + 1)
                    m_CompositionArrays(i) = Values
                End If
            Next
            Return m_CompositionArrays
        End Get
    End Property
    Private Function AllZero(ByVal Index As Integer) As Boolean
        Return CompositionArrays(Index).All(Function(v) v = 0 OrElse Double.IsNaN(v))
    End Function
    Public ReadOnly Property NoDataFound As Boolean
        Get
            If UpperBound < 0 Then Return True
            For i As Integer = 0 To CompositionSet(Of Double()).UpperBound
                If Not AllZero(i) Then Return False
            Next
            Return True
        End Get
    End Property
    Public ReadOnly Property C6C7Empty As Boolean
        Get
            Return AllZero(6) AndAlso AllZero(7)
        End Get
    End Property
    Public ReadOnly Property GasOtherEmpty As Boolean
        Get
            Return AllZero(11)
        End Get
    End Property
    ''' <summary>
    ''' Oil density in °API from the specific gravity: 141.5 / SG - 131.5 (NaN where there is no
    ''' gravity).
    ''' </summary>
    Public Function GetArrayForOilDensity_API() As Double()
        Return CompositionArrays.Oil_SpecificGravity.Select(Function(SG) If(SG > 0, 141.5 / SG - 131.5, Double.NaN)).ToArray
    End Function
    Friend ReadOnly Property CumulativesAsXYfnsOfTime As CompositionAsXYFns
        Get
            Dim Result As New CompositionAsXYFns
            Result.Populate(Me)
            Return Result
        End Get
    End Property

End Class
