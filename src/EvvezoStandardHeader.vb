''' <summary>
''' The standard column names of production, injection and pressure data (the CumulativesandPressures table).
''' </summary>
Public NotInheritable Class EvvezoStandardHeader
    ''' <summary>
    ''' Each value is spelled the same as its constant, so code that names a column through these
    ''' constants or by the plain string uses the same column name.
    ''' </summary>
    Public Const Name As String = "Name"
    Public Const DatePoint As String = "DatePoint"
    Public Const Oil As String = "Oil"
    Public Const Gas As String = "Gas"
    Public Const Water As String = "Water"
    Public Const InjectionGas As String = "InjectionGas"
    Public Const InjectionWater As String = "InjectionWater"
    Public Const LiftGas As String = "LiftGas"
    Public Const OperatingDays As String = "OperatingDays"
    Public Const OilPerCalendarDay As String = "OilPerCalendarDay"
    Public Const GasPerCalendarDay As String = "GasPerCalendarDay"
    Public Const WaterPerCalendarDay As String = "WaterPerCalendarDay"
    Public Const LiftGasPerCalendarDay As String = "LiftGasPerCalendarDay"
    Public Const ReservoirOrInPressure As String = "ReservoirOrInPressure"
    Public Const OutPressure As String = "OutPressure"
    ''' <summary>
    ''' Renaming one of these values renames the column everywhere the constant is used.
    ''' </summary>
    Public Const Choke_64thInch As String = "Choke_64thInch"
End Class
