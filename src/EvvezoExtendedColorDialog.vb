''' <summary>
''' Colour picker: a palette of the named web colours plus "More colours..." for any colour. The
''' custom colours of the full dialog are kept for the session.
''' </summary>
Public Class EvvezoExtendedColorDialog

    ''' <summary>
    ''' Shared by every instance, so custom colours made in the full dialog come back each time
    ''' "More colours..." opens during the session; empty at first.
    ''' </summary>
    Private Shared s_CustomColors As Integer() = New Integer() {}
    Private m_SelectedColor As Color = Color.Black

    ''' <summary>
    ''' Setting it also repaints the preview and relabels it, which is why the constructor sets it
    ''' once to show the starting black.
    ''' </summary>
    Public Property SelectedColor As Color
        Get
            Return m_SelectedColor
        End Get
        Set(value As Color)
            m_SelectedColor = value
            PreviewPanel.BackColor = value
            PreviewLabel.Text = SelectedColorName
        End Set
    End Property

    Public ReadOnly Property SelectedColorName As String
        Get
            ' A colour from the full dialog is not named, so it comes out as hex, such as #FF8000.
            Return ColorTranslator.ToHtml(m_SelectedColor)
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        For Each Known As KnownColor In [Enum].GetValues(GetType(KnownColor))
            Dim Swatch As Color = Color.FromKnownColor(Known)
            ' Skips theme-dependent system colours and any with transparency, such as Transparent
            ' with alpha 0.
            If Swatch.IsSystemColor OrElse Swatch.A < 255 Then Continue For
            Dim SwatchPanel As New Panel With {.BackColor = Swatch, .Size = New Size(18, 18), .Margin = New Padding(1), .BorderStyle = BorderStyle.FixedSingle}
            ToolTip1.SetToolTip(SwatchPanel, Swatch.Name)
            AddHandler SwatchPanel.Click, Sub(s As Object, e As EventArgs) SelectedColor = CType(s, Panel).BackColor
            ' The Click before it has already set the colour, so OK closes with that choice.
            AddHandler SwatchPanel.DoubleClick, Sub(s As Object, e As EventArgs) Me.DialogResult = DialogResult.OK
            PalettePanel.Controls.Add(SwatchPanel)
        Next
        SelectedColor = m_SelectedColor
    End Sub

    Public Sub New(ByVal StartColor As Color)
        Me.New()
        SelectedColor = StartColor
    End Sub

    Private Sub MoreButton_Click(sender As Object, e As EventArgs) Handles MoreButton.Click
        Using Dialog As New ColorDialog With {.FullOpen = True, .Color = m_SelectedColor, .CustomColors = s_CustomColors}
            If Dialog.ShowDialog(Me) = DialogResult.OK Then SelectedColor = Dialog.Color
            ' Saved even after Cancel, keeping any custom colours edited first.
            s_CustomColors = Dialog.CustomColors
        End Using
    End Sub

End Class
