''' <summary>
''' Assigns entities of the active model to categories of a chosen categorisation from a list in
''' Excel: entity name in the first column, category name in the second. Categories not yet in the
''' categorisation are created.
''' </summary>
Partial Friend Class CategoryMembershipFromExcel

    Public Sub New()
        InitializeComponent()
        ' Places the categorisation label and drop-down in row 2 of the shared layout and fixes
        ' that row's height.
        With MainTableLayoutPanel
            .Controls.Add(CategorisationLabel, 0, 2)
            .Controls.Add(CategorisationComboBox, 1, 2)
            .RowStyles(2).SizeType = SizeType.Absolute
        End With
        ' With no active model the drop-down stays empty and nothing is selected.
        If FutureApp.ActiveModel IsNot Nothing Then
            For Each categorisation As Categorisation In FutureApp.ActiveModel.Categorisations
                CategorisationComboBox.Items.Add(categorisation.Name)
            Next
            If CategorisationComboBox.Items.Count > 0 Then CategorisationComboBox.SelectedIndex = 0
        End If
        ' Default range: rows 2 to 200 of Sheet1, leaving out a header row.
        DataBox.Text = "Sheet1!A2:B200"
        LabelOverview.Text = "This option assigns entities of the currently active model to categories of the chosen categorisation, from a list in Excel. Categories not yet in the categorisation are created."
        LabelRange.Text = "Excel range containing the list - e.g. 'Sheet1'!A2:B200 or named range. Do NOT include header."
        LabelColumnContent.Text = "Data should be in two columns - Name of the entity (well, node, reservoir etc), Name of its category."
    End Sub

    Protected Overrides ReadOnly Property TitleForOpenFileDialog As String
        Get
            Return MyBase.TitleForOpenFileDialog & "category memberships"
        End Get
    End Property

    Protected Overrides Function CreateEntitiesFromDataArray(dataArray(,) As Object) As List(Of EntityInModel)
        Dim ActiveM = FutureApp.ActiveModel
        ' The first dimension is rows and the second columns; fewer than two columns stops the
        ' import before any entity is changed, and columns past the second are never read.
        If dataArray.GetLength(1) < 2 Then Throw New ApplicationException("You need to select two columns of data in Excel")
        Dim categorisation As Categorisation = ActiveM.CategorisationFoundFromName(CStr(CategorisationComboBox.SelectedItem), True)
        Dim Items As New List(Of EntityInModel)
        Dim NotFound As New List(Of String)
        For i = 0 To dataArray.GetLength(0) - 1
            ' Trim turns an empty cell into an empty string, so a row missing either name is
            ' skipped without a message.
            Dim EName As String = Trim(CStr(dataArray(i, 0)))
            Dim CName As String = Trim(CStr(dataArray(i, 1)))
            If EName = "" OrElse CName = "" Then Continue For
            ' Unknown entity names are collected and reported together after the loop instead of
            ' stopping the import, so the other rows are still applied.
            Dim entity As EntityInModelWithForecastProfile = ActiveM.EntityWithProfileFoundFromName(EName)
            If entity Is Nothing Then
                NotFound.Add(EName)
                Continue For
            End If
            Dim category As Category = categorisation.CategoryFoundFromName(CName)
            ' A category name not found in the categorisation is passed through NameCheck on the
            ' model before a new Category is made for it.
            If category Is Nothing Then
                ActiveM.NameCheck(CName, Nothing, False)
                category = New Category(categorisation, CName)
            End If
            ' An entity named on two rows is handled twice, in sheet order, and appears twice in
            ' the returned list.
            entity.SetCategory(category)
            Items.Add(entity)
        Next
        ' The warning is shown before the assigned entities are returned.
        If NotFound.Count > 0 Then
            EvvezoTaskDialog.EvvezoMsgBox("These entities were not found in the model: " & String.Join(", ", NotFound), MsgBoxStyle.Exclamation, "Evvezo FUTURES")
        End If
        Return Items
    End Function
End Class
