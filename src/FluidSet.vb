''' <summary>
''' Stores one value of type T for each of eighteen fluid and energy streams in a fixed array. Each
''' slot can be reached by index through the default Item property or through the named properties
''' that wrap it. The INDEX constants number the slots, and FluidName and IsIndexOfSupplyFluid
''' classify an index without an instance. Delete erases the array, and any later read or write
''' fails.
''' </summary>
Public Class FluidSet(Of T)
  ''' <summary>
  ''' This is the highest index, not a count: the array has UpperBound + 1 = 18 slots, numbered 0 to
  ''' 17.
  ''' </summary>
  Public Const UpperBound = 17

  Private ItemArray(UpperBound) As T

  ''' <summary>
  ''' Returns a weighted mean with weight 1 for oil, BoePerKscfProdGas for produced gas and 0.05 for
  ''' each injection stream. For example, oil 100, produced gas 50, BoePerKscfProdGas 0.2 and no
  ''' injection give (100 + 10) / 1.3 ≈ 84.6.
  ''' </summary>
  Public Shared Function ReferenceFluidQuantityFromOilGasAndInjectionQuantities(ByVal OilQuantity As Double, ByVal ProdGasQuantity As Double, ByVal InjGasQuantity As Double, ByVal InjWaterQuantity As Double, ByVal BoePerKscfProdGas As Double) As Double
    Dim GasInjRatio As Double = 0.05
    Dim WatInjRatio As Double = 0.05
    Return 1 / (1 + BoePerKscfProdGas + GasInjRatio + WatInjRatio) * (OilQuantity + BoePerKscfProdGas * ProdGasQuantity + GasInjRatio * InjGasQuantity + WatInjRatio * InjWaterQuantity)
  End Function

  ''' <summary>
  ''' The index must lie from 0 to UpperBound, and any other value throws IndexOutOfRangeException.
  ''' The property is overridable, so the named properties also go through a derived class's
  ''' version.
  ''' </summary>
  Default Friend Overridable Property Item(ByVal Index As Integer) As T
    Get
      Item = ItemArray(Index)
    End Get
    Set(ByVal value As T)
      ItemArray(Index) = value
    End Set
  End Property
  ''' <summary>
  ''' The literals in Oil through UserDefinedFluid and in Replacement equal the matching INDEX
  ''' constants, so renumbering a slot means changing both.
  ''' </summary>
  Public Property Oil() As T
    Get
      Return Item(0)
    End Get
    Set(ByVal value As T)
      Item(0) = value
    End Set
  End Property
  Public Property TotalGas() As T
    Get
      Return Item(1)
    End Get
    Set(ByVal value As T)
      Item(1) = value
    End Set
  End Property
  Public Property LiftGas() As T
    Get
      Return Item(2)
    End Get
    Set(ByVal value As T)
      Item(2) = value
    End Set
  End Property
  Public Property ProducedGas() As T
    Get
      Return Item(3)
    End Get
    Set(ByVal value As T)
      Item(3) = value
    End Set
  End Property
  Public Property Water() As T
    Get
      Return Item(4)
    End Get
    Set(ByVal value As T)
      Item(4) = value
    End Set
  End Property
  Public Property InjectionGas() As T
    Get
      Return Item(5)
    End Get
    Set(ByVal value As T)
      Item(5) = value
    End Set
  End Property
  Public Property InjectionWater() As T
    Get
      Return Item(6)
    End Get
    Set(ByVal value As T)
      Item(6) = value
    End Set
  End Property
  Public Property Condensate() As T
    Get
      Return Item(7)
    End Get
    Set(ByVal value As T)
      Item(7) = value
    End Set
  End Property
  Public Property SolutionGas() As T
    Get
      Return Item(8)
    End Get
    Set(ByVal value As T)
      Item(8) = value
    End Set
  End Property
  Public Property UserDefinedFluid() As T
    Get
      Return Item(9)
    End Get
    Set(ByVal value As T)
      Item(9) = value
    End Set
  End Property
  Public Property Liquid() As T
    Get
      Return Item(LIQUID_INDEX)
    End Get
    Set(ByVal value As T)
      Item(LIQUID_INDEX) = value
    End Set
  End Property
  Public Property PowerSupplied() As T
    Get
      Return Item(POWERSUPPLIED_INDEX)
    End Get
    Set(ByVal value As T)
      Item(POWERSUPPLIED_INDEX) = value
    End Set
  End Property
  Public Property PowerUsed() As T
    Get
      Return Item(POWERUSED_INDEX)
    End Get
    Set(ByVal value As T)
      Item(POWERUSED_INDEX) = value
    End Set
  End Property
  Public Property PowerGenerated() As T
    Get
      Return Item(POWERGENERATED_INDEX)
    End Get
    Set(ByVal value As T)
      Item(POWERGENERATED_INDEX) = value
    End Set
  End Property
  Public Property GHG() As T
    Get
      Return Item(GHG_INDEX)
    End Get
    Set(ByVal value As T)
      Item(GHG_INDEX) = value
    End Set
  End Property
  Public Property LiftGasUsed() As T
    Get
      Return Item(LIFTGASUSED_INDEX)
    End Get
    Set(ByVal value As T)
      Item(LIFTGASUSED_INDEX) = value
    End Set
  End Property
  Public Property Voidage() As T
    Get
      Return Item(VOIDAGE_INDEX)
    End Get
    Set(ByVal value As T)
      Item(VOIDAGE_INDEX) = value
    End Set
  End Property
  Public Property Replacement() As T
    Get
      Return Item(17)
    End Get
    Set(ByVal value As T)
      Item(17) = value
    End Set
  End Property

  ''' <summary>
  ''' True only for lift gas, injection gas, injection water and power supplied; every other index
  ''' gives False.
  ''' </summary>
  Public Shared ReadOnly Property IsIndexOfSupplyFluid(ByVal Index As Integer) As Boolean
    Get
      Return (Index = LIFTGAS_INDEX Or Index = INJECTIONGAS_INDEX Or Index = INJECTIONWATER_INDEX Or Index = POWERSUPPLIED_INDEX)
    End Get
  End Property

  ''' <summary>
  ''' Liquid, the power entries, GHG, lift gas used, voidage and replacement take slots 10 to 17,
  ''' after the ten primary fluids.
  ''' </summary>
  Public Const OIL_INDEX = 0
  Public Const TOTALGAS_INDEX = 1
  Public Const LIFTGAS_INDEX = 2
  Public Const PRODUCEDGAS_INDEX = 3
  Public Const WATER_INDEX = 4
  Public Const INJECTIONGAS_INDEX = 5
  Public Const INJECTIONWATER_INDEX = 6
  Public Const CONDENSATE_INDEX = 7
  Public Const SOLUTIONGAS_INDEX = 8
  Public Const USERDEFINEDFLUID_INDEX = 9
  Public Const LIQUID_INDEX As Integer = 10
  Public Const POWERSUPPLIED_INDEX As Integer = 11
  Public Const POWERUSED_INDEX As Integer = 12
  Public Const POWERGENERATED_INDEX As Integer = 13
  Public Const GHG_INDEX As Integer = 14
  Public Const LIFTGASUSED_INDEX As Integer = 15
  Public Const VOIDAGE_INDEX As Integer = 16
  Public Const REPLACEMENT_INDEX As Integer = 17

  ''' <summary>
  ''' Each slot keeps the default of T, such as 0 for Double or Nothing for a class.
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' For a reference type, every slot then refers to the one shared object.
  ''' </summary>
  Public Sub New(ByVal ValueForAll As T)
    For I As Integer = 0 To UpperBound
      Item(I) = ValueForAll
    Next I
  End Sub


  Public Name As String
  Public Tag As Object

  ''' <summary>
  ''' Being shared, this is read through a closed type such as FluidSet(Of Object). An index outside
  ''' 0 to 17 matches no case and returns Nothing.
  ''' </summary>
  Friend Shared ReadOnly Property FluidName(ByVal Index As Integer) As String
    Get

      Select Case Index
        Case FluidSet(Of Object).OIL_INDEX
          FluidName = "Oil"
        Case FluidSet(Of Object).TOTALGAS_INDEX
          FluidName = "TotalGas"
        Case FluidSet(Of Object).LIFTGAS_INDEX
          FluidName = "LiftGas"
        Case FluidSet(Of Object).PRODUCEDGAS_INDEX
          FluidName = "ProducedGas"
        Case FluidSet(Of Object).WATER_INDEX
          FluidName = "Water"
        Case FluidSet(Of Object).INJECTIONGAS_INDEX
          FluidName = "InjectionGas"
        Case FluidSet(Of Object).INJECTIONWATER_INDEX
          FluidName = "InjectionWater"
        Case FluidSet(Of Object).CONDENSATE_INDEX
          FluidName = "Condensate"
        Case FluidSet(Of Object).SOLUTIONGAS_INDEX
          FluidName = "SolutionGas"
        Case FluidSet(Of Object).USERDEFINEDFLUID_INDEX
          FluidName = "UserDefinedFluid"
        Case FluidSet(Of Object).LIQUID_INDEX
          FluidName = "Liquid"
        Case FluidSet(Of Object).POWERSUPPLIED_INDEX
          FluidName = "PowerSupplied"
        Case FluidSet(Of Object).POWERUSED_INDEX
          FluidName = "PowerUsed"
        Case FluidSet(Of Object).POWERGENERATED_INDEX
          FluidName = "PowerGenerated"
        Case FluidSet(Of Object).GHG_INDEX
          FluidName = "GHG"
        Case FluidSet(Of Object).LIFTGASUSED_INDEX
          FluidName = "LiftGasUsed"
        Case FluidSet(Of Object).VOIDAGE_INDEX
          FluidName = "Voidage"
        Case FluidSet(Of Object).REPLACEMENT_INDEX
          FluidName = "Replacement"

      End Select
    End Get
  End Property

  ''' <summary>
  ''' Erase sets the array to Nothing rather than clearing it, and Name and Tag are left unchanged.
  ''' </summary>
  Public Overridable Sub Delete()
    Erase ItemArray
  End Sub

End Class
