''' <summary>
''' Edits a map label or a map container label: its text, font, colours, fill transparency and
''' text alignment; a container also has rounded corners. Labels have no scenario properties.
''' </summary>
Friend Class EditMapLabelOrContainerForm
    Inherits EditRunEntityForm

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)

        ' hide tabs, not relevant for map labels
        ScenarioSelection.Enabled = False
        ScenarioSelection.Visible = False
        CopyToAllScenariosButton.Enabled = False
        CopyToAllScenariosButton.Visible = False

        AddHandler LabelTextBox.Validating, AddressOf EntityName_Validating

    End Sub

    Private ReadOnly Property GUIMapLabel() As MapLabel
        Get
            Return (CType(MyModelEntity, MapLabel))
        End Get
    End Property

    Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
        ' Rounded corners belong to containers only.
        RoundedCornersCheckBox.Visible = TypeOf MyModelEntity Is MapContainerLabel
    End Sub

    ''' <summary>
    ''' StringAlignment Near, Center and Far match the combo indexes 0, 1 and 2.
    ''' </summary>
    Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()
        With GUIMapLabel
            LabelTextBox.Text = .Name
            FontButton.Text = .textFont.Name & ", " & .textFont.SizeInPoints & " pt"
            ' Buttons cannot show transparent colours, so the colours are shown opaque.
            TextColorButton.BackColor = Color.FromArgb(255, .textColor)
            FillColorButton.BackColor = Color.FromArgb(255, .BaseFillColor)
            TransparencyNumericUpDown.Value = CDec(Math.Round(.TransparencyPercentage))
            HorizontalComboBox.SelectedIndex = CInt(.textHorizontalAlignment)
            VerticalComboBox.SelectedIndex = CInt(.textVerticalAlignment)
        End With
        If TypeOf MyModelEntity Is MapContainerLabel Then
            RoundedCornersCheckBox.Checked = CType(MyModelEntity, MapContainerLabel).UseRoundedCorners
        End If
    End Sub

    ''' <summary>
    ''' Only the sender's own value is written; the font and colour buttons open their dialogs and
    ''' write nothing when the dialog is cancelled.
    ''' </summary>
    Private Sub ControlValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FontButton.Click, TextColorButton.Click, FillColorButton.Click, TransparencyNumericUpDown.ValueChanged, HorizontalComboBox.SelectionChangeCommitted, VerticalComboBox.SelectionChangeCommitted, RoundedCornersCheckBox.CheckedChanged
        Try
            If m_ReadingFormDataFromEntity OrElse MyModelEntity Is Nothing Then Exit Sub

            With GUIMapLabel
                If sender Is FontButton Then
                    Using Dialog As New FontDialog With {.Font = GUIMapLabel.textFont}
                        If Dialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                        .textFont = Dialog.Font
                    End Using
                ElseIf sender Is TextColorButton OrElse sender Is FillColorButton Then
                    Using Dialog As New ColorDialog With {.Color = If(sender Is TextColorButton, GUIMapLabel.textColor, GUIMapLabel.BaseFillColor)}
                        If Dialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                        If sender Is TextColorButton Then
                            .textColor = Dialog.Color
                        Else
                            .BaseFillColor = Dialog.Color
                        End If
                    End Using
                ElseIf sender Is TransparencyNumericUpDown Then
                    .TransparencyPercentage = TransparencyNumericUpDown.Value
                ElseIf sender Is HorizontalComboBox Then
                    .textHorizontalAlignment = CType(HorizontalComboBox.SelectedIndex, StringAlignment)
                ElseIf sender Is VerticalComboBox Then
                    .textVerticalAlignment = CType(VerticalComboBox.SelectedIndex, StringAlignment)
                ElseIf sender Is RoundedCornersCheckBox Then
                    CType(MyModelEntity, MapContainerLabel).UseRoundedCorners = RoundedCornersCheckBox.Checked
                End If
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

End Class
