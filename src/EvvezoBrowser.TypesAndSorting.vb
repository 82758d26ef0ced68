' Partial part of the browser user control that declares its enums and event delegates, sorts the
' list view, and handles context-menu commands on the selected database items. Sorting keeps its
' column and direction in lvwColumnSorter between calls, so sorting the same column again flips
' the direction. Menu handlers read SelectedDatabaseItem or SelectedDatabaseItems, act on the
' item, then refresh the view through Database.RaiseGuiNeedsUpdatingEvent or ReloadData. Each menu
' handler passes any exception to ErrorsFromGUI. The GuiNeedsUpdating and Disposed handlers
' swallow exceptions instead.
Imports FUTURE.Generic

Partial Public Class EvvezoBrowser
    Inherits System.Windows.Forms.UserControl

    'Default sorting

    Public Enum TypesToOpen
        All = 0
        Models = 1
        Spectres = 2
        Scenarios_And_Forecasts = 3
        Scenarios = 4
        Forecasts = 5
        Spreadsheets = 6
        Pipelines = 7
        Images = 8
    End Enum

    Public Enum DisplayTypes
        ftFolder = 0
        ftUser = 1
        ftUserGroup = 2
        ftAsset = 3
    End Enum

    Public Delegate Sub AfterSelectedFolderChangedEventHandler(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
    Public Delegate Sub BeforeSelectedFolderChangedEventHandler(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)

    Public Delegate Sub ListSelectionChangedEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Delegate Sub ListViewItemDoubleClickEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' When the column matches the last sorted column, the order is toggled and
    ''' SortOrderIfColumnIsChanged is ignored. For example, after sorting column 2 ascending,
    ''' SortListView(2, Ascending) gives column 2 descending, while SortListView(3, Ascending) gives
    ''' column 3 ascending.
    ''' </summary>
    Friend Sub SortListView(ByVal ByColumnIndex As Integer, ByVal SortOrderIfColumnIsChanged As SortOrder)

        ' Any negative index, not just -1, falls back to the initial sorting column.
        If ByColumnIndex < 0 Then
            ByColumnIndex = IndexOfListViewColumnForInitialSorting
        End If

        ' Determine whether the column is the same as the last column clicked.
        If ByColumnIndex = lvwColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If (lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending) Then
                lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Descending
            Else
                lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
            End If

        Else


            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = ByColumnIndex
            lvwColumnSorter.Order = SortOrderIfColumnIsChanged
        End If

        ' Perform the sort with these new sort options.
        Me.ListView.Sort()

        ' The count check is needed because Items(0) throws on an empty list; otherwise the view
        ' scrolls back to the first row after each sort.
        If Me.ListView.Items.Count > 0 Then
            Me.ListView.TopItem = Me.ListView.Items(0)
        End If

    End Sub

    Private Sub m_Database_GuiNeedsUpdating(sender As Object, e As FutureEventArgs) Handles m_Database.GuiNeedsUpdating
        Try
            ReloadData_PossiblyFromAnotherThread()
        Catch ex As Exception
            'Don't throw (e.g. this can happen if not the main thread, and probably due to Disposed)
        End Try
    End Sub

    Private Sub EvvezoBrowser_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

        Try 'Don't want to throw at this point

            ' Setting this WithEvents field to Nothing detaches the Handles
            ' m_Database.GuiNeedsUpdating handler, so database refresh requests stop reaching the
            ' disposed control.
            m_Database = Nothing

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Each selected run whose RunType is Spectre or HistoricalSpectre is saved as a new spectre
    ''' with at most iMaxTimeStepCount time steps, and any other selected item is skipped. The count
    ''' of saved spectres decides whether the GUI refreshes or a warning is shown.
    ''' </summary>
    Private Sub MergeSpectreTimeStepsMenuItem_Click(sender As Object, e As EventArgs) Handles MergeSpectreTimeStepsMenuItem.Click
        Try

            Dim oSpectreDbItem As DatabaseRun
            Dim iSpectresCount As Integer
            Const iMaxTimeStepCount As Integer = 10

            Utilities.SetMicePointers(Cursors.WaitCursor)

            For Each oDbItem As DatabaseItem In SelectedDatabaseItems
                If TypeOf oDbItem Is DatabaseRun Then

                    oSpectreDbItem = CType(oDbItem, DatabaseRun)
                    If oSpectreDbItem.RunType = DatabaseRun.RunTypes.Spectre Or oSpectreDbItem.RunType = DatabaseRun.RunTypes.HistoricalSpectre Then 'Do not run over models

                        ' The new name is the source's LongName plus the current time, so merging
                        ' the same spectre at different times gives different names.
                        Dim sNewSpectreName As String = oSpectreDbItem.LongName & "_TimeStepsMerged_" & ToFUTUREStoredDateAndTimeFormat(Now)
                        oSpectreDbItem.SaveProfilesAsNewSpectreWithTimeStepsMergedAsRequired(sNewSpectreName, iMaxTimeStepCount)

                        iSpectresCount += 1

                    End If
                End If
            Next

            Utilities.SetMicePointers(Cursors.Default)

            ' A count of zero means nothing qualified, including the case of an empty selection.
            If iSpectresCount > 0 Then
                Database.RaiseGuiNeedsUpdatingEvent(Me)
            Else
                EvvezoTaskDialog.EvvezoMsgBox("Select one Or more Spectres that need resampling To fewer time-steps (e.g. because Of excessive memory use)", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only DatabaseSpreadsheet items are handled by the Select Case True; any other selected item
    ''' type falls through and nothing happens.
    ''' </summary>
    Private Sub SaveToFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToFileToolStripMenuItem.Click

        Try

            If Me.ListView.SelectedItems.Count = 0 Then Exit Sub

            Select Case True

                Case TypeOf Me.SelectedDatabaseItem Is DatabaseSpreadsheet

                    Dim oDatabaseSpreadsheet As DatabaseSpreadsheet = CType(Me.SelectedDatabaseItem, DatabaseSpreadsheet)

                    Dim SFD As New System.Windows.Forms.SaveFileDialog

                    With SFD

                        .Title = "Save" & " '" & oDatabaseSpreadsheet.Name & "' As"

                        ' A stored extension of .xlsx, .xlsm or .xls offers only that format. Any
                        ' other extension offers all five formats.
                        Select Case oDatabaseSpreadsheet.FileExtension.ToLower
                            Case ".xlsx" : .Filter = "Excel Workbook (*.xlsx)|*.xlsx"
                            Case ".xlsm" : .Filter = "Excel Macro-Enabled Workbook (*.xlsm)|*.xlsm"
                            Case ".xls" : .Filter = "Excel 97-2003 Workbook (*.xls)|*.xls"
                            Case Else : .Filter = "Excel Workbook (*.xlsx)|*.xlsx|Excel Macro-Enabled Workbook (*.xlsm)|*.xlsm|Excel 97-2003 Workbook (*.xls)|*.xls|CSV (Comma delimited) (*.csv)|*.csv|Unicode Text (*.txt)|*.txt"
                        End Select

                        .AddExtension = True
                        .FileName = oDatabaseSpreadsheet.Name
                        .OverwritePrompt = True
                        .InitialDirectory = FutureApp.ExportDirectory

                        If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            ' The chosen file's folder becomes the new ExportDirectory, so the
                            ' next save dialog opens there.
                            FutureApp.ExportDirectory = Utilities.Directory(.FileName)
                            oDatabaseSpreadsheet.WriteSpreadsheetToFile(.FileName)

                        End If

                        .Dispose()

                    End With

            End Select

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub RunPrivilegeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RunPrivilegeToolStripMenuItem.Click

        Try

            Dim DbRun As DatabaseItem = Me.SelectedDatabaseItem

            ' An exact type comparison is used here, unlike the TypeOf test in the merge handler,
            ' so an instance of a type derived from DatabaseRun is rejected.
            If DbRun IsNot Nothing AndAlso DbRun.GetType Is GetType(DatabaseRun) Then

                Using fRunPermissions As New frmPermissionsForDbRun

                    fRunPermissions.Initialize(DbRun)
                    fRunPermissions.ShowDialog(fMainForm)

                End Using
            Else
                EvvezoTaskDialog.EvvezoMessageBox.Show("Please select a single Model or Spectre", "Edit Privileges", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The list item is looked up by the old name before the dialog opens, so its Text can be set
    ''' to the possibly renamed item afterwards. The parent folder is then marked for refresh and
    ''' the data is reloaded.
    ''' </summary>
    Private Sub PropertiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PropertiesToolStripMenuItem.Click
        Try

            Dim oItem As DatabaseItem = SelectedDatabaseItem

            If oItem IsNot Nothing Then

                Dim lvwItem = GetItemByName(oItem.Name)

                Using f As New DBItemPropertiesWindow(oItem)
                    f.ShowDialog(fMainForm)
                End Using

                lvwItem.Text = oItem.Name
                oItem.ParentFolder.RequireRefreshOfContents()
                ReloadData(True, True)

            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Scans the items in order and returns the first whose Text equals itemName. With duplicate
    ''' names, later items are never returned. Nothing comes back when no item matches.
    ''' </summary>
    Public Function GetItemByName(ByVal itemName As String) As System.Windows.Forms.ListViewItem

        For Each objectInCollection As System.Windows.Forms.ListViewItem In ListView.Items
            If objectInCollection.Text = itemName Then
                Return objectInCollection
            End If
        Next

        Return Nothing

    End Function

    Private Sub CopyAsPathToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyAsPathToolStripMenuItem.Click

        Try

            Dim oDbItem As DatabaseItem = SelectedDatabaseItem
            If oDbItem IsNot Nothing Then
                Clipboard.SetText(oDbItem.LongName)
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

End Class
