' Stand-in for Syncfusion.Windows.Forms.Tools status strip, image list and tab control (StatusStripEx,
' StatusStripLabel, StatusStripProgressBar, ImageListAdv, TabControlAdv, TabPageAdv), on the plain Windows Forms
' StatusStrip, ToolStrip items and TabControl.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Syncfusion.Windows.Forms.Tools

    Public Class StatusStripEx
        Inherits StatusStrip
    End Class

    Public Class StatusStripLabel
        Inherits ToolStripStatusLabel
    End Class

    Public Class StatusStripProgressBar
        Inherits ToolStripProgressBar
    End Class

    ''' <summary>Images kept at their own size under string keys.</summary>
    Public Class ImageListAdv
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public ReadOnly Property Images As New ImageCollection

        ''' <summary>The image stored under the key, or Nothing when there is none.</summary>
        Public Function GetImage(key As String) As Image
            Dim img As Image = Nothing
            Images.Items.TryGetValue(key, img)
            Return img
        End Function

        Public Sub ReplaceImage(key As String, newImage As Image)
            Images.Items(key) = newImage
        End Sub

        Public Class ImageCollection
            Friend ReadOnly Items As New Dictionary(Of String, Image)(StringComparer.Ordinal)

            Public Sub Add(key As String, img As Image)
                Items.Add(key, img)
            End Sub

            Public ReadOnly Property Count As Integer
                Get
                    Return Items.Count
                End Get
            End Property
        End Class
    End Class

    Public Enum TabSizeMode
        Normal
        Fixed
        ShrinkToFit
    End Enum

    Public Enum RelativeImageAlignment
        TopLeft
        TopRight
        BottomLeft
        BottomRight
        Center
    End Enum

    ''' <summary>A TabControl whose pages carry their own Image; each tab is drawn with the page image beside its caption.</summary>
    Public Class TabControlAdv
        Inherits TabControl
        Implements ISupportInitialize

        Private ReadOnly m_Images As New ImageList With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(16, 16)}

        Public Sub New()
            ImageList = m_Images
            DrawMode = TabDrawMode.OwnerDrawFixed
            ThemeStyle = New TabControlThemeStyle(Me)
        End Sub

        Private ReadOnly Property IsVertical As Boolean
            Get
                Return Alignment = TabAlignment.Left OrElse Alignment = TabAlignment.Right
            End Get
        End Property

        ''' <summary>Fixed-size tabs are made wide enough for the widest image and caption (written across, also on side tabs).</summary>
        Private Sub UpdateItemSize()
            If MyBase.SizeMode <> System.Windows.Forms.TabSizeMode.Fixed Then Return
            Dim imageSize As Size = m_Images.ImageSize
            Dim textWidth As Integer = 40
            For Each page As TabPage In TabPages
                Dim advPage = TryCast(page, TabPageAdv)
                If advPage IsNot Nothing AndAlso advPage.Image IsNot Nothing Then imageSize = advPage.ImageSize
                If IsTabTextVisible Then textWidth = Math.Max(textWidth, TextRenderer.MeasureText(page.Text, Font).Width)
            Next
            Dim across As Integer = imageSize.Width + textWidth + 2 * Padding.X + 8
            Dim along As Integer = Math.Max(imageSize.Height, Font.Height) + 2 * Padding.Y + 4
            ItemSize = If(IsVertical, New Size(along, across), New Size(across, along))
        End Sub

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            MyBase.OnDrawItem(e)
            If e.Index < 0 OrElse e.Index >= TabPages.Count Then Return
            Dim page = TabPages(e.Index)
            Dim selected = e.Index = SelectedIndex
            Dim bounds = e.Bounds
            e.Graphics.FillRectangle(If(selected, SystemBrushes.Window, SystemBrushes.Control), bounds)
            Dim textLeft = bounds.Left + Padding.X \ 2
            Dim advPage = TryCast(page, TabPageAdv)
            If advPage IsNot Nothing AndAlso advPage.Image IsNot Nothing Then
                Dim imgSize = advPage.ImageSize
                Dim imgRect As New Rectangle(textLeft, bounds.Top + (bounds.Height - imgSize.Height) \ 2, imgSize.Width, imgSize.Height)
                If selected OrElse Not DisableInactivePageImage Then
                    e.Graphics.DrawImage(advPage.Image, imgRect)
                Else
                    Using scaled As New Bitmap(advPage.Image, imgSize)
                        ControlPaint.DrawImageDisabled(e.Graphics, scaled, imgRect.X, imgRect.Y, SystemColors.Control)
                    End Using
                End If
                textLeft = imgRect.Right + 4
            End If
            If IsTabTextVisible Then
                Using format As New StringFormat With {.Alignment = TextAlignment, .LineAlignment = TextLineAlignment, .Trimming = StringTrimming.EllipsisCharacter}
                    Dim textRect As New RectangleF(textLeft, bounds.Top, Math.Max(1, bounds.Right - textLeft), bounds.Height)
                    Using brush As New SolidBrush(If(selected, SystemColors.ControlText, SystemColors.GrayText))
                        e.Graphics.DrawString(page.Text, If(selected, ThemeStyle.TabStyle.ActiveFont, ThemeStyle.TabStyle.InactiveFont), brush, textRect, format)
                    End Using
                End Using
            End If
            If ShowSeparator Then
                If IsVertical Then
                    e.Graphics.DrawLine(SystemPens.ControlDark, bounds.Left + 2, bounds.Bottom - 1, bounds.Right - 2, bounds.Bottom - 1)
                Else
                    e.Graphics.DrawLine(SystemPens.ControlDark, bounds.Right - 1, bounds.Top + 2, bounds.Right - 1, bounds.Bottom - 2)
                End If
            End If
        End Sub

        Public ReadOnly Property ThemeStyle As TabControlThemeStyle

        ''' <summary>
        ''' BeforeTouchSize, FocusOnTabClick, ImageAlignmentR, ImageOffset and
        ''' RotateTextWhenVertical are stored but never read in this stub: the page image is always
        ''' drawn left of the caption, and side-tab text is never rotated, while in Syncfusion these
        ''' settings move the image and rotate vertical tab text.
        ''' </summary>
        Public Property BeforeTouchSize As Size
        Public Property DisableInactivePageImage As Boolean
        Public Property FocusOnTabClick As Boolean = True
        Public Property ImageAlignmentR As RelativeImageAlignment
        Public Property ImageOffset As Integer
        Public Property IsTabTextVisible As Boolean = True
        Public Property RotateTextWhenVertical As Boolean
        Public Property ShowSeparator As Boolean
        Public Property TextAlignment As StringAlignment = StringAlignment.Center
        Public Property TextLineAlignment As StringAlignment = StringAlignment.Center

        Public Shadows Property SizeMode As TabSizeMode
            Get
                Select Case MyBase.SizeMode
                    Case System.Windows.Forms.TabSizeMode.Fixed : Return TabSizeMode.Fixed
                    Case System.Windows.Forms.TabSizeMode.FillToRight : Return TabSizeMode.ShrinkToFit
                    Case Else : Return TabSizeMode.Normal
                End Select
            End Get
            Set(value As TabSizeMode)
                Select Case value
                    Case TabSizeMode.Fixed : MyBase.SizeMode = System.Windows.Forms.TabSizeMode.Fixed : UpdateItemSize()
                    ' ShrinkToFit becomes FillToRight, which in Windows Forms only widens tabs to
                    ' fill a row when Multiline is on; Syncfusion's ShrinkToFit instead narrows
                    ' the tabs so they all fit in the control's width.
                    Case TabSizeMode.ShrinkToFit : MyBase.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
                    Case Else : MyBase.SizeMode = System.Windows.Forms.TabSizeMode.Normal
                End Select
            End Set
        End Property

        Public Shadows Property SelectedTab As TabPageAdv
            Get
                Return TryCast(MyBase.SelectedTab, TabPageAdv)
            End Get
            Set(value As TabPageAdv)
                MyBase.SelectedTab = value
            End Set
        End Property

        ''' <summary>Puts a page's image in the tab image list (under the page's own key) so the tab shows it.</summary>
        Friend Sub ShowPageImage(page As TabPageAdv)
            Dim key = "page" & page.GetHashCode().ToString()
            If m_Images.Images.ContainsKey(key) Then m_Images.Images.RemoveByKey(key)
            If page.Image IsNot Nothing Then
                If page.ImageSize.Width > m_Images.ImageSize.Width AndAlso m_Images.Images.Count = 0 Then m_Images.ImageSize = page.ImageSize
                m_Images.Images.Add(key, page.Image)
                page.ImageKey = key
            Else
                page.ImageKey = Nothing
            End If
            UpdateItemSize()
            Invalidate()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim page = TryCast(e.Control, TabPageAdv)
            If page IsNot Nothing Then ShowPageImage(page)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub

        Public Class TabControlThemeStyle
            Public Sub New(owner As TabControlAdv)
                TabStyle = New TabFonts(owner)
            End Sub

            Public ReadOnly Property TabStyle As TabFonts
            Public ReadOnly Property PrimitiveButtonStyle As New PrimitiveButtons

            Public Class TabFonts
                Private ReadOnly m_Owner As TabControlAdv

                Friend Sub New(owner As TabControlAdv)
                    m_Owner = owner
                End Sub

                Private m_ActiveFont As Font
                Private m_InactiveFont As Font

                Public Property ActiveFont As Font
                    Get
                        Return If(m_ActiveFont, m_Owner.Font)
                    End Get
                    Set(value As Font)
                        m_ActiveFont = value
                        m_Owner.Invalidate()
                    End Set
                End Property

                Public Property InactiveFont As Font
                    Get
                        Return If(m_InactiveFont, m_Owner.Font)
                    End Get
                    Set(value As Font)
                        m_InactiveFont = value
                        m_Owner.Invalidate()
                    End Set
                End Property
            End Class

            Public Class PrimitiveButtons
                ''' <summary>
                ''' DisabledNextPageImage is stored but never used; the scroll buttons stay the
                ''' plain TabControl ones.
                ''' </summary>
                Public Property DisabledNextPageImage As Image
            End Class
        End Class
    End Class

    ''' <summary>A TabPage with an Image shown on its tab.</summary>
    Public Class TabPageAdv
        Inherits TabPage

        Private m_Image As Image

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            MyBase.New(text)
        End Sub

        Public Property Image As Image
            Get
                Return m_Image
            End Get
            Set(value As Image)
                m_Image = value
                Dim owner = TryCast(Parent, TabControlAdv)
                If owner IsNot Nothing Then owner.ShowPageImage(Me)
            End Set
        End Property

        Public Property ImageSize As Size = New Size(16, 16)
    End Class

End Namespace
