''' <summary>
''' Font and size adjustments applied to forms as they open.
''' </summary>
Public Module FormTools

    ''' <summary>
    ''' The font the operating system uses for dialogs (Segoe UI on recent Windows).
    ''' </summary>
    Public ReadOnly Property OSFont As Font
        Get
            Return SystemFonts.MessageBoxFont
        End Get
    End Property

    ''' <summary>
    ''' Gives the control and everything within it the OS font family, keeping each size and style.
    ''' </summary>
    Public Sub ApplyOSFont(TheControl As Control)
        ApplyOSFontFiltered(TheControl)
    End Sub

    ''' <summary>
    ''' As ApplyOSFont, leaving the excluded controls (and what they hold) in their own font.
    ''' </summary>
    Public Sub ApplyOSFontFiltered(TheControl As Control, ParamArray ExcludedControls As Control())
        If ExcludedControls IsNot Nothing AndAlso ExcludedControls.Contains(TheControl) Then Exit Sub
        Dim Family As FontFamily = OSFont.FontFamily
        If TheControl.Font.FontFamily.Name <> Family.Name Then
            TheControl.Font = New Font(Family, TheControl.Font.Size, TheControl.Font.Style, TheControl.Font.Unit)
        End If
        For Each Child As Control In TheControl.Controls
            ApplyOSFontFiltered(Child, ExcludedControls)
        Next
    End Sub

    ''' <summary>
    ''' Shrinks and moves the form so that it lies within the working area of its screen.
    ''' </summary>
    Public Sub ConstrainSizeToVisibleScreenArea(TheForm As Form)
        Dim Area As Rectangle = Screen.FromControl(TheForm).WorkingArea
        TheForm.Size = New Size(Math.Min(TheForm.Width, Area.Width), Math.Min(TheForm.Height, Area.Height))
        TheForm.Location = New Point(Math.Max(Area.Left, Math.Min(TheForm.Left, Area.Right - TheForm.Width)),
                                     Math.Max(Area.Top, Math.Min(TheForm.Top, Area.Bottom - TheForm.Height)))
    End Sub

End Module
