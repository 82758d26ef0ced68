''' <summary>
''' This class is used for example to allocate costs and revenues to the annual cash flow of a project
''' </summary>
''' <remarks></remarks>
Public Class CashFlow
    Inherits System.Collections.Specialized.StringCollection
    ''' <summary>
    ''' Name of the cash flow
    ''' </summary>
    Public Property Name As String

    ''' <summary>
    ''' A cash flow consists of a set of periods, where all (most often) are one year,
    ''' but in some cases periods, for example different phases of the project, have
    ''' different length. Here, we store the title of these periods. For example,  for a
    ''' one-year cash flow system, years 1,2 and onwards, the list of titles is "1", "2" , ....
    ''' This ArrayList will normally contain the same number of items as the ArrayList Periods.
    ''' </summary>
    Public ReadOnly Property Titles As System.Collections.Specialized.StringCollection
        Get
            ' Titles returns this same collection rather than a separate list, so adding a title
            ' adds an item to the CashFlow itself, and the two counts are always equal.
            Return Me
        End Get
    End Property

End Class
