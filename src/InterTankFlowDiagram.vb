''' <summary>
''' The arrow on the reservoirs map from an inter-tank flow's source reservoir to its end
''' reservoir. Its Tag is the flow, so the map finds it with FindLink.
''' </summary>
Friend Class InterTankFlowDiagram
    Inherits MindFusion.Diagramming.DiagramLink
    Implements IEntityGUI

    Private m_InterTankFlow As InterTankFlow

    Public Sub New(flowToRepresent As InterTankFlow, reservoirsMap As EntityMapGUI)
        MyBase.New(reservoirsMap.DisplayedMap)
        m_InterTankFlow = flowToRepresent
        Initialize(flowToRepresent, reservoirsMap.DisplayedMap)
    End Sub

    ''' <summary>Adds the link to the page, then draws it between the flow's reservoirs.</summary>
    Public Sub Initialize(entityToRepresent As IEntityWithGUI, parentDiagram As MindFusion.Diagramming.DiagramPage) Implements IEntityGUI.Initialize
        Me.Tag = entityToRepresent
        Me.HeadShape = MindFusion.Diagramming.ArrowHeads.Triangle
        Me.Pen = New MindFusion.Drawing.Pen(DiagramUtilities.DefaultProductionLineColor, DiagramUtilities.DefaultParentLineWeight)
        Me.HeadBrush = New MindFusion.Drawing.SolidBrush(DiagramUtilities.DefaultProductionLineColor)
        Me.TextBrush = DiagramUtilities.DefaultTextBrush
        Me.AllowMoveStart = True
        Me.AllowMoveEnd = True
        parentDiagram.Links.Add(Me)
        RefreshPropertiesFromEntity()
    End Sub

    Public ReadOnly Property InterTankFlowRepresented As InterTankFlow
        Get
            If m_InterTankFlow Is Nothing Then Throw New FUTUREException("Inter-tank flow diagram has no associated inter-tank flow.")
            Return m_InterTankFlow
        End Get
    End Property

    Public ReadOnly Property EntityRepresented As IEntityWithGUI Implements IEntityGUI.EntityRepresented
        Get
            Return InterTankFlowRepresented
        End Get
    End Property

    Public ReadOnly Property DetailsTextForGUI As String Implements IEntityGUI.DetailsTextForGUI
        Get
            Return InterTankFlowRepresented.DetailsTextForGUI
        End Get
    End Property

    ''' <summary>Reattaches the ends to the pictograms of the flow's reservoirs and updates the texts.</summary>
    Public Sub RefreshPropertiesFromEntity() Implements IEntityGUI.RefreshPropertiesFromEntity
        Try
            With InterTankFlowRepresented
                Dim sourceNode As MindFusion.Diagramming.DiagramNode = Parent.FindNode(.SourceReservoir)
                Dim endNode As MindFusion.Diagramming.DiagramNode = Parent.FindNode(.EndReservoir)
                If Origin IsNot sourceNode Then Origin = sourceNode
                If Destination IsNot endNode Then Destination = endNode
                If Shape <> Parent.LinkShape Then Shape = Parent.LinkShape
                If Text <> .Name Then Text = .Name
                If ToolTip <> .ToolTipForGUI Then ToolTip = .ToolTipForGUI
                ' A flow whose reservoirs are not both on the map is not drawn.
                Visible = sourceNode IsNot Nothing AndAlso endNode IsNot Nothing
            End With
        Catch ex As Exception
            Throw New FUTUREException(String.Format("Errors encountered while updating diagram for inter-tank flow '{0}'", InterTankFlowRepresented.Name), ex)
        End Try
    End Sub

    Public Function AllowDelete(ByRef returnMessage As String) As Boolean Implements IEntityGUI.AllowDelete
        Return True
    End Function

    Public Sub Delete() Implements IEntityGUI.Delete
        If Parent IsNot Nothing Then
            Parent.Selection.Clear()
            Parent.Links.Remove(Me)
        End If
        m_InterTankFlow = Nothing
    End Sub

End Class
