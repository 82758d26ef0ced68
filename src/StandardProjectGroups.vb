''' <summary>
''' Holds two parallel arrays: StdSetOfProjectsArray(k) names a standard classification, and
''' StdProjectsArray(k) holds the category names of that classification. Both arrays have an upper
''' bound of CONST_NumberOfPredefinedSets (2), so each has three slots, 0 to 2.
''' CreateStandardProjects fills only slots 0 and 1, with 10 and 14 category names, so slot 2 stays
''' Nothing. The arrays are empty until CreateStandardProjects is called, and each call overwrites
''' the same slots with new array instances.
''' </summary>
Friend Module StandardProjectGroups
    Public Const CONST_NumberOfPredefinedSets As Integer = 2
    Public StdSetOfProjectsArray(CONST_NumberOfPredefinedSets) As String
    Public StdProjectsArray(CONST_NumberOfPredefinedSets)() As String
    Public Sub CreateStandardProjects()
        StdSetOfProjectsArray(0) = "Society of Petroleum Engineers"
        'The names of the standard projects
        StdProjectsArray(0) = New String() {
            "Developed - Producing",
            "Developed - Non-Producing",
            "Undeveloped - Approved",
            "Undeveloped - Justified",
            "Contingent - Pending",
            "Contingent - Unclarified",
            "Contingent - Not Viable ",
            "Prospective- Prospect",
            "Prospective - Lead",
            "Prospective - Play"}

        StdSetOfProjectsArray(1) = "Norwegian Petroleum Directorate"
        StdProjectsArray(1) = New String() {
            "(R) 1.  Reserves in production",
            "(R) 2.F Reserves with an approved plan for development and operation",
            "(R) 2.A Reserves with an approved plan for development and operation",
            "(R) 3.F Reserves which the licensees have decided to recover",
            "(R) 3.A Reserves which the licensees have decided to recover",
            "(C) 4.F Resources in the planning phase",
            "(C) 4.A Resources in the planning phase",
            "(C) 5.F Resources whose recovery is likely, but not clarified",
            "(C) 5.A Resources whose recovery is likely, but not clarified",
            "(C) 6.  Resources whose recovery is not very likely",
            "(C) 7.F Resources that have not been evaluated",
            "(C) 7.A Resources that have not been evaluated",
            "(P) 8.  Resources in prospects",
            "(P) 9.  Resources in leads, and unmapped resources"}

    End Sub

End Module
