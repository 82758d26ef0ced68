' Draws small preview bitmaps for a TeeChart series: a line sample for a FastLine series, or the
' pointer symbol for a Points series. Each is drawn once in the series' own colors and once in
' gray. Reading either indexed property goes through EnsureUpToDate, which ends in RedrawImages.
' That method disposes the previous pair of images, draws new ones with GetLineImage or
' GetSymbolImage, and stores the series type and pen, brush and pointer settings. The
' IsPenUpdateNeeded, IsBrushUpdateNeeded and IsPointerUpdateNeeded helpers compare later settings
' against those stored fields. GetPen and GetBrush turn TeeChart pen and brush settings into
' System.Drawing objects.
Imports System.Runtime.CompilerServices
Imports Steema.TeeChart.Styles

Namespace Charting
Friend Class SteemaSeriesImage
    Private m_GrayImage As Image
    Private m_ColoredImage As Image
    ''' <summary>
    ''' Sets the width of the line sample bitmap; its height comes from the pen width.
    ''' </summary>
    Friend LineLength As Integer = 16    ' image width

    Private m_seriesType As Type
    Private m_PenColor As Color
    Private m_PenWidth As Integer
    Private m_PenUseStyling As Boolean
    Private m_PenDashStyle As Steema.TeeChart.Drawing.DashStyle
    Private m_PenDashCap As Steema.TeeChart.Drawing.DashCap
    Private m_PenDashPattern() As Single
    Private m_BrushColor As Color
    Private m_PointerStyle As PointerStyles

    ''' <summary>
    ''' Because this is the default property, instance(series) returns the gray image. Like
    ''' ColoredImage, every read first passes through EnsureUpToDate.
    ''' </summary>
    Default Friend ReadOnly Property GrayImage(s As Series) As Image
        Get
            EnsureUpToDate(s)
            Return m_GrayImage
        End Get
    End Property
    Friend ReadOnly Property ColoredImage(s As Series) As Image
        Get
            EnsureUpToDate(s)
            Return m_ColoredImage
        End Get
    End Property

    ''' <summary>
    ''' When images already exist and the series has the cached type, the comparison helper for that
    ''' type runs against the stored settings. In every case the method then goes on to
    ''' RedrawImages.
    ''' </summary>
    Friend Sub EnsureUpToDate(s As Steema.TeeChart.Styles.Series)
        If m_ColoredImage IsNot Nothing _
            AndAlso s.GetType Is m_seriesType Then
            If m_seriesType Is GetType(FastLine) Then
                With CType(s, FastLine)
                    If IsPenUpdateNeeded(.LinePen) Then

                    End If
                End With
            ElseIf m_seriesType Is GetType(Points) Then
                With CType(s, Points)
                    IsPointerUpdateNeeded(.Pointer)
                End With
            End If
        End If
        RedrawImages(s)
    End Sub

    ''' <summary>
    ''' Only FastLine and Points are handled. For any other series type, the fields and images stay
    ''' as they were, so the properties return the earlier images, or Nothing before the first draw.
    ''' The old images are disposed before being replaced, so an image from an earlier read must not
    ''' be used after a later read.
    ''' </summary>
    Private Sub RedrawImages(s As Series)
        If s.GetType Is GetType(FastLine) Then

            With CType(s, FastLine)
                m_ColoredImage?.Dispose()
                m_GrayImage?.Dispose()
                m_ColoredImage = GetLineImage(.LinePen)
                m_GrayImage = GetLineImage(.LinePen, Color.Gray)
                m_seriesType = GetType(FastLine)
                ' These stored values are what IsPenUpdateNeeded compares against on the next
                ' check.
                StorePenParameters(.LinePen)
            End With
        ElseIf s.GetType Is GetType(Points) Then
            With CType(s, Points)
                m_ColoredImage?.Dispose()
                m_GrayImage?.Dispose()
                m_ColoredImage = GetSymbolImage(.Pointer)
                m_GrayImage = GetSymbolImage(.Pointer, Color.Gray)
                m_seriesType = GetType(Points)
                ' Style, brush color, pen settings and the colored image's size together form the
                ' baseline that IsPointerUpdateNeeded checks.
                m_PointerStyle = .Pointer.Style
                m_BrushColor = .Pointer.Brush.Color
                StorePenParameters(.Pointer.Pen)
            End With
        End If
    End Sub

    Private Sub StorePenParameters(sPen As Steema.TeeChart.Drawing.IChartPen)
        With sPen
            m_PenColor = .Color
            m_PenWidth = .Width
            m_PenUseStyling = .UseStyling
            ' When styling is off, the dash fields are reset to their defaults so no stale dash
            ' settings remain. IsPenUpdateNeeded reads them only while styling is on.
            If m_PenUseStyling Then
                m_PenDashStyle = .Style
                m_PenDashCap = .DashCap
                m_PenDashPattern = .DashPattern
            Else
                m_PenDashStyle = Nothing
                m_PenDashCap = Nothing
                m_PenDashPattern = Nothing
            End If
        End With
    End Sub

    Private Function GetLineImage(steemaPen As Steema.TeeChart.Drawing.IChartPen,
                                  Optional overridingColor As Color = Nothing) As Image
        ' The height is the pen width plus 2, so the stroke fits with spare pixels. For example, a
        ' width-3 pen gives CInt(1.5) = 2, so the line runs at y = 3 across a 16 x 5 bitmap.
        Dim image As New Bitmap(LineLength, steemaPen.Width + 2)
        Using g As Graphics = Graphics.FromImage(image)
            Using pen = GetPen(steemaPen)
                ' The optional color defaults to Nothing, which is Color.Empty, so the pen keeps
                ' the series color unless a color such as gray is passed.
                If overridingColor <> Color.Empty Then
                    pen.Color = overridingColor
                End If
                Dim rect As Rectangle = Rectangle.Round(g.ClipBounds)
                Dim f As New Point(0, CInt(steemaPen.Width * 0.5) + 1)
                Dim l As New Point(LineLength, CInt(steemaPen.Width * 0.5) + 1)
                g.DrawLine(pen, f, l)
            End Using
        End Using
        Return image
    End Function

    Private Function GetSymbolImage(sPointer As SeriesPointer,
                                    Optional overridingColor As Color = Nothing) As Image
        ' Pointer sizes are half-extents. HorizSize 4 and VertSize 3 give a 10 x 8 bitmap, and the
        ' shape rect below is 8 x 6 at (1,1), leaving a one-pixel border for the outline.
        ' IsPointerUpdateNeeded recomputes this same size.
        Dim image As New Bitmap(sPointer.HorizSize * 2 + 2, sPointer.VertSize * 2 + 2)
        Using g As Graphics = Graphics.FromImage(image)
            Using pen = GetPen(sPointer.Pen),
                  brush = GetBrush(sPointer.Brush)
                If overridingColor <> Color.Empty Then
                    pen.Color = overridingColor
                    ' GetBrush returns a SolidBrush, so the gray variant recolors the fill as well
                    ' as the outline.
                    Dim solidBrush = TryCast(brush, SolidBrush)
                    If solidBrush IsNot Nothing Then
                        solidBrush.Color = overridingColor
                    End If
                End If
                Dim rect As New Rectangle
                rect.Height = sPointer.VertSize * 2
                rect.Width = sPointer.HorizSize * 2
                rect.Location = New Point(1, 1)
                ' Each style ends in one of three ways: lines drawn directly inside its case, a
                ' polygon collected in points that is filled and then outlined after the Select,
                ' or an ellipse when closed is set.
                Dim points() As Point = Nothing
                Dim closed As Boolean = False
                Select Case sPointer.Style
                    Case PointerStyles.Cross
                        g.DrawLine(pen, rect.Left, rect.MidY, rect.Right, rect.MidY)
                        g.DrawLine(pen, rect.MidX, rect.Top, rect.MidX, rect.Bottom)
                    Case PointerStyles.DiagCross
                        g.DrawLine(pen, rect.Left, rect.Bottom, rect.Right, rect.Top)
                        g.DrawLine(pen, rect.Left, rect.Top, rect.Right, rect.Bottom)
                    Case PointerStyles.Diamond
                        ReDim points(3)
                        points(0) = New Point(rect.Left, rect.MidY)
                        points(1) = New Point(rect.MidX, rect.Bottom)
                        points(2) = New Point(rect.Right, rect.MidY)
                        points(3) = New Point(rect.MidX, rect.Top)
                    Case PointerStyles.DownTriangle
                        ReDim points(2)
                        points(0) = New Point(rect.Left, rect.Top)
                        points(1) = New Point(rect.Right, rect.Top)
                        points(2) = New Point(rect.MidX, rect.Bottom)
                    Case PointerStyles.Hexagon
                        ' The Double result is converted to Integer on assignment. For an
                        ' 8-pixel-wide rect, 0.5 * 8 * 0.577350269 is about 2.31, giving 2, so the
                        ' side edges start and end 2 pixels in from the top and bottom.
                        Dim scalar As Integer = 0.5 * rect.Width * 0.577350269
                        ReDim points(5)
                        points(0) = New Point(rect.Left, rect.Top + scalar)
                        points(1) = New Point(rect.Left, rect.Bottom - scalar)
                        points(2) = New Point(rect.MidX, rect.Bottom)
                        points(3) = New Point(rect.Right, rect.Bottom - scalar)
                        points(4) = New Point(rect.Right, rect.Top + scalar)
                        points(5) = New Point(rect.MidX, rect.Top)
                    Case PointerStyles.LeftTriangle
                        ReDim points(2)
                        points(0) = New Point(rect.Left, rect.MidY)
                        points(1) = New Point(rect.Right, rect.Bottom)
                        points(2) = New Point(rect.Right, rect.Top)
                    Case PointerStyles.Rectangle
                        ReDim points(3)
                        points(0) = New Point(rect.Left, rect.Bottom)
                        points(1) = New Point(rect.Right, rect.Bottom)
                        points(2) = New Point(rect.Right, rect.Top)
                        points(3) = New Point(rect.Left, rect.Top)
                    Case PointerStyles.RightTriangle
                        ReDim points(2)
                        points(0) = New Point(rect.Left, rect.Top)
                        points(1) = New Point(rect.Left, rect.Bottom)
                        points(2) = New Point(rect.Right, rect.MidY)
                    Case PointerStyles.SmallDot
                        ' The dot is centered in the bitmap rather than in rect. For example, in a
                        ' 10 x 8 bitmap the 2 x 2 dot lands at (4, 3).
                        rect.Size = New Size(2, 2)
                        rect.X = (image.Width - rect.Width) * 0.5    ' center rect
                        rect.Y = (image.Height - rect.Height) * 0.5
                        closed = True
                    Case PointerStyles.Star
                        g.DrawLine(pen, rect.Left, rect.MidY, rect.Right, rect.MidY)
                        g.DrawLine(pen, rect.MidX, rect.Top, rect.MidX, rect.Bottom)
                        g.DrawLine(pen, rect.Left, rect.Bottom, rect.Right, rect.Top)
                        g.DrawLine(pen, rect.Left, rect.Top, rect.Right, rect.Bottom)
                    Case PointerStyles.Triangle
                        ReDim points(2)
                        points(0) = New Point(rect.Left, rect.Bottom)
                        points(1) = New Point(rect.Right, rect.Bottom)
                        points(2) = New Point(rect.MidX, rect.Top)
                    ' This style draws nothing, because closed stays False and points stays
                    ' Nothing.
                    Case PointerStyles.Nothing
                    ' Any style not listed above is drawn as an ellipse that fills the whole rect.
                    Case Else
                        closed = True
                End Select
                If closed Then
                    g.FillEllipse(brush, rect)
                    g.DrawEllipse(pen, rect)
                Else
                    If points IsNot Nothing Then
                        g.FillPolygon(brush, points)
                        g.DrawPolygon(pen, points)
                    End If
                End If
            End Using
        End Using
        Return image
    End Function

    ''' <summary>
    ''' Checks the settings in order and stops at the first difference. Dash style, cap and pattern
    ''' are compared only when styling is on in both the stored and current settings, since a change
    ''' in UseStyling is already caught above.
    ''' </summary>
    Private Function IsPenUpdateNeeded(steemaPen As Steema.TeeChart.Drawing.IChartPen) As Boolean
        Dim result As Boolean = False
        If m_PenWidth <> steemaPen.Width Then
            result = True
        ElseIf m_PenColor <> steemaPen.Color Then
            result = True
        ElseIf m_PenUseStyling <> steemaPen.UseStyling Then
            result = True
        ElseIf m_PenUseStyling Then
            If m_PenDashStyle <> steemaPen.Style Then
                result = True
            ElseIf m_PenDashCap <> steemaPen.DashCap Then
                result = True
            ElseIf Not Utilities.AreEnumerablesEqual(m_PenDashPattern, steemaPen.DashPattern) Then
                result = True
            End If
        End If
        Return result
    End Function

    Private Function IsBrushUpdateNeeded(steemaBrush As Steema.TeeChart.Drawing.IChartBrush) As Boolean
        Dim result As Boolean = False
        If m_BrushColor <> steemaBrush.Color Then result = True
        Return result
    End Function

    ''' <summary>
    ''' The size check uses the same formula as the bitmap dimensions in GetSymbolImage. A change to
    ''' HorizSize or VertSize therefore shows up as a mismatch with the cached colored image.
    ''' </summary>
    Private Function IsPointerUpdateNeeded(steemaPointer As SeriesPointer) As Boolean
        Dim result As Boolean = False
        If m_PointerStyle <> steemaPointer.Style Then
            result = True
        ElseIf m_ColoredImage?.Size <> New Size(steemaPointer.HorizSize * 2 + 2, steemaPointer.VertSize * 2 + 2) Then
            result = True
        ElseIf IsPenUpdateNeeded(steemaPointer.Pen) Then
            result = True
        ElseIf IsBrushUpdateNeeded(steemaPointer.Brush) Then
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Maps TeeChart dash enums to System.Drawing ones by member name. TryParse writes back through
    ''' the property, and when a name has no match it stores the enum's zero value. Both callers
    ''' dispose the returned pen with Using.
    ''' </summary>
    Private Shared Function GetPen(steemaPen As Steema.TeeChart.Drawing.IChartPen) As Pen
        Dim result As Pen = New Pen(steemaPen.Color, steemaPen.Width)
        If steemaPen.UseStyling Then
            Dim style As String = steemaPen.Style.ToString
            System.Enum.TryParse(style, result.DashStyle)
            Dim cap As String = steemaPen.DashCap.ToString
            System.Enum.TryParse(cap, result.DashCap)
            If steemaPen.DashPattern IsNot Nothing Then result.DashPattern = steemaPen.DashPattern
        End If
        Return result
    End Function

    ''' <summary>
    ''' Only the brush color is carried over. The caller disposes the returned brush.
    ''' </summary>
    Private Function GetBrush(steemaBrush As Steema.TeeChart.Drawing.IChartBrush) As Brush
        Dim result As Brush = New SolidBrush(steemaBrush.Color)
        Return result
    End Function

End Class
End Namespace
