''' <summary>
''' A value a SpreadsheetCalculation writes into its workbook before reading its outputs.
''' </summary>
Public Class SpreadsheetInput
    Inherits SpreadsheetInputOrExport

    ''' <summary>
    ''' Leaves ParentCalculation unset. ParentCalculationName and
    ''' AddMeToCollectionOfParentCalculation read ParentCalculation, so it must be assigned before
    ''' either is used.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(Parent_Calculation As SpreadsheetCalculation, InputName As String)
        MyBase.New(Parent_Calculation.ParentModel, InputName)
        ' Set before registering, because registration adds this input to ParentCalculation's list.
        m_ParentCalculation = Parent_Calculation
        AddMeToCollectionOfParentCalculation()
    End Sub
    Friend Overrides ReadOnly Property CollectionOfParentModel As System.Collections.IList
        Get
            Return ParentModel.SpreadsheetInputs
        End Get
    End Property
    Protected Overrides Sub AddMeToCollectionOfParentCalculation()
        ParentCalculation.SpreadsheetInputOrExports.Add(Me)
    End Sub
    Public Property ParentCalculationName As String
        Get
            Return ParentCalculation.Name
        End Get
        Set(value As String)
            ' Setting the name it already has does nothing, so the input is not removed from and
            ' re-added to the same calculation's list.
            If ParentCalculation.Name <> value Then
                ' The input leaves the old calculation's list before the new one is looked up, and
                ' joins the found calculation's list after, so it sits in only one of them.
                ParentCalculation.SpreadsheetInputOrExports.Remove(Me)
                ParentCalculation = ParentModel.SpreadsheetCalculationFoundFromName(value, True)
                AddMeToCollectionOfParentCalculation()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unregisters from the calculation and clears the link, so a deleted input is no longer
    ''' written by that calculation.
    ''' </summary>
    Protected Overrides Sub Delete_EntitySpecific()
        If m_ParentCalculation IsNot Nothing Then
            m_ParentCalculation.SpreadsheetInputOrExports.Remove(Me)
            m_ParentCalculation = Nothing
        End If
    End Sub
End Class
