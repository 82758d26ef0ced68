Namespace Global

    ''' <summary>
    ''' The FUTURE skin. MyApplication hands its assembly to SkinManager.LoadAssembly, and
    ''' SkinManager.SetVisualStyle(form, "FUTUREThemeWinForms") then calls Apply on the form.
    ''' </summary>
    Public Class FUTUREThemeWinForms

        ''' <summary>
        ''' Gives every tool strip and status strip below the control the FUTURE look: the
        ''' professional renderer with the system colours, so ribbon groups, the status bar and the
        ''' quick access toolbar match.
        ''' </summary>
        Public Shared Sub Apply(ByVal target As Control)
            Dim strip As ToolStrip = TryCast(target, ToolStrip)
            If strip IsNot Nothing Then
                strip.RenderMode = ToolStripRenderMode.Professional
            End If
            For Each child As Control In target.Controls
                Apply(child)
            Next
        End Sub

        ''' <summary>
        ''' Resources of the skin.
        ''' </summary>
        Public NotInheritable Class Resources
            Private Sub New()
            End Sub
        End Class

    End Class

End Namespace
