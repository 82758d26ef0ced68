' Stand-in for Syncfusion.WinForms.ListView.SfComboBox (with its enums, events, Core.Enums.PopupRelativeAlignment and
' Syncfusion.DataSource sort descriptors): a read-only text box showing the checked items, and a drop-down list of
' the data source's items (check boxes in multi-selection mode), sorted by the list view's sort descriptors.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Syncfusion.WinForms.ListView.Enums
Imports Syncfusion.WinForms.ListView.Events

Namespace Syncfusion.DataSource

    Public Enum ListSortDirection
        Ascending
        Descending
    End Enum

    Public Class SortDescriptor
        Public Property PropertyName As String
        Public Property Direction As ListSortDirection
    End Class

End Namespace

Namespace Syncfusion.WinForms.Core.Enums

    Public Enum PopupRelativeAlignment
        TopLeft
        TopRight
        BottomLeft
        BottomRight
    End Enum

End Namespace

Namespace Syncfusion.WinForms.ListView.Enums

    Public Enum ComboBoxMode
        SingleSelection
        MultiSelection
    End Enum

End Namespace

Namespace Syncfusion.WinForms.ListView.Events

    Public Class DropDownClosedEventArgs
        Inherits EventArgs
    End Class

End Namespace

Namespace Syncfusion.WinForms.ListView

    ''' <summary>The list shown in the drop-down; its View holds the sort descriptors.</summary>
    Public Class SfListView
        Public ReadOnly Property View As New ItemsView

        Public Class ItemsView
            Public ReadOnly Property SortDescriptors As New List(Of Syncfusion.DataSource.SortDescriptor)
        End Class
    End Class

    Public Class SfComboBox
        Inherits Control
        Implements ISupportInitialize

        Private Const SelectAllText As String = "(Select All)"
        ''' <summary>
        ''' ThemeName is only stored; nothing in this stub reads it, so no theme is ever applied,
        ''' unlike Syncfusion, where the control draws itself with the named theme once that theme
        ''' is loaded.
        ''' </summary>
        Private ReadOnly m_TextBox As New TextBox With {.ReadOnly = True, .Dock = DockStyle.Fill, .BackColor = SystemColors.Window}
        Private ReadOnly m_Button As New Button With {.Text = "▾", .Dock = DockStyle.Right, .Width = 22, .FlatStyle = FlatStyle.Flat, .TabStop = False}
        Private ReadOnly m_ToolTip As New ToolTip
        Private m_DataSource As Object
        Private m_DisplayMember As String = ""
        Private m_UpdateCount As Integer

        Public Sub New()
            Controls.Add(m_TextBox)
            Controls.Add(m_Button)
            Size = New Size(200, 23)
            AddHandler m_Button.Click, Sub() ShowDropDown()
            AddHandler m_TextBox.Click, Sub() ShowDropDown()
            AddHandler CheckedItems.CollectionChanged, Sub() UpdateText()
        End Sub

        Public Property ComboBoxMode As ComboBoxMode = ComboBoxMode.SingleSelection
        Public Property AllowSelectAll As Boolean
        Public Property DelimiterChar As String = ","
        Public Property ShowToolTip As Boolean
        Public Property ThemeName As String
        Public Property DropDownPosition As Syncfusion.WinForms.Core.Enums.PopupRelativeAlignment = Syncfusion.WinForms.Core.Enums.PopupRelativeAlignment.BottomLeft
        Public ReadOnly Property DropDownControl As New DropDownSettings
        Public ReadOnly Property DropDownListView As New SfListView
        Public ReadOnly Property Style As New ComboStyle
        Public ReadOnly Property CheckedItems As New ObservableCollection(Of Object)

        Public Event DropDownClosed As EventHandler(Of DropDownClosedEventArgs)

        Public Property DataSource As Object
            Get
                Return m_DataSource
            End Get
            Set(value As Object)
                m_DataSource = value
                UpdateText()
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return m_DisplayMember
            End Get
            Set(value As String)
                m_DisplayMember = If(value, "")
                UpdateText()
            End Set
        End Property

        Public Sub BeginUpdate()
            m_UpdateCount += 1
        End Sub

        Public Sub EndUpdate()
            m_UpdateCount = Math.Max(0, m_UpdateCount - 1)
            UpdateText()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        ''' <summary>The items of the data source, in the order of the sort descriptors.</summary>
        Private Function GetItems() As List(Of Object)
            Dim items As New List(Of Object)
            Dim source = TryCast(m_DataSource, IEnumerable)
            If TypeOf m_DataSource Is IListSource Then source = DirectCast(m_DataSource, IListSource).GetList()
            If source Is Nothing Then Return items
            For Each item In source
                items.Add(item)
            Next
            Dim ordered As IOrderedEnumerable(Of Object) = Nothing
            For Each sd In DropDownListView.View.SortDescriptors
                Dim name = sd.PropertyName
                Dim key As Func(Of Object, Object) = Function(o) GetValue(o, name)
                Dim desc = sd.Direction = Syncfusion.DataSource.ListSortDirection.Descending
                If ordered Is Nothing Then
                    ordered = If(desc, items.OrderByDescending(key, Comparer(Of Object).Default), items.OrderBy(key, Comparer(Of Object).Default))
                Else
                    ordered = If(desc, ordered.ThenByDescending(key, Comparer(Of Object).Default), ordered.ThenBy(key, Comparer(Of Object).Default))
                End If
            Next
            Return If(ordered Is Nothing, items, ordered.ToList())
        End Function

        Private Shared Function GetValue(item As Object, memberName As String) As Object
            If item Is Nothing OrElse String.IsNullOrEmpty(memberName) Then Return item
            Dim prop = TypeDescriptor.GetProperties(item).Find(memberName, True)
            Return If(prop IsNot Nothing, prop.GetValue(item), item)
        End Function

        Private Function GetDisplayText(item As Object) As String
            Return Convert.ToString(GetValue(item, m_DisplayMember))
        End Function

        Private Sub UpdateText()
            If m_UpdateCount > 0 Then Return
            Dim delimiter = If(DelimiterChar, ",")
            m_TextBox.Text = String.Join(delimiter, CheckedItems.Select(Function(i) GetDisplayText(i)))
            If ShowToolTip Then m_ToolTip.SetToolTip(m_TextBox, m_TextBox.Text)
        End Sub

        ''' <summary>Opens the item list below (or above) the box; on closing, the checked items are taken and DropDownClosed is raised.</summary>
        Private Sub ShowDropDown()
            If Not Enabled Then Return
            Dim items = GetItems()
            Dim multi = ComboBoxMode = ComboBoxMode.MultiSelection
            Dim list As ListBox
            If multi Then list = New CheckedListBox With {.CheckOnClick = True} Else list = New ListBox
            list.IntegralHeight = False
            list.Font = Font
            Dim offset = If(multi AndAlso AllowSelectAll, 1, 0)
            If offset = 1 Then list.Items.Add(SelectAllText)
            For Each item In items
                list.Items.Add(GetDisplayText(item))
            Next
            Dim checkList = TryCast(list, CheckedListBox)
            If checkList IsNot Nothing Then
                For i = 0 To items.Count - 1
                    If CheckedItems.Contains(items(i)) Then checkList.SetItemChecked(i + offset, True)
                Next
                If offset = 1 Then checkList.SetItemChecked(0, items.Count > 0 AndAlso checkList.CheckedItems.Count = items.Count)
            Else
                Dim current = items.IndexOf(CheckedItems.FirstOrDefault())
                If current >= 0 Then list.SelectedIndex = current
            End If
            list.Size = New Size(Width, Math.Min(300, Math.Max(1, list.Items.Count) * list.ItemHeight + 6))

            Dim popup As New ToolStripDropDown With {.Padding = Padding.Empty, .AutoClose = True}
            Dim host As New ToolStripControlHost(list) With {.Padding = Padding.Empty, .Margin = Padding.Empty, .AutoSize = False, .Size = list.Size}
            popup.Items.Add(host)
            ' Only an OK button is added, and every way of closing the popup keeps the checks that
            ' were made, so changes cannot be cancelled; in Syncfusion, ShowButtons shows both OK
            ' and Cancel, and Cancel drops the changes.
            If DropDownControl.ShowButtons AndAlso multi Then
                Dim ok As New ToolStripButton("OK")
                AddHandler ok.Click, Sub() popup.Close()
                popup.Items.Add(ok)
            End If

            Dim settingAll = False
            If checkList IsNot Nothing AndAlso offset = 1 Then
                AddHandler checkList.ItemCheck, Sub(s, e)
                                                    If settingAll OrElse e.Index <> 0 Then Return
                                                    settingAll = True
                                                    For i = 1 To checkList.Items.Count - 1
                                                        checkList.SetItemChecked(i, e.NewValue = CheckState.Checked)
                                                    Next
                                                    settingAll = False
                                                End Sub
            End If
            If checkList Is Nothing Then AddHandler list.Click, Sub() popup.Close()

            AddHandler popup.Closed, Sub(s, e)
                                         BeginUpdate()
                                         CheckedItems.Clear()
                                         If checkList IsNot Nothing Then
                                             For i = 0 To items.Count - 1
                                                 If checkList.GetItemChecked(i + offset) Then CheckedItems.Add(items(i))
                                             Next
                                         ElseIf list.SelectedIndex >= 0 Then
                                             CheckedItems.Add(items(list.SelectedIndex))
                                         End If
                                         EndUpdate()
                                         RaiseEvent DropDownClosed(Me, New DropDownClosedEventArgs)
                                         BeginInvoke(New Action(AddressOf popup.Dispose))
                                     End Sub
            ' TopRight is handled like TopLeft, and BottomRight (like any other value) like
            ' BottomLeft, so the list's left edge always lines up with the box; in Syncfusion, the
            ' right-hand values line up the popup's right edge instead.
            Select Case DropDownPosition
                Case Syncfusion.WinForms.Core.Enums.PopupRelativeAlignment.TopLeft, Syncfusion.WinForms.Core.Enums.PopupRelativeAlignment.TopRight
                    popup.Show(Me, New Point(0, -list.Height - 2), ToolStripDropDownDirection.AboveRight)
                Case Else
                    popup.Show(Me, New Point(0, Height))
            End Select
            list.Focus()
        End Sub

        Public Class DropDownSettings
            Public Property ShowButtons As Boolean = True
        End Class

        Public Class ComboStyle
            Public ReadOnly Property TokenStyle As New TokenSettings

            Public Class TokenSettings
                ''' <summary>
                ''' CloseButtonBackColor is stored but never read: the box shows plain delimited
                ''' text and draws no tokens.
                ''' </summary>
                Public Property CloseButtonBackColor As Color
            End Class
        End Class
    End Class

End Namespace
