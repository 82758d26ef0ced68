''' <summary>
''' Draws a Reservoir on an entity map as a pictogram whose caption shows the reservoir's name and,
''' when it has wells, its active and total well counts. The constructor stores the reservoir before
''' initializing and refreshing, because both read it back through ReservoirRepresented, which
''' throws once Delete has cleared the reference.
''' </summary>
Friend Class ReservoirPictogram
    Inherits PrimaryEntityBasePictogram

    Private m_Reservoir As Reservoir

    Public Sub New(ByVal ReservoirToRepresent As Reservoir, ByVal reservoirsMap As EntityMapGUI)
        m_Reservoir = ReservoirToRepresent
        Initialize(ReservoirToRepresent, reservoirsMap.DisplayedMap)

        'Update fields that depend on the node's properties
        RefreshPropertiesFromEntity()
    End Sub

    Public ReadOnly Property ReservoirRepresented As Reservoir
        Get
            If m_Reservoir IsNot Nothing Then
                Return m_Reservoir
            End If

            Throw New ApplicationException("Reservoir pictogram has no associated Reservoir.")
        End Get
    End Property

    Public Overrides Sub Delete()
        MyBase.Delete()
        m_Reservoir = Nothing
    End Sub

    Protected Overrides Function GetTextForCaptionLabel() As String
        Dim thisReservoir As Reservoir = ReservoirRepresented
        Dim totalWellCount, activeWellCount As Double

        totalWellCount = thisReservoir.TotalWellCountForMapDisplay
        ' A total of 0 gives just the name, while total 5 with 3 active gives the name, a line
        ' break, then "[3 / 5 wells]".
        If totalWellCount > 0 Then
            activeWellCount = thisReservoir.ActiveWellCountForMapDisplay
            Return String.Format("{0}{3}[{1} / {2} wells]", thisReservoir.Name, activeWellCount, totalWellCount, Environment.NewLine)
        Else
            Return (thisReservoir.Name)
        End If
    End Function

    Public Overrides Sub RefreshPropertiesFromEntity()
        Try
            ' Without pictogram properties the refresh is skipped entirely, including the parent
            ' container update.
            If ReservoirRepresented.PictogramProps Is Nothing Then Return

            MyBase.RefreshPropertiesFromEntity()
            Me.UpdateParentContainerFromEntity(EntityRepresented.ParentContainer)
        Catch ex As FUTUREException
            Throw ex
        Catch ex As Exception
            Throw New FUTUREException(String.Format("Errors encountered while updating diagram for node '{0}'", EntityRepresented.Name), ex)
        End Try
    End Sub
End Class
