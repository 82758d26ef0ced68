' Loads summed payment time series from the PaymentsMade table for one run, either for one entity
' or pooled across every entity in the run. Building a SetOfDatabasePaymentProfiles first queries
' the distinct cash flow and currency pairs, then creates one DatabasePaymentsProfile per pair.
' Each profile's constructor adds itself to the set's list and runs its own grouped query to fill
' its date, payment and running-total arrays. The set's flags record a missing run, an empty
' result, or a read made while the run was still writing profiles.
#Region "Classes to hold profiles of Payments in a database "

Public Class SetOfDatabasePaymentProfiles

    Private m_NoDataFound As Boolean = False
    Private m_DateTimeReadFromDatabase As DateTime
    Private m_ReadBeforeDatabaseWriteCompleted As Boolean = False

    Public ParentRun As DatabaseRun
    Public EntityName As String

    ''' <summary>
    ''' Filled only by DatabasePaymentsProfile's constructor, which adds each new profile itself.
    ''' </summary>
    Private m_PaymentProfiles As New List(Of DatabasePaymentsProfile)
    Private m_GroupingOfAllEntities As Boolean

    Public ReadOnly Property GroupingOfAllEntities() As Boolean
        Get
            Return m_GroupingOfAllEntities
        End Get
    End Property

    Public ReadOnly Property PaymentProfiles() As List(Of DatabasePaymentsProfile)
        Get
            Return m_PaymentProfiles
        End Get
    End Property

    Public ReadOnly Property ReadBeforeDatabaseWriteCompleted() As Boolean
        Get
            Return m_ReadBeforeDatabaseWriteCompleted
        End Get
    End Property

    Public ReadOnly Property DateTimeReadFromDatabase() As DateTime
        Get
            Return m_DateTimeReadFromDatabase
        End Get
    End Property


    Public ReadOnly Property NoDataFound() As Boolean
        Get
            Return m_NoDataFound
        End Get
    End Property


    ''' <summary>
    ''' Passing a blank entity name selects pooling of all entities.
    ''' </summary>
    Public Sub New(ByVal Parent_Run As DatabaseRun, ByVal ThrowExceptionIfWriteUncompleted As Boolean)

        Me.New(Parent_Run, "", ThrowExceptionIfWriteUncompleted)

    End Sub

    Public Sub New(ByVal Parent_Run As DatabaseRun, ByVal Entity_Name As String, ByVal ThrowExceptionIfWriteUncompleted As Boolean)

        ParentRun = Parent_Run
        ' Trimming means a whitespace-only name also selects pooling; the placeholder then
        ' replaces it, so later queries test GroupingOfAllEntities rather than the name.
        EntityName = Trim(Entity_Name)

        If EntityName = "" Then
            m_GroupingOfAllEntities = True
            EntityName = "<AllEntities(GroupedByFUTURE)>"
        End If

        ' With no run, NoDataFound is set and the profile list stays empty.
        If ParentRun Is Nothing Then
            m_NoDataFound = True
            Exit Sub
        Else
            ' While the run is still writing profiles, the caller chooses between an exception and
            ' a read flagged by ReadBeforeDatabaseWriteCompleted, whose data may be incomplete.
            If Not Parent_Run.ProfilesWriteCompleted Then
                If ThrowExceptionIfWriteUncompleted Then
                    Throw New ApplicationException("Still writing profiles to database. Try again after a short wait")
                Else
                    m_ReadBeforeDatabaseWriteCompleted = True
                End If
            End If
        End If

        Dim dt As DataTable
        Dim sql As String

        Dim cashstream As String
        Dim currunit As String

        If m_GroupingOfAllEntities Then
            sql = "SELECT DISTINCT CashFlow, CurrencyUnit FROM PaymentsMade WHERE Run = '" & ParentRun.ID & "'"
        Else
            ' Single quotes in the entity name are doubled so the SQL string literal stays intact.
            sql = "SELECT DISTINCT CashFlow, CurrencyUnit FROM PaymentsMade WHERE Run = '" & ParentRun.ID & "' AND EntityName = '" & Replace(EntityName, "'", "''") & "'"
        End If

        dt = ParentRun.Database.OpenDataTable(sql, Nothing)

        ' No matching rows leaves the list empty with NoDataFound true.
        If dt.Rows.Count = 0 Then
            m_NoDataFound = True
            Exit Sub
        End If

        For Each dr As DataRow In dt.Rows

            ' Null values become empty strings, which the profile query then matches literally.
            cashstream = RemoveDBNullsFromString(dr("CashFlow"), "")
            currunit = RemoveDBNullsFromString(dr("CurrencyUnit"), "")
            ' The reference is not kept here because the constructor registers the profile in
            ' PaymentProfiles.
            Dim newProfile As New DatabasePaymentsProfile(Me, cashstream, currunit)

        Next
        dt.Dispose()

    End Sub

