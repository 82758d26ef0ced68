''' <summary>
''' FluidSet of Double with element-wise arithmetic over all 18 slots.
''' </summary>
Public Class DoubleFluidSet
  Inherits FluidSet(Of Double)

  ''' <summary>
  ''' Applied on every write through Item. It is False while the base constructor runs, so
  ''' New(Double.NaN) keeps NaN in every slot.
  ''' </summary>
  Public IsZeroWhenSetToNaN As Boolean = False

  ''' <summary>
  ''' Reads go straight to the base slot; only the setter adds behaviour, so a NaN already stored
  ''' before the flag was turned on is still returned as NaN.
  ''' </summary>
  Friend Overrides Property Item(ByVal Index As Integer) As Double
    Get
      Return MyBase.Item(Index)
    End Get
    Set(ByVal value As Double)
      ' Only NaN is replaced. Infinities are stored as given.
      If IsZeroWhenSetToNaN AndAlso Double.IsNaN(value) Then
        ' The ByVal parameter is overwritten, so the base setter receives 0 instead. For example,
        ' with the flag True, writing NaN to any index stores 0, while writing
        ' Double.NegativeInfinity stores negative infinity.
        value = 0
      End If
      MyBase.Item(Index) = value
    End Set
  End Property

  ''' <summary>
  ''' Each operator builds a fresh set with the default constructor. Name, Tag and
  ''' IsZeroWhenSetToNaN are not carried over, so NaN results stay NaN. A Nothing operand throws
  ''' NullReferenceException.
  ''' </summary>
  Public Shared Operator +(ByVal DFS1 As DoubleFluidSet, ByVal DFS2 As DoubleFluidSet) As DoubleFluidSet
    ' Each of the 18 named slots is summed on its own, for example Oil 10 + 5 gives 15. A slot
    ' added to FluidSet but not listed here would keep whatever the default constructor leaves in
    ' it.
    Return New DoubleFluidSet With {
        .Oil = DFS1.Oil + DFS2.Oil,
        .TotalGas = DFS1.TotalGas + DFS2.TotalGas,
        .LiftGas = DFS1.LiftGas + DFS2.LiftGas,
        .ProducedGas = DFS1.ProducedGas + DFS2.ProducedGas,
        .Water = DFS1.Water + DFS2.Water,
        .InjectionGas = DFS1.InjectionGas + DFS2.InjectionGas,
        .InjectionWater = DFS1.InjectionWater + DFS2.InjectionWater,
        .Condensate = DFS1.Condensate + DFS2.Condensate,
        .SolutionGas = DFS1.SolutionGas + DFS2.SolutionGas,
        .UserDefinedFluid = DFS1.UserDefinedFluid + DFS2.UserDefinedFluid,
        .Liquid = DFS1.Liquid + DFS2.Liquid,
        .PowerSupplied = DFS1.PowerSupplied + DFS2.PowerSupplied,
        .PowerUsed = DFS1.PowerUsed + DFS2.PowerUsed,
        .PowerGenerated = DFS1.PowerGenerated + DFS2.PowerGenerated,
        .GHG = DFS1.GHG + DFS2.GHG,
        .LiftGasUsed = DFS1.LiftGasUsed + DFS2.LiftGasUsed,
        .Voidage = DFS1.Voidage + DFS2.Voidage,
        .Replacement = DFS1.Replacement + DFS2.Replacement
        }
  End Operator

  ''' <summary>
  ''' The order is DFS1 minus DFS2, and negative results are kept: Water 3 − 5 gives −2 with no
  ''' clamping to zero.
  ''' </summary>
  Public Shared Operator -(ByVal DFS1 As DoubleFluidSet, ByVal DFS2 As DoubleFluidSet) As DoubleFluidSet
    Return New DoubleFluidSet With {
        .Oil = DFS1.Oil - DFS2.Oil,
        .TotalGas = DFS1.TotalGas - DFS2.TotalGas,
        .LiftGas = DFS1.LiftGas - DFS2.LiftGas,
        .ProducedGas = DFS1.ProducedGas - DFS2.ProducedGas,
        .Water = DFS1.Water - DFS2.Water,
        .InjectionGas = DFS1.InjectionGas - DFS2.InjectionGas,
        .InjectionWater = DFS1.InjectionWater - DFS2.InjectionWater,
        .Condensate = DFS1.Condensate - DFS2.Condensate,
        .SolutionGas = DFS1.SolutionGas - DFS2.SolutionGas,
        .UserDefinedFluid = DFS1.UserDefinedFluid - DFS2.UserDefinedFluid,
        .Liquid = DFS1.Liquid - DFS2.Liquid,
        .PowerSupplied = DFS1.PowerSupplied - DFS2.PowerSupplied,
        .PowerUsed = DFS1.PowerUsed - DFS2.PowerUsed,
        .PowerGenerated = DFS1.PowerGenerated - DFS2.PowerGenerated,
        .GHG = DFS1.GHG - DFS2.GHG,
        .LiftGasUsed = DFS1.LiftGasUsed - DFS2.LiftGasUsed,
        .Voidage = DFS1.Voidage - DFS2.Voidage,
        .Replacement = DFS1.Replacement - DFS2.Replacement
        }
  End Operator

  ''' <summary>
  ''' Only set * Double is declared here, so the scalar must be on the right; Double * set finds no
  ''' matching operator in this class. For example, Oil 100 with Multiplier 0.5 gives 50, and an
  ''' infinite slot times 0 gives NaN.
  ''' </summary>
  Public Shared Operator *(ByVal DFS1 As DoubleFluidSet, ByVal Multiplier As Double) As DoubleFluidSet
    Return New DoubleFluidSet() With {
        .Oil = DFS1.Oil * Multiplier,
        .TotalGas = DFS1.TotalGas * Multiplier,
        .LiftGas = DFS1.LiftGas * Multiplier,
        .ProducedGas = DFS1.ProducedGas * Multiplier,
        .Water = DFS1.Water * Multiplier,
        .InjectionGas = DFS1.InjectionGas * Multiplier,
        .InjectionWater = DFS1.InjectionWater * Multiplier,
        .Condensate = DFS1.Condensate * Multiplier,
        .SolutionGas = DFS1.SolutionGas * Multiplier,
        .UserDefinedFluid = DFS1.UserDefinedFluid * Multiplier,
        .Liquid = DFS1.Liquid * Multiplier,
        .PowerSupplied = DFS1.PowerSupplied * Multiplier,
        .PowerUsed = DFS1.PowerUsed * Multiplier,
        .PowerGenerated = DFS1.PowerGenerated * Multiplier,
        .GHG = DFS1.GHG * Multiplier,
        .LiftGasUsed = DFS1.LiftGasUsed * Multiplier,
        .Voidage = DFS1.Voidage * Multiplier,
        .Replacement = DFS1.Replacement * Multiplier
        }
  End Operator

  ''' <summary>
  ''' Double division does not throw. A zero divisor gives infinities, or NaN where the slot is 0.
  ''' </summary>
  Public Shared Operator /(ByVal DFS1 As DoubleFluidSet, ByVal Divisor As Double) As DoubleFluidSet
    ' For example, Divisor 4 turns Oil 10 into 2.5. With Divisor 0, Oil 6 becomes positive
    ' infinity, −3 becomes negative infinity and 0 becomes NaN.
    Return New DoubleFluidSet() With {
        .Oil = DFS1.Oil / Divisor,
        .TotalGas = DFS1.TotalGas / Divisor,
        .LiftGas = DFS1.LiftGas / Divisor,
        .ProducedGas = DFS1.ProducedGas / Divisor,
        .Water = DFS1.Water / Divisor,
        .InjectionGas = DFS1.InjectionGas / Divisor,
        .InjectionWater = DFS1.InjectionWater / Divisor,
        .Condensate = DFS1.Condensate / Divisor,
        .SolutionGas = DFS1.SolutionGas / Divisor,
        .UserDefinedFluid = DFS1.UserDefinedFluid / Divisor,
        .Liquid = DFS1.Liquid / Divisor,
        .PowerSupplied = DFS1.PowerSupplied / Divisor,
        .PowerUsed = DFS1.PowerUsed / Divisor,
        .PowerGenerated = DFS1.PowerGenerated / Divisor,
        .GHG = DFS1.GHG / Divisor,
        .LiftGasUsed = DFS1.LiftGasUsed / Divisor,
        .Voidage = DFS1.Voidage / Divisor,
        .Replacement = DFS1.Replacement / Divisor
        }
  End Operator

  ''' <summary>
  ''' Slot-by-slot product, not a sum of products. For example, prices per fluid times volumes per
  ''' fluid.
  ''' </summary>
  Public Shared Operator *(ByVal DFS1 As DoubleFluidSet, ByVal DFS2 As DoubleFluidSet) As DoubleFluidSet
    ' For example, Oil 2 and Oil 3 give Oil 6, and GHG 0 times GHG infinity gives NaN, which is
    ' kept in the new set.
    Return New DoubleFluidSet() With {
        .Oil = DFS1.Oil * DFS2.Oil,
        .TotalGas = DFS1.TotalGas * DFS2.TotalGas,
        .LiftGas = DFS1.LiftGas * DFS2.LiftGas,
        .ProducedGas = DFS1.ProducedGas * DFS2.ProducedGas,
        .Water = DFS1.Water * DFS2.Water,
        .InjectionGas = DFS1.InjectionGas * DFS2.InjectionGas,
        .InjectionWater = DFS1.InjectionWater * DFS2.InjectionWater,
        .Condensate = DFS1.Condensate * DFS2.Condensate,
        .SolutionGas = DFS1.SolutionGas * DFS2.SolutionGas,
        .UserDefinedFluid = DFS1.UserDefinedFluid * DFS2.UserDefinedFluid,
        .Liquid = DFS1.Liquid * DFS2.Liquid,
        .PowerSupplied = DFS1.PowerSupplied * DFS2.PowerSupplied,
        .PowerUsed = DFS1.PowerUsed * DFS2.PowerUsed,
        .PowerGenerated = DFS1.PowerGenerated * DFS2.PowerGenerated,
        .GHG = DFS1.GHG * DFS2.GHG,
        .LiftGasUsed = DFS1.LiftGasUsed * DFS2.LiftGasUsed,
        .Voidage = DFS1.Voidage * DFS2.Voidage,
        .Replacement = DFS1.Replacement * DFS2.Replacement
        }
  End Operator

  ''' <summary>
  ''' By default each kscf of produced gas counts as 0.1 of an oil unit.
  ''' </summary>
  Public ReadOnly Property ReferenceFluidWeight(Optional ByVal BoePerKscfProdGas As Double = 0.1) As Double
    Get
      ' Only Oil, ProducedGas, InjectionGas, InjectionWater and the factor are passed as
      ' arguments. Water, TotalGas, Condensate and the other slots are not handed to the helper by
      ' this call.
      Return ReferenceFluidQuantityFromOilGasAndInjectionQuantities(Oil, ProducedGas, InjectionGas, InjectionWater, BoePerKscfProdGas)
    End Get
  End Property

  ''' <summary>
  ''' Only 11 slots are tested. Condensate, SolutionGas, Liquid, PowerGenerated, LiftGasUsed,
  ''' Voidage and Replacement do not affect the result.
  ''' </summary>
  Public ReadOnly Property IsAllZero(Optional ByVal Tolerance As Double = 0.000001) As Boolean
    Get
      ' Each tested slot is compared with 0 using the same Tolerance. And does not short-circuit,
      ' so all 11 comparisons run even after one fails. For example, a set with only Condensate 50
      ' and every tested slot 0 still returns True.
      If (IsWithinTolerance(Oil, 0, Tolerance) And IsWithinTolerance(TotalGas, 0, Tolerance) _
          And IsWithinTolerance(Water, 0, Tolerance) _
          And IsWithinTolerance(LiftGas, 0, Tolerance) _
          And IsWithinTolerance(InjectionGas, 0, Tolerance) And IsWithinTolerance(InjectionWater, 0, Tolerance) _
          And IsWithinTolerance(ProducedGas, 0, Tolerance) _
          And IsWithinTolerance(UserDefinedFluid, 0, Tolerance) _
          And IsWithinTolerance(PowerSupplied, 0, Tolerance) And IsWithinTolerance(PowerUsed, 0, Tolerance) And IsWithinTolerance(GHG, 0, Tolerance)) Then
        Return True
      Else
        Return False
      End If
    End Get

  End Property

  ''' <summary>
  ''' Used by every operator above, so results start with IsZeroWhenSetToNaN False and keep NaN
  ''' values.
  ''' </summary>
  Public Sub New()
  End Sub
  ''' <summary>
  ''' The flag is still False once construction ends, so later NaN writes are kept too unless
  ''' IsZeroWhenSetToNaN is set afterwards.
  ''' </summary>
  Public Sub New(ByVal ValueForAll As Double)
    MyBase.New(ValueForAll)
  End Sub
  Public Sub New(ByVal UseZeroWhenSetToNaN As Boolean)
    MyBase.New()
    ' The flag is set only after MyBase.New() returns, so it does not affect writes made during
    ' base construction, only writes made afterwards. For example, New(True) and then writing NaN
    ' to a slot stores 0.
    Me.IsZeroWhenSetToNaN = UseZeroWhenSetToNaN
  End Sub


End Class
