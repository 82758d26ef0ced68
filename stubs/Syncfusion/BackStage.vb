' Stand-in for Syncfusion.Windows.Forms backstage and skins (BackStageView, BackStage, BackStageTab,
' BackStageSeparator, SkinManager): the backstage is a plain control that covers its form, with a column of
' tab buttons on the left and the selected tab's page on the right.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

Namespace Syncfusion.Windows.Forms

    ''' <summary>Shows and hides a BackStage over its host form.</summary>
    Public Class BackStageView
        Inherits Component

        Private m_BackStage As BackStage
        Private m_HostControl As Control

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public Property BackStage As BackStage
            Get
                Return m_BackStage
            End Get
            Set(value As BackStage)
                m_BackStage = value
                If value IsNot Nothing Then
                    value.View = Me
                    value.Visible = False
                End If
            End Set
        End Property

        Public Property HostForm As Form

        ''' <summary>The ribbon whose menu button opens this backstage.</summary>
        Public Property HostControl As Control
            Get
                Return m_HostControl
            End Get
            Set(value As Control)
                m_HostControl = value
                Dim ribbon = TryCast(value, Syncfusion.Windows.Forms.Tools.RibbonControlAdv)
                If ribbon IsNot Nothing Then ribbon.AttachBackStage(Me)
            End Set
        End Property

        Public ReadOnly Property IsVisible As Boolean
            Get
                Return m_BackStage IsNot Nothing AndAlso m_BackStage.Visible
            End Get
        End Property

        Public Sub ShowBackStage()
            If m_BackStage Is Nothing Then Return
            Dim host As Form = If(HostForm, m_HostControl?.FindForm())
            If host IsNot Nothing AndAlso m_BackStage.Parent IsNot host Then m_BackStage.Parent = host
            m_BackStage.Dock = DockStyle.Fill
            m_BackStage.Visible = True
            m_BackStage.BringToFront()
            If m_BackStage.SelectedTab Is Nothing Then m_BackStage.SelectedTab = m_BackStage.Tabs.FirstOrDefault()
        End Sub

        Public Sub HideBackStage()
            If m_BackStage IsNot Nothing Then m_BackStage.Visible = False
        End Sub
    End Class

    ''' <summary>The backstage page: a button column with a back button, separators and one button per tab; the selected tab fills the rest.</summary>
    Public Class BackStage
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_Column As New FlowLayoutPanel With {.Dock = DockStyle.Left, .Width = 150, .FlowDirection = FlowDirection.TopDown,
                                                                .WrapContents = False, .BackColor = SystemColors.ControlDark}
        Private ReadOnly m_Buttons As New Dictionary(Of BackStageTab, Button)
        Private m_SelectedTab As BackStageTab
        Friend View As BackStageView
        Friend ReadOnly Tabs As New List(Of BackStageTab)

        Public Sub New()
            BackColor = SystemColors.Window
            Dim back As New Button With {.Text = "◀", .FlatStyle = FlatStyle.Flat, .Width = 40, .Height = 32}
            back.FlatAppearance.BorderSize = 0
            AddHandler back.Click, Sub() View?.HideBackStage()
            m_Column.Controls.Add(back)
            Controls.Add(m_Column)
        End Sub

        Public Event SelectedIndexChanged As EventHandler

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub

        Public Property SelectedTab As BackStageTab
            Get
                Return m_SelectedTab
            End Get
            Set(value As BackStageTab)
                If value Is m_SelectedTab Then Return
                m_SelectedTab = value
                For Each kvp In m_Buttons
                    kvp.Key.Visible = kvp.Key Is value
                    kvp.Value.BackColor = If(kvp.Key Is value, SystemColors.Highlight, m_Column.BackColor)
                    kvp.Value.ForeColor = If(kvp.Key Is value, SystemColors.HighlightText, SystemColors.ControlText)
                Next
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim tab = TryCast(e.Control, BackStageTab)
            If tab IsNot Nothing AndAlso Not m_Buttons.ContainsKey(tab) Then
                Dim b As New Button With {.Text = tab.Text, .FlatStyle = FlatStyle.Flat, .Width = m_Column.Width - 6, .Height = 32,
                                          .TextAlign = ContentAlignment.MiddleLeft, .Font = Font}
                b.FlatAppearance.BorderSize = 0
                AddHandler b.Click, Sub() SelectedTab = tab
                AddHandler tab.TextChanged, Sub() b.Text = tab.Text
                m_Buttons.Add(tab, b)
                Tabs.Add(tab)
                m_Column.Controls.Add(b)
                tab.Dock = DockStyle.Fill
                tab.Visible = tab Is m_SelectedTab
                tab.BringToFront()
            ElseIf TypeOf e.Control Is BackStageSeparator Then
                e.Control.Visible = False
                m_Column.Controls.Add(New Label With {.BorderStyle = BorderStyle.Fixed3D, .Height = 2, .Width = m_Column.Width - 12, .Margin = New Padding(6, 6, 6, 6)})
            End If
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            For Each b In m_Buttons.Values
                b.Font = Font
            Next
        End Sub
    End Class

    ''' <summary>One backstage page; its Text is the caption of its button.</summary>
    Public Class BackStageTab
        Inherits ScrollableControl

        Public Sub New()
            AutoScroll = True
        End Sub
    End Class

    ''' <summary>Marks a line between backstage buttons.</summary>
    Public Class BackStageSeparator
        Inherits Control
    End Class

    ''' <summary>Skins: SetVisualStyle gives the theme name to every control below that has a ThemeName property, and runs
    ''' the Public Shared Sub Apply(Control) of the type named as the theme (full name) in a loaded skin assembly, if there is one.</summary>
    Public NotInheritable Class SkinManager

        Private Sub New()
        End Sub

        Private Shared ReadOnly s_Assemblies As New List(Of Assembly)

        Public Shared Property ApplicationVisualTheme As String

        Public Shared Sub LoadAssembly(skinAssembly As Assembly)
            If skinAssembly IsNot Nothing AndAlso Not s_Assemblies.Contains(skinAssembly) Then s_Assemblies.Add(skinAssembly)
        End Sub

        ''' <summary>
        ''' Only the ThemeName properties change unless a loaded assembly holds a type named as the
        ''' theme with a public static Apply(Control). The real SkinManager also restyles controls
        ''' from the skin assemblies that Syncfusion ships.
        ''' </summary>
        Public Shared Sub SetVisualStyle(ctrl As Control, themeName As String)
            If ctrl Is Nothing Then Return
            SetThemeName(ctrl, themeName)
            If String.IsNullOrEmpty(themeName) Then Return
            For Each skinAssembly In s_Assemblies
                Dim skinType = skinAssembly.GetType(themeName, False, True)
                Dim apply = skinType?.GetMethod("Apply", BindingFlags.Public Or BindingFlags.Static, Nothing, New Type() {GetType(Control)}, Nothing)
                If apply IsNot Nothing Then
                    apply.Invoke(Nothing, New Object() {ctrl})
                    Return
                End If
            Next
        End Sub

        Private Shared Sub SetThemeName(ctrl As Control, themeName As String)
            Dim themeProperty = ctrl.GetType().GetProperty("ThemeName", GetType(String))
            If themeProperty IsNot Nothing AndAlso themeProperty.CanWrite Then themeProperty.SetValue(ctrl, themeName, Nothing)
            For Each child As Control In ctrl.Controls
                SetThemeName(child, themeName)
            Next
        End Sub
    End Class

End Namespace
