''' <summary>
''' Base of the entities that write into (SpreadsheetInputOrExport) or read from (SpreadsheetOutput)
''' the workbook of a SpreadsheetCalculation, at the cells named by ExcelRange.
''' </summary>
Public MustInherit Class SpreadsheetInOrOutPut
    Inherits EntityInModel

    Protected m_ParentCalculation As SpreadsheetCalculation
    Private m_ExcelRange As String = ""

    Public Sub New()
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub
    Public Sub New(Parent_Model As Model, EntityName As String)
        MyBase.New(Parent_Model, EntityName)
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub

    ''' <summary>Called by the constructors once ParentCalculation is set.</summary>
    Protected MustOverride Sub AddMeToCollectionOfParentCalculation()

    Friend Overrides ReadOnly Property HasScenarioProperties As Boolean
        Get
            Return False
        End Get
    End Property

    Public Property ParentCalculation As SpreadsheetCalculation
        Get
            Return m_ParentCalculation
        End Get
        Set(value As SpreadsheetCalculation)
            m_ParentCalculation = value
        End Set
    End Property

    ''' <summary>Address of the cells, e.g. "Results!B2:L2", or "B2:L2" on the first sheet.</summary>
    Public Property ExcelRange As String
        Get
            Return m_ExcelRange
        End Get
        Set(value As String)
            m_ExcelRange = value
        End Set
    End Property

    ''' <summary>The cells of ExcelRange for the parent calculation's current date.</summary>
    Friend ReadOnly Property SsgRange As SpreadsheetGear.IRange
        Get
            Return ParentCalculation(ExcelRange, True)
        End Get
    End Property
End Class
