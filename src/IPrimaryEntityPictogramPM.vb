''' <summary>
''' Pictogram display settings, every one held as a String: shape, fill, size, text styling, parent
''' and step-parent line styles, and diagram position.
''' </summary>
Public Interface IPrimaryEntityPictogramPM
    Property ShapeID() As String
    Property FillColor() As String
    Property PictogramSize() As String
    Property TextColor() As String
    Property TextFont() As String
    Property TextPosition() As String
    Property ParentLineColour() As String
    Property ParentLineWidth() As String
    Property StepParentLineColour() As String
    Property StepParentLineWidth() As String
    Property DiagramLeft() As String
    Property DiagramTop() As String
End Interface