End Class

Public Class DatabasePaymentsProfile

    Public Dates() As Date
    Public Payments() As Double
    Public CumulativePayments() As Double

    Private m_CashFlow As String
    Private m_CurrencyUnit As String
    Private m_ParentSet As SetOfDatabasePaymentProfiles
    Private m_UpperBound As Integer

    Public ReadOnly Property CashFlow() As String
        Get
            Return m_CashFlow
        End Get
    End Property
    Public ReadOnly Property CurrencyUnit() As String
        Get
            Return m_CurrencyUnit
        End Get
    End Property
    Public ReadOnly Property ParentSet() As SetOfDatabasePaymentProfiles
        Get
            Return m_ParentSet
        End Get
    End Property


    ''' <summary>
    ''' The profile is added to the set before its query runs, so it is already in the list if that
    ''' query throws.
    ''' </summary>
    Friend Sub New(ByVal Parent_Set As SetOfDatabasePaymentProfiles, ByVal Cash_Flow As String, ByVal Currency_Unit As String)

        m_CashFlow = Cash_Flow
        m_CurrencyUnit = Currency_Unit
        m_ParentSet = Parent_Set
        ParentSet.PaymentProfiles.Add(Me)

        Dim dt As DataTable
        Dim rowcount As Integer
        Dim Index As Integer
        Dim sql As String
        Dim cumrate As Double

        ' Sums CashAmount per DatePoint in ascending date order, which the ordered search in
        ' CumulativePaymentsAtDate depends on.
        sql = "SELECT DatePoint, Sum(CashAmount) AS SumOfCashAmount FROM PaymentsMade " & _
              " WHERE Run = '" & ParentSet.ParentRun.ID & "'" & _
              " AND CashFlow = '" & Replace(m_CashFlow, "'", "''") & "'" & _
              " AND  CurrencyUnit = '" & Replace(m_CurrencyUnit, "'", "''") & "'"
        If Not ParentSet.GroupingOfAllEntities Then
            sql = sql & " AND  EntityName = '" & Replace(ParentSet.EntityName, "'", "''") & "'"
        End If
        sql = sql & " GROUP BY DatePoint ORDER BY DatePoint"

        dt = ParentSet.ParentRun.Database.OpenDataTable(sql, Nothing)


        ' With no rows rowcount is -1, so all three arrays are empty and UpperBound is -1.
        rowcount = dt.Rows.Count - 1
        ReDim Dates(rowcount)
        ReDim CumulativePayments(rowcount)
        ReDim Payments(rowcount)

        m_UpperBound = rowcount

        Index = 0
        For Each dr As DataRow In dt.Rows
            Dates(Index) = dr("DatePoint")
            ' A null sum counts as 0 but still gets a row; sums 10, -4, 6 give cumulative values
            ' 10, 6, 12.
            Payments(Index) = RemoveDBNulls(dr("SumOfCashAmount"), 0)
            cumrate += Payments(Index)
            CumulativePayments(Index) = cumrate
            Index = Index + 1
        Next
    End Sub

    Public ReadOnly Property UpperBound() As Integer
        Get
            Return m_UpperBound
        End Get
    End Property

    Friend Function CumulativePaymentsAtDate(ByVal AtDate As Date) As Double

        Dim Index As Integer
        Dim dblResult As Double

        ' A negative index leaves the result at 0.
        Index = FindIndexLessThanOrEqualToDateToLocateInOrderedArray(Dates, AtDate, False)
        If Index >= 0 Then dblResult = CumulativePayments(Index)

        Return dblResult

    End Function


End Class

#End Region
