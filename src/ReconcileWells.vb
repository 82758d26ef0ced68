''' <summary>
''' Column 0 holds well names and each later column is one run, with the Model in its Tag. A cell is
''' True and tagged with the Well when that run has a well of that name.
''' </summary>
Public Class ReconcileWells
    Inherits FUTURE.frmReconcileEntities
    'Provides the user with a tool tip to make a tool button available to the user which 
    '     (i)  identifies whether particular wells have a a value for one or more Run but not for other runs
    '     (ii) displays a list of options for reconciling the data between the runs
    '

    Public Sub New()
        EntityTypeName = "Wells"
    End Sub

    Protected Overrides Sub PopulateRows()
        '********************************************
        On Error GoTo ErrorHandler
        MyBase.PopulateRows()

        Dim ModelIndex, RowIndex As Integer
        Dim Model As Model
        Dim Reservoir As Reservoir
        Dim EntityInstance As Well
        With dgvReconcileEntities
            For ModelIndex = 1 To .ColumnCount - 1
                Model = .Columns(ModelIndex).Tag
                For Each Reservoir In Model.Reservoirs
                    For Each EntityInstance In Reservoir.WellSegments
                        ' Rows are keyed by name, so same-named wells in two reservoirs of one run
                        ' share a cell, and the later one's Tag wins.
                        RowIndex = FindNameInTable(EntityInstance.Name)
                        If RowIndex = -1 Then
                            'name is unique and not yet in the table. Insert a new row at the end of the current table
                            .Rows.Add()
                            RowIndex = .RowCount - 1
                            .Item("clmEntityName", RowIndex).Value = EntityInstance.Name
                        End If
                        'The entityinstance name is already in the table. Find the row that it occupies. 
                        With .Rows(RowIndex)
                            'set the value in the Table for this Run
                            .Cells(ModelIndex).Value = True
                            .Cells(ModelIndex).Tag = EntityInstance
                        End With
                    Next
                Next
            Next
        End With

        Exit Sub
ErrorHandler:
        Utilities.ErrorsFromGUI(True, Nothing, "", Nothing)
    End Sub
    Protected Overrides Sub DeleteEntity(ByRef xCell As DataGridViewCell)
        MyBase.DeleteEntity(xCell)
        Dim TargetEntity As Well = xCell.Tag
        If Not TargetEntity Is Nothing Then
            TargetEntity.Delete(Nothing)
            TargetEntity = Nothing
            xCell.Tag = Nothing
        End If
    End Sub
    Protected Overrides Sub RenameEntity(ByRef xCell As System.Windows.Forms.DataGridViewCell, ByRef newName As String)
        MyBase.RenameEntity(xCell, newName)
        ' Only valid for a cell tagged with a Well; an empty Tag fails here.
        DirectCast(xCell.Tag, Well).Name = newName
    End Sub
    Protected Overrides Sub CopyEntity(ByRef SourceCell As System.Windows.Forms.DataGridViewCell, ByRef TargetCell As System.Windows.Forms.DataGridViewCell)
        MyBase.CopyEntity(SourceCell, TargetCell)
        '***************************************************
        'Next, execute a paste operation on the two values found above
        Dim SourceEntity As Well = SourceCell.Tag
        Dim TargetEntity As Well = TargetCell.Tag
        Dim sourceModel As Model = CType(SourceCell.OwningColumn.Tag, Model)
        Dim TargetModel As Model = CType(TargetCell.OwningColumn.Tag, Model)
        If Not SourceEntity Is Nothing Then
            Dim SourceNode As Node = SourceEntity
            Dim SourceParentNode = SourceNode.ParentNode
            Dim TargetParentNode As Node, SourceParentReservoir = SourceEntity.ParentReservoir
            ' The parent node and reservoir must both exist by name in the target run. These
            ' checks run before anything is deleted, so a failure leaves the target run unchanged.
            TargetParentNode = TargetModel.NodeFoundFromName(SourceParentNode.Name, False, False)
            If TargetParentNode Is Nothing Then
                EvvezoTaskDialog.EvvezoMsgBox("Parent node for well " & SourceEntity.Name & " was not found in Run " & TargetModel.Name & ".", MsgBoxStyle.Exclamation, "Copy well " & SourceEntity.Name)
                Exit Sub
            End If
            If TargetModel.ReservoirFoundFromName(SourceParentReservoir.Name, False) Is Nothing Then
                EvvezoTaskDialog.EvvezoMsgBox("Parent reservoir for well " & SourceEntity.Name & " was not found in Run " & TargetModel.Name & ".", MsgBoxStyle.Exclamation, "Copy well " & SourceEntity.Name)
                Exit Sub
            End If

            If Not TargetEntity Is Nothing Then DeleteEntity(TargetCell)
            ' The paste is grouped in one UserEdit and submitted afterwards, so it can be undone
            ' as one change.
            Dim MyUserEdit As New UserEdit(TargetParentNode.ParentModel, "Reconciling " & SourceEntity.Name)
            SourceNode.PasteToEntity(TargetParentNode, fMainForm.CutCopyStatus, MyUserEdit, True)
            MyUserEdit.SubmitGroupToDbForUndoChanges()
            TargetEntity = Nothing
            ' The paste creates the well in the target run, so the Tag is re-read by name. It is
            ' Nothing if the lookup finds no well.
            TargetEntity = TargetModel.WellSegmentFoundFromName(SourceEntity.Name, False)
            TargetCell.Tag = TargetEntity
        End If
    End Sub
    Protected Overrides Function GetEntityName(ByRef xCell As DataGridViewCell) As String
        Dim Value = DirectCast(xCell.Tag, Well)
        If Not Value Is Nothing Then
            Return Value.Name
        End If
        Return ""
    End Function
End Class
