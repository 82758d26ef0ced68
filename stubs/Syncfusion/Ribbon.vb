' Stand-in for Syncfusion's Windows Forms ribbon (Syncfusion.Windows.Forms.Tools: RibbonForm, RibbonControlAdv,
' ToolStripTabItem, ToolStripEx, ToolStripPanelItem, ToolStripCheckBox), built on plain Windows Forms tool strips:
' a row of tab buttons, the selected tab's panel of groups below it, and a small quick access toolbar.
Imports System.Drawing
Imports System.Windows.Forms
Imports Syncfusion.Runtime.Serialization

Namespace Syncfusion.Windows.Forms.Tools

    ''' <summary>A plain Form that hosts a ribbon.</summary>
    Public Class RibbonForm
        Inherits Form

        Public Property EnableAeroTheme As Boolean

        Public Property ShowApplicationIcon As Boolean
            Get
                Return ShowIcon
            End Get
            Set(value As Boolean)
                ShowIcon = value
            End Set
        End Property
    End Class

    ''' <summary>The ribbon: menu button and quick access toolbar, the tab row (Header), and the selected tab's panel.</summary>
    Public Class RibbonControlAdv
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly m_TopStrip As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
        Private ReadOnly m_MenuButton As New ToolStripButton("File")
        Private ReadOnly m_Header As New RibbonHeader(Me)
        Private ReadOnly m_Content As New Control With {.Dock = DockStyle.Fill}
        Private ReadOnly m_QuickItems As New List(Of ToolStripItem)
        Private m_SelectedTab As ToolStripTabItem
        Private m_MenuButtonEnabled As Boolean = True
        Private m_MenuButtonWidth As Integer = 56
        Friend m_BackStageView As Syncfusion.Windows.Forms.BackStageView

        Public Sub New()
            Dock = DockStyle.Top
            Height = 150
            m_TopStrip.Items.Add(m_MenuButton)
            AddHandler m_MenuButton.Click, Sub() If m_BackStageView IsNot Nothing Then m_BackStageView.ShowBackStage()
            Controls.Add(m_Content)
            Controls.Add(m_Header)
            Controls.Add(m_TopStrip)
            ThemeStyle = New RibbonThemeStyle(Me)
            UpdateTopStrip()
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            ResumeLayout()
        End Sub

        Public ReadOnly Property Header As RibbonHeader
            Get
                Return m_Header
            End Get
        End Property

        Public ReadOnly Property ThemeStyle As RibbonThemeStyle

        Public Property TitleFont As Font = SystemFonts.CaptionFont

        Public Property MenuButtonEnabled As Boolean
            Get
                Return m_MenuButtonEnabled
            End Get
            Set(value As Boolean)
                m_MenuButtonEnabled = value
                UpdateTopStrip()
            End Set
        End Property

        Public Property MenuButtonWidth As Integer
            Get
                Return m_MenuButtonWidth
            End Get
            Set(value As Integer)
                m_MenuButtonWidth = value
                m_MenuButton.AutoSize = False
                m_MenuButton.Width = Math.Max(value, 1)
                UpdateTopStrip()
            End Set
        End Property

        ''' <summary>The tab whose groups are shown; setting it swaps the panel shown below the tab row.</summary>
        Public Property SelectedTab As ToolStripTabItem
            Get
                Return m_SelectedTab
            End Get
            Set(value As ToolStripTabItem)
                If value Is m_SelectedTab Then Return
                m_SelectedTab = value
                m_Content.SuspendLayout()
                m_Content.Controls.Clear()
                For Each item As ToolStripItem In m_Header.Items
                    Dim tabItem = TryCast(item, ToolStripTabItem)
                    If tabItem IsNot Nothing Then tabItem.Checked = tabItem Is value
                Next
                If value IsNot Nothing Then m_Content.Controls.Add(value.Panel)
                m_Content.ResumeLayout()
                ' Groups were laid out while their tab was hidden; lay their items out again at the size they have now.
                If value IsNot Nothing Then
                    For Each group As Control In value.Panel.Controls
                        group.PerformLayout()
                    Next
                End If
            End Set
        End Property

        ''' <summary>The menu button shows only when enabled, wider than a sliver and tied to a backstage; the strip also shows when the quick access toolbar holds items.</summary>
        Private Sub UpdateTopStrip()
            Dim showMenuButton = m_MenuButtonEnabled AndAlso m_MenuButtonWidth > 1 AndAlso m_BackStageView IsNot Nothing
            m_MenuButton.Visible = showMenuButton
            m_TopStrip.Visible = showMenuButton OrElse m_QuickItems.Count > 0
        End Sub

        Friend Sub AttachBackStage(view As Syncfusion.Windows.Forms.BackStageView)
            m_BackStageView = view
            UpdateTopStrip()
        End Sub

#Region "Quick access toolbar"

        ''' <summary>Every item on every tab (inside groups and panel items), for finding items by name.</summary>
        Private Iterator Function AllRibbonItems() As IEnumerable(Of ToolStripItem)
            For Each tabObj As ToolStripItem In m_Header.Items
                Dim tabItem = TryCast(tabObj, ToolStripTabItem)
                If tabItem Is Nothing Then Continue For
                For Each group As Control In tabItem.Panel.Controls
                    Dim strip = TryCast(group, ToolStrip)
                    If strip Is Nothing Then Continue For
                    For Each item As ToolStripItem In strip.Items
                        Yield item
                        Dim panelItem = TryCast(item, ToolStripPanelItem)
                        If panelItem IsNot Nothing Then
                            For Each subItem As ToolStripItem In panelItem.Items
                                Yield subItem
                            Next
                        End If
                    Next
                Next
            Next
        End Function

        ''' <summary>Adds a button to the quick access toolbar that clicks the given ribbon item.</summary>
        Public Sub AddToQuickAccess(item As ToolStripItem)
            If item Is Nothing OrElse String.IsNullOrEmpty(item.Name) Then Return
            If m_QuickItems.Any(Function(q) q.Name = item.Name) Then Return
            Dim quick As New ToolStripButton(item.Text, item.Image, Sub(s, e) ClickRibbonItem(item, DirectCast(s, ToolStripItem))) With {
                .Name = item.Name, .ToolTipText = item.Text,
                .DisplayStyle = If(item.Image Is Nothing, ToolStripItemDisplayStyle.Text, ToolStripItemDisplayStyle.Image)}
            AddHandler quick.MouseUp, Sub(s, e)
                                          If e.Button <> MouseButtons.Right Then Return
                                          Dim menu As New ContextMenuStrip
                                          menu.Items.Add("Remove from Quick Access Toolbar", Nothing, Sub() RemoveFromQuickAccess(quick))
                                          menu.Show(Cursor.Position)
                                      End Sub
            m_QuickItems.Add(quick)
            m_TopStrip.Items.Add(quick)
            UpdateTopStrip()
        End Sub

        ''' <summary>Does what clicking the ribbon item does: a split button's button part is clicked, a drop-down button's items are offered under the quick button.</summary>
        Private Shared Sub ClickRibbonItem(item As ToolStripItem, quick As ToolStripItem)
            Dim splitButton = TryCast(item, ToolStripSplitButton)
            Dim dropDownItem = TryCast(item, ToolStripDropDownItem)
            If splitButton IsNot Nothing Then
                splitButton.PerformButtonClick()
            ElseIf dropDownItem IsNot Nothing AndAlso dropDownItem.HasDropDownItems Then
                Dim menu As New ContextMenuStrip
                For Each subItem As ToolStripItem In dropDownItem.DropDownItems
                    Dim original = subItem
                    If TypeOf original Is ToolStripSeparator Then
                        menu.Items.Add(New ToolStripSeparator)
                    Else
                        menu.Items.Add(original.Text, original.Image, Sub() original.PerformClick()).Enabled = original.Enabled
                    End If
                Next
                menu.Show(quick.Owner, New Point(quick.Bounds.Left, quick.Bounds.Bottom))
            Else
                item.PerformClick()
            End If
        End Sub

        Private Sub RemoveFromQuickAccess(quick As ToolStripItem)
            m_QuickItems.Remove(quick)
            m_TopStrip.Items.Remove(quick)
            UpdateTopStrip()
        End Sub

        Friend Sub OfferQuickAccessMenu(item As ToolStripItem)
            Dim menu As New ContextMenuStrip
            menu.Items.Add("Add to Quick Access Toolbar", Nothing, Sub() AddToQuickAccess(item))
            menu.Show(Cursor.Position)
        End Sub

#End Region

#Region "State"

        Private Const QATKey As String = "RibbonControlAdv.QuickAccessItems"
        Private Const TabKey As String = "RibbonControlAdv.SelectedTab"

        ''' <summary>Stores the names of the quick access items (and the selected tab) in the serializer.</summary>
        Public Sub SaveState(serializer As AppStateSerializer, options As SerializationOptions)
            If options Is Nothing Then options = New SerializationOptions
            If options.SerializeQATItems Then serializer.SerializeObject(QATKey, String.Join(";", m_QuickItems.Select(Function(q) q.Name)))
            If options.SerializeTabItems AndAlso m_SelectedTab IsNot Nothing Then serializer.SerializeObject(TabKey, m_SelectedTab.Name)
        End Sub

        ''' <summary>Rebuilds the quick access toolbar (and the selected tab) from names read by the serializer.</summary>
        Public Sub LoadState(serializer As AppStateSerializer, options As DeserializationOptions)
            If options Is Nothing Then options = New DeserializationOptions
            If options.DeserializeQATItems Then
                Dim names = TryCast(serializer.DeserializeObject(QATKey), String)
                If names IsNot Nothing Then
                    For Each quick In m_QuickItems.ToList
                        RemoveFromQuickAccess(quick)
                    Next
                    Dim items = AllRibbonItems().ToList
                    For Each itemName In names.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                        AddToQuickAccess(items.FirstOrDefault(Function(i) i.Name = itemName))
                    Next
                End If
            End If
            If options.DeserializeTabItems Then
                Dim tabName = TryCast(serializer.DeserializeObject(TabKey), String)
                Dim tabItem = m_Header.Items.OfType(Of ToolStripTabItem).FirstOrDefault(Function(t) t.Name = tabName)
                If tabItem IsNot Nothing Then SelectedTab = tabItem
            End If
        End Sub

        Public Class SerializationOptions
            Public Property SerializeTabItems As Boolean = True
            Public Property SerializeQATItems As Boolean = True
        End Class

        Public Class DeserializationOptions
            Public Property DeserializeTabItems As Boolean = True
            Public Property DeserializeQATItems As Boolean = True
        End Class

#End Region

        ''' <summary>Fonts of the ribbon's parts; TabFont is the tab row's font, BackStageStyle fonts go to the backstage.</summary>
        Public Class RibbonThemeStyle
            Private ReadOnly m_Owner As RibbonControlAdv

            Friend Sub New(owner As RibbonControlAdv)
                m_Owner = owner
                BackStageStyle = New BackStageFonts(owner)
            End Sub

            Public Property ContextMenuItemFont As Font = SystemFonts.MenuFont
            Public Property ContextMenuHeaderFont As Font = SystemFonts.MenuFont
            Public Property TitleBarFont As Font = SystemFonts.CaptionFont

            Public Property TabFont As Font
                Get
                    Return m_Owner.m_Header.Font
                End Get
                Set(value As Font)
                    m_Owner.m_Header.Font = value
                End Set
            End Property

            Public ReadOnly Property BackStageStyle As BackStageFonts
            Public ReadOnly Property MoreCommandsStyle As New MoreCommandsFonts

            Public Class BackStageFonts
                Private ReadOnly m_Owner As RibbonControlAdv

                Friend Sub New(owner As RibbonControlAdv)
                    m_Owner = owner
                End Sub

                Public Property ItemFont As Font
                    Get
                        Dim bs = m_Owner.m_BackStageView?.BackStage
                        Return If(bs IsNot Nothing, bs.Font, SystemFonts.MenuFont)
                    End Get
                    Set(value As Font)
                        Dim bs = m_Owner.m_BackStageView?.BackStage
                        If bs IsNot Nothing Then bs.Font = value
                    End Set
                End Property

                Public Property TitleBarFont As Font = SystemFonts.CaptionFont
            End Class

            Public Class MoreCommandsFonts
                Public Property ItemFont As Font = SystemFonts.MenuFont
            End Class
        End Class
    End Class

    ''' <summary>The row of tab buttons; MainItems holds the ToolStripTabItems.</summary>
    Public Class RibbonHeader
        Inherits ToolStrip

        Friend ReadOnly Ribbon As RibbonControlAdv

        Friend Sub New(owner As RibbonControlAdv)
            MyBase.New(New ToolStripItem() {})
            Ribbon = owner
            Dock = DockStyle.Top
            GripStyle = ToolStripGripStyle.Hidden
        End Sub

        Public ReadOnly Property MainItems As ToolStripItemCollection
            Get
                Return Items
            End Get
        End Property

        Public Sub AddMainItem(tabItem As ToolStripTabItem)
            Items.Add(tabItem)
            If Ribbon.SelectedTab Is Nothing Then Ribbon.SelectedTab = tabItem
        End Sub
    End Class

    ''' <summary>One ribbon tab: a button in the tab row and the panel of groups (ToolStripEx) it shows when selected.</summary>
    Public Class ToolStripTabItem
        Inherits ToolStripButton

        Private ReadOnly m_Panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False, .AutoScroll = True}

        Public ReadOnly Property Panel As FlowLayoutPanel
            Get
                Return m_Panel
            End Get
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            Dim header = TryCast(Owner, RibbonHeader)
            If header IsNot Nothing Then header.Ribbon.SelectedTab = Me
        End Sub

        ''' <summary>The tab owns its panel of groups, which sits outside the form while another tab is selected.</summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then m_Panel.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A ribbon group: a tool strip with its caption drawn underneath and an optional launcher in the corner.</summary>
    Public Class ToolStripEx
        Inherits ToolStrip

        Private Const CaptionHeight As Integer = 18
        ' Groups are at least as tall as three stacked small buttons, so the groups of a tab line up.
        Private Const MinItemRows As Integer = 3

        Public Sub New()
            MyBase.New(New ToolStripItem() {})
            GripStyle = ToolStripGripStyle.Hidden
            Dock = DockStyle.None
            AutoSize = True
            CanOverflow = False ' a group is as wide as its items; the tab's panel scrolls instead
            Padding = New Padding(2, 2, 2, CaptionHeight)
            ThemeStyle = New ToolStripExThemeStyle(Me)
        End Sub

        Public ReadOnly Property ThemeStyle As ToolStripExThemeStyle

        Public Property ShowLauncher As Boolean

        Public Event LauncherClick As EventHandler

        ''' <summary>As tall as the tallest item (a panel item's stacked column), at least three rows, plus the caption row.</summary>
        Public Overrides Function GetPreferredSize(proposedSize As Size) As Size
            Dim preferred = MyBase.GetPreferredSize(proposedSize)
            Dim itemHeight = MinItemRows * (Font.Height + 8)
            For Each item As ToolStripItem In Items
                If item.Available Then itemHeight = Math.Max(itemHeight, item.GetPreferredSize(Size.Empty).Height + item.Margin.Vertical)
            Next
            Return New Size(preferred.Width, itemHeight + Padding.Vertical)
        End Function

        Private ReadOnly Property LauncherBounds As Rectangle
            Get
                Return New Rectangle(Width - CaptionHeight, Height - CaptionHeight, CaptionHeight - 2, CaptionHeight - 2)
            End Get
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim captionRect As New Rectangle(0, Height - CaptionHeight, Width - If(ShowLauncher, CaptionHeight, 0), CaptionHeight)
            TextRenderer.DrawText(e.Graphics, Text, Font, captionRect, SystemColors.GrayText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            If ShowLauncher Then
                Dim r = LauncherBounds
                e.Graphics.DrawRectangle(SystemPens.GrayText, r.X + 3, r.Y + 3, r.Width - 7, r.Height - 7)
                e.Graphics.DrawLine(SystemPens.ControlText, r.X + 7, r.Y + 7, r.Right - 4, r.Bottom - 4)
            End If
            e.Graphics.DrawLine(SystemPens.ControlLight, Width - 1, 2, Width - 1, Height - 2)
        End Sub

        Protected Overrides Sub OnMouseUp(mea As MouseEventArgs)
            MyBase.OnMouseUp(mea)
            If mea.Button = MouseButtons.Left AndAlso ShowLauncher AndAlso LauncherBounds.Contains(mea.Location) Then
                RaiseEvent LauncherClick(Me, EventArgs.Empty)
            ElseIf mea.Button = MouseButtons.Right Then
                Dim item = GetItemAt(mea.Location)
                Dim panelItem = TryCast(item, ToolStripPanelItem)
                If panelItem IsNot Nothing Then item = panelItem.ItemAt(PointToScreen(mea.Location))
                Dim ribbon = FindRibbon()
                If item IsNot Nothing AndAlso ribbon IsNot Nothing Then ribbon.OfferQuickAccessMenu(item)
            End If
        End Sub

        Friend Function FindRibbon() As RibbonControlAdv
            Dim c As Control = Parent
            While c IsNot Nothing AndAlso TypeOf c IsNot RibbonControlAdv
                c = c.Parent
            End While
            If c IsNot Nothing Then Return DirectCast(c, RibbonControlAdv)
            ' A group on a tab that is not selected has no parent chain to the ribbon.
            Return Nothing
        End Function

        Public Class ToolStripExThemeStyle
            Private ReadOnly m_Owner As ToolStripEx

            Friend Sub New(owner As ToolStripEx)
                m_Owner = owner
            End Sub

            Public Property ItemFont As Font
                Get
                    Return m_Owner.Font
                End Get
                Set(value As Font)
                    m_Owner.Font = value
                End Set
            End Property
        End Class
    End Class

    ''' <summary>Several items stacked in one column of a ribbon group.</summary>
    Public Class ToolStripPanelItem
        Inherits ToolStripControlHost

        Public Sub New()
            MyBase.New(New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.None, .AutoSize = False, .CanOverflow = False,
                                           .LayoutStyle = ToolStripLayoutStyle.Flow, .Renderer = New ColumnRenderer})
            ' A top-down flow that does not wrap: the items stay in one column and never move to an overflow menu.
            With DirectCast(InnerStrip.LayoutSettings, FlowLayoutSettings)
                .FlowDirection = FlowDirection.TopDown
                .WrapContents = False
            End With
            AddHandler InnerStrip.MouseUp, AddressOf InnerStrip_MouseUp
        End Sub

        ''' <summary>The size of the stacked items: the widest item by the sum of the item heights, with margins and padding.</summary>
        Public Overrides Function GetPreferredSize(constrainingSize As Size) As Size
            Dim width = 0, height = 0
            For Each item As ToolStripItem In Items
                If Not item.Available Then Continue For
                Dim itemSize = item.GetPreferredSize(Size.Empty)
                width = Math.Max(width, itemSize.Width + item.Margin.Horizontal)
                height += itemSize.Height + item.Margin.Vertical
            Next
            If width = 0 Then Return Size.Empty
            Return New Size(width + InnerStrip.Padding.Horizontal + Padding.Horizontal, height + InnerStrip.Padding.Vertical + Padding.Vertical)
        End Function

        ''' <summary>Mono's host disposes its control from the finalizer too, laying out a group whose font may be finalized already: only Dispose does here.</summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then MyBase.Dispose(disposing)
        End Sub

        ''' <summary>Draws the stacked column like a group, without a border of its own.</summary>
        Private Class ColumnRenderer
            Inherits ToolStripProfessionalRenderer

            Protected Overrides Sub OnRenderToolStripBorder(e As ToolStripRenderEventArgs)
            End Sub
        End Class

        ''' <summary>The stacked column fills the bounds the group gives this item.</summary>
        Protected Overrides Sub OnBoundsChanged()
            MyBase.OnBoundsChanged()
            InnerStrip.Bounds = New Rectangle(Bounds.X + Padding.Left, Bounds.Y + Padding.Top, Bounds.Width - Padding.Horizontal, Bounds.Height - Padding.Vertical)
        End Sub

        Private ReadOnly Property InnerStrip As ToolStrip
            Get
                Return DirectCast(Control, ToolStrip)
            End Get
        End Property

        Public ReadOnly Property Items As ToolStripItemCollection
            Get
                Return InnerStrip.Items
            End Get
        End Property

        Friend Function ItemAt(screenPoint As Point) As ToolStripItem
            Return InnerStrip.GetItemAt(InnerStrip.PointToClient(screenPoint))
        End Function

        Private Sub InnerStrip_MouseUp(sender As Object, e As MouseEventArgs)
            If e.Button <> MouseButtons.Right Then Return
            Dim group = TryCast(Owner, ToolStripEx)
            Dim ribbon = group?.FindRibbon()
            Dim item = InnerStrip.GetItemAt(e.Location)
            If item IsNot Nothing AndAlso ribbon IsNot Nothing Then ribbon.OfferQuickAccessMenu(item)
        End Sub
    End Class

    ''' <summary>A check box that sits on a tool strip.</summary>
    Public Class ToolStripCheckBox
        Inherits ToolStripControlHost

        Public Sub New()
            MyBase.New(New CheckBox With {.AutoSize = True, .BackColor = Color.Transparent})
            AddHandler CheckBoxControl.CheckedChanged, Sub(s, e) RaiseEvent CheckedChanged(Me, e)
            ' Mono's host doesn't pass on its control's Click: a click on the box (which ticks it) is this item's Click.
            AddHandler CheckBoxControl.Click, Sub(s, e) OnClick(e)
        End Sub

        Private ReadOnly Property CheckBoxControl As CheckBox
            Get
                Return DirectCast(Control, CheckBox)
            End Get
        End Property

        ''' <summary>The check box's own size for its text, so the whole caption shows.</summary>
        Public Overrides Function GetPreferredSize(constrainingSize As Size) As Size
            Return CheckBoxControl.GetPreferredSize(constrainingSize) + Padding.Size
        End Function

        ''' <summary>Mono's host disposes its control from the finalizer too, laying out a group whose font may be finalized already: only Dispose does here.</summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then MyBase.Dispose(disposing)
        End Sub

        ''' <summary>The check box fills the bounds its strip gives this item.</summary>
        Protected Overrides Sub OnBoundsChanged()
            MyBase.OnBoundsChanged()
            CheckBoxControl.Bounds = New Rectangle(Bounds.X + Padding.Left, Bounds.Y + Padding.Top, Bounds.Width - Padding.Horizontal, Bounds.Height - Padding.Vertical)
        End Sub

        Public Property Checked As Boolean
            Get
                Return CheckBoxControl.Checked
            End Get
            Set(value As Boolean)
                CheckBoxControl.Checked = value
            End Set
        End Property

        Public Event CheckedChanged As EventHandler
    End Class

End Namespace
