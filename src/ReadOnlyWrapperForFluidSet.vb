''' <summary>
''' Holds a reference to the set, not a copy, so later changes to that set show through this view.
''' </summary>
Public Class ReadOnlyWrapperForFluidSet(Of T)

  ''' <summary>
  ''' Nothing after Delete. From then on every named property and Name and Tag throw
  ''' NullReferenceException when read.
  ''' </summary>
  Private m_FluidSet As FluidSet(Of T)

  ''' <summary>
  ''' Must stay equal to FluidSet.UpperBound.
  ''' </summary>
  Public Const UpperBound = 17

  ''' <summary>
  ''' Each getter reads the wrapped set at the moment of the call by assigning to the property name,
  ''' so a value changed on the set after wrapping is returned here.
  ''' </summary>
  Public ReadOnly Property Oil() As T
    Get
      Oil = m_FluidSet.Oil
    End Get
  End Property
  Public ReadOnly Property TotalGas() As T
    Get
      TotalGas = m_FluidSet.TotalGas
    End Get
  End Property
  Public ReadOnly Property LiftGas() As T
    Get
      LiftGas = m_FluidSet.LiftGas
    End Get
  End Property
  Public ReadOnly Property ProducedGas() As T
    Get
      ProducedGas = m_FluidSet.ProducedGas
    End Get
  End Property
  Public ReadOnly Property Water() As T
    Get
      Water = m_FluidSet.Water
    End Get
  End Property
  Public ReadOnly Property InjectionGas() As T
    Get
      InjectionGas = m_FluidSet.InjectionGas
    End Get
  End Property
  Public ReadOnly Property InjectionWater() As T
    Get
      InjectionWater = m_FluidSet.InjectionWater
    End Get
  End Property
  Public ReadOnly Property Condensate() As T
    Get
      Condensate = m_FluidSet.Condensate
    End Get
  End Property
  Public ReadOnly Property SolutionGas() As T
    Get
      SolutionGas = m_FluidSet.SolutionGas
    End Get
  End Property
  Public ReadOnly Property UserDefinedFluid() As T
    Get
      UserDefinedFluid = m_FluidSet.UserDefinedFluid
    End Get
  End Property
  Public ReadOnly Property Liquid() As T
    Get
      Liquid = m_FluidSet.Liquid
    End Get
  End Property
  Public ReadOnly Property PowerSupplied() As T
    Get
      PowerSupplied = m_FluidSet.PowerSupplied
    End Get
  End Property
  Public ReadOnly Property PowerUsed() As T
    Get
      PowerUsed = m_FluidSet.PowerUsed
    End Get
  End Property
  Public ReadOnly Property PowerGenerated() As T
    Get
      PowerGenerated = m_FluidSet.PowerGenerated
    End Get
  End Property
  Public ReadOnly Property GHG() As T
    Get
      GHG = m_FluidSet.GHG
    End Get
  End Property
  Public ReadOnly Property LiftGasUsed() As T
    Get
      LiftGasUsed = m_FluidSet.LiftGasUsed
    End Get
  End Property
  Public ReadOnly Property Voidage() As T
    Get
      Voidage = m_FluidSet.Voidage
    End Get
  End Property
  Public ReadOnly Property Replacement() As T
    Get
      Replacement = m_FluidSet.Replacement
    End Get
  End Property

  ''' <summary>
  ''' Name and Tag are also read live, so renaming the wrapped set shows here at once.
  ''' </summary>
  Public ReadOnly Property Name() As String
    Get
      Return m_FluidSet.Name
    End Get
  End Property
  Public ReadOnly Property Tag() As Object
    Get
      Return m_FluidSet.Tag
    End Get
  End Property

  ''' <summary>
  ''' Nothing is not checked here. The first property read then throws.
  ''' </summary>
  Public Sub New(ByVal ForFluidSet As FluidSet(Of T))
    ' This only calls the Object constructor; the wrapper has no state except the reference stored
    ' next.
    MyBase.New()
    m_FluidSet = ForFluidSet
  End Sub

  ''' <summary>
  ''' Only drops the reference. The wrapped set and its values are left as they are.
  ''' </summary>
  Public Sub Delete()
    ' Other code holding the same set keeps using it normally. Only this wrapper loses access, and
    ' its reads then throw, except Item with an unmatched index.
    m_FluidSet = Nothing
  End Sub

  Friend Shared ReadOnly Property FluidName(ByVal Index As Integer) As String
    Get
      ' The lookup always goes through FluidSet(Of Object), whatever T is, so it needs no instance
      ' and no wrapped set.
      FluidName = FluidSet(Of Object).FluidName(Index)
    End Get
  End Property

  ''' <summary>
  ''' Unlike FluidSet.Item, an index outside 0..17 does not throw. It returns the default of T,
  ''' which is 0 for Double.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal Index As Integer) As T
    Get
      ' A matching index reads the named property, so after Delete it throws. When no case
      ' matches, Item is never assigned and the getter returns the default of T without touching
      ' m_FluidSet. For example, Item(18) gives 0 for Double and Nothing for a reference type.
      Select Case Index
        Case FluidSet(Of T).OIL_INDEX
          Item = Oil
        Case FluidSet(Of T).TOTALGAS_INDEX
          Item = TotalGas
        Case FluidSet(Of T).LIFTGAS_INDEX
          Item = LiftGas
        Case FluidSet(Of T).PRODUCEDGAS_INDEX
          Item = ProducedGas
        Case FluidSet(Of T).WATER_INDEX
          Item = Water
        Case FluidSet(Of T).INJECTIONGAS_INDEX
          Item = InjectionGas
        Case FluidSet(Of T).INJECTIONWATER_INDEX
          Item = InjectionWater
        Case FluidSet(Of T).CONDENSATE_INDEX
          Item = Condensate
        Case FluidSet(Of T).SOLUTIONGAS_INDEX
          Item = SolutionGas
        Case FluidSet(Of T).USERDEFINEDFLUID_INDEX
          Item = UserDefinedFluid
        Case FluidSet(Of T).LIQUID_INDEX
          Item = Liquid
        Case FluidSet(Of T).POWERSUPPLIED_INDEX
          Item = PowerSupplied
        Case FluidSet(Of T).POWERUSED_INDEX
          Item = PowerUsed
        Case FluidSet(Of T).POWERGENERATED_INDEX
          Item = PowerGenerated
        Case FluidSet(Of T).GHG_INDEX
          Item = GHG
        Case FluidSet(Of T).LIFTGASUSED_INDEX
          Item = LiftGasUsed
        Case FluidSet(Of T).VOIDAGE_INDEX
          Item = Voidage
        Case FluidSet(Of T).REPLACEMENT_INDEX
          Item = Replacement
      End Select
    End Get
  End Property


End Class
