Option Explicit On
Option Strict On

Imports SpreadsheetGear

Partial Module Module1
#Region " Excel to FUTURE interaction"
    ''' <summary>
    ''' Cumulatives use indexes 0 to 5 and daily rates use 6 to 11, with the six streams in the same
    ''' order in each block.
    ''' </summary>
    Public Const OIL_CUM As Integer = 0
    ''' <summary>
    ''' The six cumulative indexes run 0 to 5 without gaps, so a loop from OIL_CUM to
    ''' INJECTIONWATER_CUM visits each cumulative stream once.
    ''' </summary>
    Public Const GAS_CUM As Integer = 1
    Public Const WATER_CUM As Integer = 2
    Public Const LIFTGAS_CUM As Integer = 3
    Public Const INJECTIONGAS_CUM As Integer = 4
    Public Const INJECTIONWATER_CUM As Integer = 5
    ''' <summary>
    ''' A stream's rate index is its cumulative index plus six; for example, WATER_CUM 2 plus 6
    ''' gives WATER_RPD 8.
    ''' </summary>
    Public Const OIL_RPD As Integer = 6
    Public Const GAS_RPD As Integer = 7
    Public Const WATER_RPD As Integer = 8
    Public Const LIFTGAS_RPD As Integer = 9
    Public Const INJECTIONGAS_RPD As Integer = 10
    Public Const INJECTIONWATER_RPD As Integer = 11
    '
    Public Const OIL_CUM_MET As Integer = 0
    ''' <summary>
    ''' Each _MET constant has the same value as its counterpart above, so OIL_CUM_MET and OIL_CUM
    ''' both select slot 0.
    ''' </summary>
    Public Const GAS_CUM_MET As Integer = 1
    Public Const WATER_CUM_MET As Integer = 2
    Public Const LIFTGAS_CUM_MET As Integer = 3
    Public Const INJECTIONGAS_CUM_MET As Integer = 4
    Public Const INJECTIONWATER_CUM_MET As Integer = 5
    Public Const OIL_RPD_MET As Integer = 6
    Public Const GAS_RPD_MET As Integer = 7
    Public Const WATER_RPD_MET As Integer = 8
    Public Const LIFTGAS_RPD_MET As Integer = 9
    Public Const INJECTIONGAS_RPD_MET As Integer = 10
    ''' <summary>
    ''' The highest index is 11, so an array holding every stream needs bounds 0 to 11.
    ''' </summary>
    Public Const INJECTIONWATER_RPD_MET As Integer = 11

#End Region 'Excel to FUTURE interaction

End Module
