' Color picker made of a drop-down list and a button. The list holds a blank entry followed by
' DiagramUtilities.ColorNamesList, each drawn with a swatch, and the button opens
' EvvezoExtendedColorDialog. Both the list choice and the dialog result go through
' SelectedColorName, which turns the text into a color with TryGetColor and assigns SelectedColor.
' When the color changes, the SelectedColor setter inserts the color's HTML name after the blank
' entry if it is missing, selects it and raises SelectedColorChanged. The m_updating flag stops
' that programmatic selection from coming back in through SelectedIndexChanged.
Imports System.Drawing
Imports System.Linq
Imports MindFusion.Diagramming


Public Class EvvezoColorBrowseControl
    Inherits EvvezoDropDownBrowseButtonControl
    Implements System.ComponentModel.INotifyPropertyChanged



    Private m_SelectedColor As System.Drawing.Color = Color.Empty
    Public Event SelectedColorChanged(sender As Object, e As EventArgs)

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' CallerMemberName fills in the calling member's name, so a call from the SelectedColorName
    ''' setter reports "SelectedColorName".
    ''' </summary>
    Private Sub NotifyPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = "")
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

    Public Sub New()

        Dim ColorComboBox = Me.ComboBoxControl

        With ColorComboBox
            .DropDownStyle = ComboBoxStyle.DropDownList
            .DrawMode = DrawMode.OwnerDrawFixed
            .Items.Add("") 'First colour in list when, e.g. there are multiple selected (in a browse control that is for a property which has multiple selected objects)
            .Items.AddRange(DiagramUtilities.ColorNamesList.ToArray)
        End With

        Me.SetButtonToolTip("Click for more colors")

    End Sub

    Private Sub ColorComboBox_DrawItem(sender As Object, e As DrawItemEventArgs) Handles ComboBoxControl.DrawItem
        e.DrawBackground()
        If e.Index <> -1 Then
            Dim sColor As String = CStr(Me.ComboBoxControl.Items(e.Index))

            ' The blank entry gets only the background: no swatch, no text and no focus rectangle.
            If String.IsNullOrWhiteSpace(sColor) Then Exit Sub

            Using myBrush As Brush = New SolidBrush(DiagramUtilities.TryGetColor(sColor))
                ' The swatch is a 30-pixel-wide outlined box at the left, and the name text starts
                ' 5 pixels after it.
                e.Graphics.DrawRectangle(Pens.Black, e.Bounds.Left + 2, e.Bounds.Top + 2, 30, e.Bounds.Height - 5)
                e.Graphics.FillRectangle(myBrush, e.Bounds.Left + 3, e.Bounds.Top + 3, 29, e.Bounds.Height - 6)
            End Using

            Using textBrush As Brush = New SolidBrush(Me.ForeColor)
                e.Graphics.DrawString(sColor, Me.Font, textBrush, e.Bounds.Left + 30 + 5, e.Bounds.Top + 2)
            End Using

            e.DrawFocusRectangle()
        End If
    End Sub

    Private Sub AddToDropDownAndSelect(newColor As System.Drawing.Color)

        ' ToHtml gives known colors by name and other colors as a "#RRGGBB" hex string, so custom
        ' colors from the dialog appear in hex.
        Dim sColor As String = System.Drawing.ColorTranslator.ToHtml(newColor)

        If Not ComboBoxControl.Items.Contains(sColor) Then
            ' Inserting at index 1 keeps the blank entry first. The Contains check compares the
            ' exact string, which stops the same name being added twice.
            ComboBoxControl.Items.Insert(1, sColor)
        End If

        m_SelectedColor = newColor
        m_updating = True
        ComboBoxControl.SelectedItem = sColor
        SetComboBoxToolTip(sColor)
        m_updating = False

    End Sub

    Public Property SelectedColor As System.Drawing.Color
        Get
            Return m_SelectedColor
        End Get
        Set(value As System.Drawing.Color)
            ' Assigning the current color does nothing, so SelectedColorChanged fires only on a
            ' real change.
            If value <> m_SelectedColor Then
                AddToDropDownAndSelect(value)

                RaiseEvent SelectedColorChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    Public Property SelectedColorName As String
        Get
            Return System.Drawing.ColorTranslator.ToHtml(Me.SelectedColor)
        End Get
        Set(value As String)
            SelectedColor = DiagramUtilities.TryGetColor(value)
            ' PropertyChanged is raised on every set of this property, even when SelectedColor did
            ' not change.
            NotifyPropertyChanged()
        End Set
    End Property


    Private Sub ButtonControl_Click(sender As Object, e As EventArgs) Handles ButtonControl.Click

        Try

            Using fColor As New EvvezoExtendedColorDialog(Me.SelectedColor)

                If fColor.ShowDialog(fMainForm) = Windows.Forms.DialogResult.OK Then

                    SelectedColorName = fColor.SelectedColorName

                End If

            End Using

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try


    End Sub

    ''' <summary>
    ''' Set only by AddToDropDownAndSelect, and only while it changes the combo selection itself.
    ''' </summary>
    Private m_updating As Boolean = False
    Private Sub ComboBoxControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxControl.SelectedIndexChanged

        Try

            If m_updating Then Exit Sub
            SelectedColorName = CStr(ComboBoxControl.SelectedItem)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

End Class
