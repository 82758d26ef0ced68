''' <summary>
''' Compares two open Models: entities found in only one of them, and, for entities in both, the
''' settings (simple settable properties, also per scenario) whose values differ.
''' </summary>
Public Class CompareModelsForm

    ''' <summary>
    ''' The constructor puts every open model in both combo boxes and preselects the first for A and
    ''' the second for B, so two different models are chosen whenever at least two are open. Compare
    ''' matches each entity of A to B's entity with the same type name and name. It compares matched
    ''' pairs property by property, then scenario by scenario. Entities with no match in the other
    ''' model become present/missing rows. Every result goes to the list view through AddRow as
    ''' entity name, property or type, value in A, value in B.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ModelAComboBox.DisplayMember = "Name"
        ModelBComboBox.DisplayMember = "Name"
        For Each xModel As Model In FutureApp.Models
            ModelAComboBox.Items.Add(xModel)
            ModelBComboBox.Items.Add(xModel)
        Next
        If ModelAComboBox.Items.Count > 0 Then ModelAComboBox.SelectedIndex = 0
        If ModelBComboBox.Items.Count > 1 Then ModelBComboBox.SelectedIndex = 1
    End Sub

    Private Sub CompareButton_Click(sender As Object, e As EventArgs) Handles CompareButton.Click
        Try
            Dim ModelA As Model = TryCast(ModelAComboBox.SelectedItem, Model)
            Dim ModelB As Model = TryCast(ModelBComboBox.SelectedItem, Model)
            ' If either box has nothing selected, the click ends here and the list keeps its
            ' earlier rows.
            If ModelA Is Nothing Or ModelB Is Nothing Then Exit Sub
            SetMicePointers(Cursors.WaitCursor)
            DifferencesListView.BeginUpdate()
            DifferencesListView.Items.Clear()
            ' The key joins type name and name, so same-named entities of different types never
            ' match; two B entities with the same key make ToDictionary throw, and the Catch
            ' reports it.
            Dim EntitiesB As Dictionary(Of String, EntityInModel) = ModelB.Entities.ToDictionary(Function(x) x.GetType.Name & ":" & x.Name)
            For Each EntityA As EntityInModel In ModelA.Entities
                Dim EntityB As EntityInModel = Nothing
                If EntitiesB.TryGetValue(EntityA.GetType.Name & ":" & EntityA.Name, EntityB) Then
                    ' Removing each match leaves in EntitiesB only the entities missing from A,
                    ' which the loop below reports.
                    EntitiesB.Remove(EntityA.GetType.Name & ":" & EntityA.Name)
                    AddDifferences(EntityA.Name, "", EntityA, EntityB)
                    If EntityA.ScenarioEntities IsNot Nothing AndAlso EntityB.ScenarioEntities IsNot Nothing Then
                        For Each ScenarioA As EntityInScenario In EntityA.ScenarioEntities
                            ' Scenarios are matched by name; a scenario of A with no namesake in B
                            ' is skipped without a row.
                            Dim ScenarioB As EntityInScenario = EntityB.ScenarioEntities.FirstOrDefault(Function(x) x.ParentScenario.ScenarioName = ScenarioA.ParentScenario.ScenarioName)
                            If ScenarioB IsNot Nothing Then AddDifferences(EntityA.Name, ScenarioA.ParentScenario.ScenarioName & ": ", ScenarioA, ScenarioB)
                        Next
                    End If
                Else
                    AddRow(EntityA.Name, EntityA.GetType.Name, "present", "missing")
                End If
            Next
            For Each EntityB As EntityInModel In EntitiesB.Values
                AddRow(EntityB.Name, EntityB.GetType.Name, "missing", "present")
            Next
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            ' This runs after an error or an early exit too, so list drawing and the normal cursor
            ' are always restored.
            DifferencesListView.EndUpdate()
            SetMicePointers(Cursors.Default)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a row for each public settable property of a simple type (text, number, flag, date,
    ''' enumeration) whose values differ between the two objects.
    ''' </summary>
    Private Sub AddDifferences(ByVal EntityName As String, ByVal Prefix As String, ByVal A As Object, ByVal B As Object)
        For Each Prop As Reflection.PropertyInfo In A.GetType.GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
            If Not Prop.CanRead OrElse Not Prop.CanWrite OrElse Prop.GetIndexParameters.Length > 0 Then Continue For
            Dim T As Type = Prop.PropertyType
            ' Only these types pass: Double, Integer, Boolean, enumerations, String, Date and
            ' Decimal; a nullable, list or object property is skipped.
            If Not (T.IsPrimitive Or T.IsEnum Or T Is GetType(String) Or T Is GetType(Date) Or T Is GetType(Decimal)) Then Continue For
            Try
                Dim ValueA As Object = Prop.GetValue(A, Nothing)
                Dim ValueB As Object = Prop.GetValue(B, Nothing)
                ' Object.Equals compares the boxed values, so a NaN on both sides counts as equal
                ' and gives no row; Nothing is shown as empty text.
                If Not Object.Equals(ValueA, ValueB) Then AddRow(EntityName, Prefix & Prop.Name, CStr(If(ValueA, "").ToString), CStr(If(ValueB, "").ToString))
            Catch ex As Exception
                ' A property that cannot be read on this entity is left out of the comparison.
            End Try
        Next
    End Sub

    Private Sub AddRow(ByVal ParamArray Values() As String)
        DifferencesListView.Items.Add(New ListViewItem(Values))
    End Sub

End Class
