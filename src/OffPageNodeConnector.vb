' Fixed-size off-page reference node that adds itself to its diagram when constructed and links to
' a partner connector, which Delete clears.
Imports MindFusion.Diagramming
Imports MindFusion.Drawing

Public Class OffPageNodeConnector
    Inherits ShapeNode

    Public Property PairedNode As OffPageNodeConnector

    Sub New(ParentDiagram As Diagram, location As PointF)
        MyBase.New(ParentDiagram)

        Dim r = New RectangleF()
        r.Location = location
        r.Size = New SizeF(105, 49)
        LayerIndex = 1
        Bounds = r

        Me.Shape = Shapes.OffpageReference
        ' With no handles enabled, users cannot resize the node.
        Me.EnabledHandles = AdjustmentHandles.None
        Me.HandlesStyle = HandlesStyle.Invisible
        Me.Expandable = False
        Me.Font = New System.Drawing.Font(FormTools.OSFont.Name, 8, FontStyle.Bold)
        Me.Brush = New MindFusion.Drawing.SolidBrush(SystemColors.Control)
        Me.TextFormat = DiagramUtilities.CenteredStringFormat
        Me.Text = "Off-page link"
        ' Callers get a node that is already in the diagram.
        ParentDiagram.Nodes.Add(Me)


    End Sub
    Sub Delete()
        ' The selection is cleared first, so it no longer holds the node being removed.
        Parent.Selection.Clear()
        Parent.Nodes.Remove(Me)
        PairedNode = Nothing
    End Sub

End Class
