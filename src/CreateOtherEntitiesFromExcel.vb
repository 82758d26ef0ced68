' Turns a single Excel column of names into new Projects, Fields, Reservoirs or Nodes in the
' active model. The constructor places a type combo box in row 2 of the main layout. That combo
' box's choice then picks which constructor each row uses, and it also appears in the file-dialog
' title and the warning text. CreateEntitiesFromDataArray reads the cell values as a
' rows-by-columns array and returns the created entities. Blank cells are skipped, and names
' already in use are collected and reported together in one warning after the loop.
Imports System.Text

Partial Friend Class CreateOtherEntitiesFromExcel

    Public Sub New()

        InitializeComponent()

        With MainTableLayoutPanel
            ' Label and combo box go in columns 0 and 1 of row 2, and that row is switched to
            ' absolute sizing so its height is fixed by its row style.
            .Controls.Add(Label1, 0, 2)
            .Controls.Add(EntityTypeComboBox, 1, 2)
            .RowStyles(2).SizeType = SizeType.Absolute
        End With

        ' Project is the default, and these exact strings (Project, Field, Reservoir, Node) are
        ' what the Select Case in CreateEntitiesFromDataArray matches.
        EntityTypeComboBox.SelectedItem = "Project"
        LabelOverview.Text = "This option creates new Entities in the currently active Model from a list of names in Excel. "

        LabelRange.Text =
                "Excel range containing the list of names - e.g. 'Sheet1'!A2:A200 or named range. Do NOT include header. "
        LabelColumnContent.Text =
                "Data should be in a single column containing the names of the Entities to be created (each must be unique). "

    End Sub

    Protected Overrides ReadOnly Property TitleForOpenFileDialog As String
        Get
            ' Appends the selected type text, e.g. "Reservoir", to the base title.
            Return MyBase.TitleForOpenFileDialog + EntityTypeComboBox.SelectedItem.ToString
        End Get
    End Property

    Protected Overrides Function CreateEntitiesFromDataArray(dataArray As Object(,)) As List(Of EntityInModel)

        Dim ActiveM = FutureApp.ActiveModel
        Dim CountOfColumns = dataArray.GetLength(1)
        Dim CountOfRows = dataArray.GetLength(0)

        ' Exactly one column is accepted, and because this throw sits before the Try it reaches
        ' the caller instead of ErrorsFromGUI.
        If CountOfColumns <> 1 Then
            Throw New ApplicationException("You need to select a single column in Excel")
        End If

        Dim EName As String
        Dim Items As New List(Of EntityInModel)
        Dim UnableToAddList As New List(Of String)
        Dim EntToAdd As EntityInModel

        ' Fetched once, and every new Node created below is attached directly under this head node
        ' of the active network.
        Dim RootNode = ActiveM.ActiveNetwork.HeadNode

        Try
            For i = 0 To CountOfRows - 1
                ' Trim makes " A " and "A" the same name, and empty or whitespace-only cells are
                ' skipped without being reported.
                EName = Trim(CStr(dataArray(i, 0)))
                If EName <> "" Then
                    Dim NewName = EName
                    ' NameCheck works on the copy NewName, and if it comes back different from
                    ' EName the name counts as taken and the row is listed instead of created.
                    ActiveM.NameCheck(NewName, Nothing, True)
                    If NewName = EName Then
                        Select Case CStr(EntityTypeComboBox.SelectedItem)
                            Case "Project"
                                EntToAdd = New Project(ActiveM, EName)
                            Case "Field"
                                EntToAdd = New HCField(ActiveM, EName)
                            Case "Reservoir"
                                EntToAdd = New Reservoir(ActiveM, EName)
                            Case "Node"
                                EntToAdd = New Node(ActiveM, EName, True)
                                EntToAdd.AsNode.ParentNode = RootNode
                        End Select
                        Items.Add(EntToAdd)
                    Else
                        UnableToAddList.Add(EName)
                    End If
                End If
            Next

            ' The warning appears only when some names were rejected, e.g. 5 rows with 2 clashes
            ' give "Successful creation of 3 Projects" followed by the 2 names, one per line.
            If UnableToAddList.Count > 0 Then
                Dim SB As New StringBuilder
                If Items.Count > 0 Then
                    SB.Append("Successful creation of " + Items.Count.ToString + " " + CStr(EntityTypeComboBox.SelectedItem) _
                              + "s, but the following could not be created, because their names are already in use - " + vbLf)
                    For Each s In UnableToAddList
                        SB.Append(vbLf + s)
                    Next
                Else
                    SB.Append("WARNING - Nothing created, because all the names are already in use - " + vbLf)
                End If
                EvvezoTaskDialog.EvvezoMsgBox(SB.ToString, MsgBoxStyle.Exclamation, "Names already in use")


            End If

        Catch ex As Exception
            ' Any exception ends the loop, but entities created before it are still returned.
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

        Return Items

    End Function

End Class
