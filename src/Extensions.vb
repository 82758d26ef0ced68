''' <summary>
''' Extension methods on Windows Forms controls and strings used by the forms.
''' </summary>
Public Module Extensions

    ''' <summary>
    ''' Fills the combo box with the names given: the existing items are removed first when asked,
    ''' a blank first item is added when asked, and the names are sorted when asked.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub AddItems(TheComboBox As ComboBox, Names As IEnumerable(Of String), ClearExisting As Boolean, AddBlankItem As Boolean, SortNames As Boolean)
        Dim NamesToAdd As List(Of String) = Names.ToList
        If SortNames Then NamesToAdd.Sort(StringComparer.CurrentCultureIgnoreCase)
        TheComboBox.BeginUpdate()
        If ClearExisting Then TheComboBox.Items.Clear()
        If AddBlankItem Then TheComboBox.Items.Add("")
        TheComboBox.Items.AddRange(NamesToAdd.ToArray)
        TheComboBox.EndUpdate()
        ResizeDropDownWidthToFitItems(TheComboBox)
    End Sub

    ''' <summary>
    ''' Widens the drop-down list (never narrower than the box) so that its longest item shows whole.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub ResizeDropDownWidthToFitItems(TheComboBox As ComboBox)
        Dim Widest As Integer = TheComboBox.Width
        Dim ScrollBarWidth As Integer = If(TheComboBox.Items.Count > TheComboBox.MaxDropDownItems, SystemInformation.VerticalScrollBarWidth, 0)
        For Each Item As Object In TheComboBox.Items
            Dim ItemWidth As Integer = TextRenderer.MeasureText(TheComboBox.GetItemText(Item), TheComboBox.Font).Width + ScrollBarWidth
            If ItemWidth > Widest Then Widest = ItemWidth
        Next
        TheComboBox.DropDownWidth = Widest
    End Sub

    ''' <summary>
    ''' Appends the items joined by the separator, ItemsPerLine to a line (0: all on one line), each
    ''' line starting with LinePrefix. With MaxItems above 0, only that many are listed and the rest
    ''' are counted.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub AppendGroupedList(Builder As Text.StringBuilder, Separator As String, Items As IEnumerable(Of String), ItemsPerLine As Integer, MaxItems As Integer, LinePrefix As String)
        Dim AllItems As List(Of String) = Items.ToList
        Dim Listed As List(Of String) = If(MaxItems > 0, AllItems.Take(MaxItems).ToList, AllItems)
        Dim PerLine As Integer = If(ItemsPerLine > 0, ItemsPerLine, Math.Max(Listed.Count, 1))
        For i = 0 To Listed.Count - 1 Step PerLine
            Builder.Append(LinePrefix).Append(String.Join(Separator, Listed.Skip(i).Take(PerLine)))
            If i + PerLine < Listed.Count Then Builder.AppendLine(Separator.TrimEnd)
        Next
        If AllItems.Count > Listed.Count Then
            Builder.AppendLine()
            Builder.Append(LinePrefix).Append("... and " & (AllItems.Count - Listed.Count).ToString & " more")
        End If
    End Sub

    ''' <summary>
    ''' Every control of the given type within the container, at any depth.
    ''' </summary>
    Public Function GetControls(Container As Control, ControlType As Type) As List(Of Control)
        Dim Found As New List(Of Control)
        For Each Child As Control In Container.Controls
            If ControlType.IsInstanceOfType(Child) Then Found.Add(Child)
            Found.AddRange(GetControls(Child, ControlType))
        Next
        Return Found
    End Function

    ''' <summary>
    ''' Sets Enabled on every control within the container, at any depth (not on the container).
    ''' </summary>
    Public Sub ToggleControls(Container As Control, Enable As Boolean)
        For Each Child As Control In Container.Controls
            Child.Enabled = Enable
            ToggleControls(Child, Enable)
        Next
    End Sub

    ''' <summary>
    ''' Moves the item (its first occurrence) to the given index of the list.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub Move(Of T)(List As List(Of T), Item As T, NewIndex As Integer)
        List.Remove(Item)
        List.Insert(NewIndex, Item)
    End Sub

End Module
