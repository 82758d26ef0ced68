''' <summary>
''' Holds two numeric code enumerations for forecast runs: run parameters, where codes below 1000
''' are cumulatives and codes from 1000 are rates, and profile variables.
''' </summary>
Module FUTURE_Enums

    Enum RunParameters
        Date_Specified = 0

        Oil_Cumulative = 1
        Total_Gas_Cumulative = 2
        Water_Cumulative = 3
        Lift_Gas_Cumulative = 4
        Injection_Gas_Cumulative = 5
        Injection_Water_Cumulative = 6
        Reservoir_Or_InPressure = 7
        Out_Pressure = 8
        Operating_Days = 9
        Active_Wells = 10
        Production_Gas_Cumulative = 11

        Date_Interval = 1000

        ''' <summary>
        ''' Each rate code is its cumulative code plus 1000, for example Oil_Cumulative 1 and
        ''' Oil_Rate 1001.
        ''' </summary>
        Oil_Rate = 1001
        Total_Gas_Rate = 1002
        Water_Rate = 1003
        Lift_Gas_Rate = 1004
        Injection_Gas_Rate = 1005
        Injection_Water_Rate = 1006
        Production_Gas_Rate = 1011

        Unknown = -9999
    End Enum

    Enum ProfileVariables
        ''' <summary>
        ''' Values 0 to 11 match the RunParameters codes below 1000 member for member. Values 12 to
        ''' 15 have no counterpart there.
        ''' </summary>
        OADate = 0
        Oil = 1
        Gas = 2
        Water = 3
        LiftGas = 4
        InjectionGas = 5
        InjectionWater = 6
        Reservoir_Or_InPressure = 7
        OutPressure = 8
        OperatingDays = 9
        ActiveWells = 10
        ProductionGas = 11
        CumDaysWithNonZeroReferenceRate = 12
        Liquid = 13
        Condensate = 14
        SolutionGas = 15
    End Enum

End Module
