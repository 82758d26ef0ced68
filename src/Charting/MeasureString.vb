' Keeps the largest text size measured across any number of Examine calls and reports it as whole
' pixels plus margins, so several controls can share one common size.
Namespace Charting

Public Class MeasureString
    Private m_Size As SizeF = New SizeF()
    Private ReadOnly m_HeightMargin As Integer
    Private ReadOnly m_WidthMargin As Integer

    Public Sub New(Optional widthMargin As Integer = 0, Optional heightMargin As Integer = 0)
        m_HeightMargin = heightMargin
        m_WidthMargin = widthMargin
    End Sub

    Public ReadOnly Property Width As Integer
        Get
            ' Rounds up before adding the margin on both sides. For example, a widest measurement
            ' of 37.2 with a margin of 3 gives 38 + 6 = 44.
            Return Convert.ToInt32(Math.Ceiling(m_Size.Width)) + 2 * m_WidthMargin
        End Get
    End Property

    Public ReadOnly Property Height As Integer
        Get
            Return Convert.ToInt32(Math.Ceiling(m_Size.Height)) + 2 * m_HeightMargin
        End Get
    End Property

    Public Sub Examine(control As Control)
        Examine(control, control.Text, control.Font)
    End Sub

    Public Sub Examine(control As Control, text As String, font As Font)

        Using g = control.CreateGraphics()
            Dim sz As SizeF = g.MeasureString(text, font)
            ' Each dimension grows on its own and never shrinks, so the width and height may come
            ' from different strings.
            If sz.Height > m_Size.Height Then m_Size.Height = sz.Height
            If sz.Width > m_Size.Width Then m_Size.Width = sz.Width
        End Using
    End Sub
End Class

End Namespace
