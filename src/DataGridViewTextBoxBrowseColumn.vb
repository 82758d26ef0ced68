Imports System.Reflection

''' <summary>
''' A text column whose cells carry a small browse button, like EvvezoDropDownBrowseButtonControl
''' does beside its box: the button picks the cell's value from a database, a colour, a shape, a
''' font, a file or a range of an Excel file, as BrowseButtonType says.
''' </summary>
Public Class DataGridViewTextBoxBrowseColumn
    Inherits DataGridViewTextBoxColumn

    ''' <summary>
    ''' Each value picks a branch of Browse; BrowseExcelRange is handled by the Case Else there.
    ''' </summary>
    Public Enum BrowseButtonTypes
        BrowseDatabase
        BrowseColor
        BrowseShape
        BrowseFile
        BrowseExcelRange
        Font
    End Enum

    ''' <summary>
    ''' Settings used by Browse: the database and item type for the database browser, and either one
    ''' Excel file or a column of per-row files for the range prompt.
    ''' </summary>
    Private m_DatabaseAddress As String = ""
    Private m_ItemType As EvvezoBrowser.TypesToOpen = EvvezoBrowser.TypesToOpen.All
    Private m_ExcelFileAddress As String = ""
    ''' <summary>
    ''' When set, this takes precedence over m_ExcelFileAddress, row by row.
    ''' </summary>
    Private m_ColumnWithExcelFileAddresses As DataGridViewColumn

    Public Property BrowseButtonType As BrowseButtonTypes = BrowseButtonTypes.BrowseDatabase

    Public Sub New()
        MyBase.New()
        ' Every new cell becomes a browse cell, which draws the button and calls Browse when it is
        ' clicked.
        CellTemplate = New DataGridViewTextBoxBrowseCell
    End Sub

    Public Sub New(buttonType As BrowseButtonTypes)
        ' Chains to the parameterless constructor so the cell template is set as well.
        Me.New()
        BrowseButtonType = buttonType
    End Sub

    ''' <summary>The database and the kind of item the database browser offers.</summary>
    Public Sub SetDatabaseAddressAndItemType(databaseAddress As String, itemType As EvvezoBrowser.TypesToOpen)
        m_DatabaseAddress = databaseAddress
        m_ItemType = itemType
    End Sub

    ''' <summary>The Excel file whose ranges are offered, when it is the same for every row.</summary>
    Public Sub SetExcelFileAddress(fileAddress As String)
        m_ExcelFileAddress = fileAddress
    End Sub

    ''' <summary>The column holding, row by row, the Excel file whose ranges are offered.</summary>
    Public Sub SetColumnWithExcelFileAddresses(column As DataGridViewColumn)
        m_ColumnWithExcelFileAddresses = column
    End Sub

    Public Overrides Function Clone() As Object
        ' The base clone does not know these fields, so they are copied here; the copy refers to
        ' the same column of file addresses, not to a copy of it.
        Dim copy = CType(MyBase.Clone(), DataGridViewTextBoxBrowseColumn)
        copy.BrowseButtonType = BrowseButtonType
        copy.m_DatabaseAddress = m_DatabaseAddress
        copy.m_ItemType = m_ItemType
        copy.m_ExcelFileAddress = m_ExcelFileAddress
        copy.m_ColumnWithExcelFileAddresses = m_ColumnWithExcelFileAddresses
        Return copy
    End Function

    ''' <summary>Shows the browser for the cell and returns the value picked, or Nothing when cancelled.</summary>
    Friend Function Browse(cell As DataGridViewCell) As String
        ' Nothing and DBNull both count as an empty value, so every branch starts from text.
        Dim current As String = If(cell.Value Is Nothing OrElse IsDBNull(cell.Value), "", CStr(cell.Value))
        Select Case BrowseButtonType
            Case BrowseButtonTypes.BrowseDatabase
                Dim db As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(m_DatabaseAddress)
                ' Spectre items use the recent folder for spectres; every other item type uses the
                ' one for runs.
                Dim folderType = If(m_ItemType = EvvezoBrowser.TypesToOpen.Spectres, FUTUREDatabase.RecentFolderTypes.OpenSpectre, FUTUREDatabase.RecentFolderTypes.OpenRun)
                Dim picked As String = FileUtilities.ShowOpenDBItemDialog(db, folderType, m_ItemType, HeaderText, current)
                ' An empty answer from the dialog counts as a cancel.
                Return If(picked = "", Nothing, picked)
            Case BrowseButtonTypes.BrowseColor
                Using dialog As New ColorDialog With {.FullOpen = True}
                    ' Colours are held as HTML colour text and read back the same way, so the
                    ' dialog opens on the colour already in the cell.
                    If current <> "" Then dialog.Color = ColorTranslator.FromHtml(current)
                    If dialog.ShowDialog(cell.DataGridView.FindForm) <> DialogResult.OK Then Return Nothing
                    Return ColorTranslator.ToHtml(dialog.Color)
                End Using
            Case BrowseButtonTypes.BrowseShape
                Return PickFromList(cell, "Shape", ShapeIds(), current)
            Case BrowseButtonTypes.Font
                ' Fonts are converted to and from invariant-culture text, so a stored font reads
                ' back the same whatever the current culture.
                Dim converter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(Font))
                Using dialog As New FontDialog
                    If current <> "" Then dialog.Font = CType(converter.ConvertFromInvariantString(current), Font)
                    If dialog.ShowDialog(cell.DataGridView.FindForm) <> DialogResult.OK Then Return Nothing
                    Return converter.ConvertToInvariantString(dialog.Font)
                End Using
            Case BrowseButtonTypes.BrowseFile
                ' CheckFileExists is off, so the user may name a file that does not exist yet; the
                ' current value is preselected.
                Using dialog As New OpenFileDialog With {.Filter = "Excel Workbook (*.xlsx;*.xlsm;*.xls)|*.xlsx;*.xlsm;*.xls|All files (*.*)|*.*", .CheckFileExists = False, .FileName = current}
                    If dialog.ShowDialog(cell.DataGridView.FindForm) <> DialogResult.OK Then Return Nothing
                    Return dialog.FileName
                End Using
            Case Else
                Dim file As String = m_ExcelFileAddress
                ' With a column of addresses set, the file comes from the same row; an empty
                ' address cell leaves the file out of the prompt.
                If m_ColumnWithExcelFileAddresses IsNot Nothing Then file = CStr(cell.OwningRow.Cells(m_ColumnWithExcelFileAddresses.Index).Value)
                Dim range As String = InputBox("Range (for example Sheet1!A1:B10)" & If(String.IsNullOrEmpty(file), "", " in " & file) & ":", HeaderText, current)
                ' InputBox returns empty text when cancelled, so an empty answer counts as a
                ' cancel.
                Return If(range = "", Nothing, range)
        End Select
    End Function

    ''' <summary>The ids of the stock diagram shapes.</summary>
    Friend Shared Function ShapeIds() As List(Of String)
        ' Collects, by reflection, the public shared Shape properties of Shapes and skips those
        ' without an id.
        Return GetType(MindFusion.Diagramming.Shapes).GetProperties(BindingFlags.Public Or BindingFlags.Static).
            Where(Function(p) p.PropertyType Is GetType(MindFusion.Diagramming.Shape)).
            Select(Function(p) CType(p.GetValue(Nothing, Nothing), MindFusion.Diagramming.Shape).Id).Where(Function(id) Not String.IsNullOrEmpty(id)).ToList
    End Function

    ''' <summary>
    ''' Builds a small modal list box with an OK button; the title and the items come from the
    ''' caller.
    ''' </summary>
    Private Shared Function PickFromList(cell As DataGridViewCell, title As String, items As List(Of String), current As String) As String
        Using form As New Form With {.Text = title, .FormBorderStyle = FormBorderStyle.SizableToolWindow, .StartPosition = FormStartPosition.CenterParent, .Size = New Size(240, 320)}
            Dim list As New ListBox With {.Dock = DockStyle.Fill}
            list.Items.AddRange(items.ToArray)
            ' The current value is selected only when it is one of the items.
            list.SelectedItem = If(items.Contains(current), current, Nothing)
            Dim ok As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            form.Controls.Add(list)
            form.Controls.Add(ok)
            form.AcceptButton = ok
            ' A double-click closes the form with OK, as the button or the Enter key does.
            AddHandler list.DoubleClick, Sub() form.DialogResult = DialogResult.OK
            ' OK with nothing selected is treated the same as a cancel.
            If form.ShowDialog(cell.DataGridView.FindForm) <> DialogResult.OK OrElse list.SelectedItem Is Nothing Then Return Nothing
            Return CStr(list.SelectedItem)
        End Using
    End Function

End Class
