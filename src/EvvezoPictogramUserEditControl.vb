''' <summary>
''' Edits how an entity is drawn on the map (shape, colours, size, label font and position, and
''' the lines to its parents). Each box is bound to the matching text property of the
''' PictogramModel shown; an empty box means the map default. Double-clicking a colour box opens a
''' colour dialog.
''' </summary>
Public Class EvvezoPictogramUserEditControl

    Private m_PictogramProps As PictogramModel

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        For Each colourBox As TextBox In {FillColorTextBox, TextColorTextBox, ParentLineColourTextBox, StepParentLineColourTextBox}
            AddHandler colourBox.DoubleClick, AddressOf ColourTextBox_DoubleClick
        Next
    End Sub

    ''' <summary>
    ''' The pictogram whose properties the boxes show and edit; Nothing clears the boxes.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property PictogramPropsDisplayed As PictogramModel
        Get
            Return m_PictogramProps
        End Get
        Set(value As PictogramModel)
            m_PictogramProps = value
            BindBox(ShapeTextBox, "ShapeID")
            BindBox(FillColorTextBox, "FillColorName")
            BindBox(SizeTextBox, "PictogramSizeAsString")
            BindBox(TextColorTextBox, "TextColorName")
            BindBox(TextFontTextBox, "TextFontDescription")
            BindBox(TextPositionTextBox, "TextPositionAsString")
            BindBox(ParentLineColourTextBox, "ParentLineColourName")
            BindBox(ParentLineWidthTextBox, "ParentLineWidthAsString")
            BindBox(StepParentLineColourTextBox, "StepParentLineColourName")
            BindBox(StepParentLineWidthTextBox, "StepParentLineWidthAsString")
        End Set
    End Property

    Private Sub BindBox(ByVal box As TextBox, ByVal propertyName As String)
        box.DataBindings.Clear()
        If m_PictogramProps Is Nothing Then
            box.Text = ""
            box.Enabled = False
        Else
            box.DataBindings.Add("Text", m_PictogramProps, propertyName, False, DataSourceUpdateMode.OnValidation)
            box.Enabled = True
        End If
    End Sub

    Private Sub ColourTextBox_DoubleClick(sender As Object, e As EventArgs)
        Try
            Dim box As TextBox = DirectCast(sender, TextBox)
            Using dialog As New ColorDialog
                ' A box that holds no readable colour starts the dialog on black.
                Try
                    If box.Text <> "" Then dialog.Color = ColorTranslator.FromHtml(box.Text)
                Catch ex As Exception
                    dialog.Color = Color.Black
                End Try
                If dialog.ShowDialog(Me) = DialogResult.OK Then
                    box.Text = ColorTranslator.ToHtml(dialog.Color)
                    box.DataBindings(0).WriteValue()
                End If
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
