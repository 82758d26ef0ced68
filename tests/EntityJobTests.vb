Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The entity jobs as a user does them: each kind added as Add New adds it and its edit form's OK
''' pressed, two reservoirs edited in one dialog from their Select form, an empty and a duplicate
''' name refused in an edit form, and a 26th well refused under the Community licence.
''' </summary>
<Collection("GUI")>
Public Class EntityJobTests

    Private Shared m_Failure As Exception

    ''' <summary>
    ''' Runs Body in the shared program while a user meets each modal window: Act acts on it (its
    ''' clicks posted, so the windows they open are met too) or returns False, and then the window
    ''' (a message) is closed. Returns the captions of the windows closed so.
    ''' </summary>
    Private Shared Function AsUser(Act As Func(Of Form, Boolean), Body As Action(Of Model)) As List(Of String)
        Dim Closed As New List(Of String), Met As New HashSet(Of Form)
        m_Failure = Nothing
        ChartMapTests.RunInProgram(
            Sub(Folder)
                Dim User As New Timer With {.Interval = 100}
                AddHandler User.Tick,
                    Sub()
                        Met.RemoveWhere(Function(f) Not f.Visible)
                        For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso x.Modal AndAlso Not Met.Contains(x)).ToList
                            Met.Add(f)
                            If Not Act(f) Then Closed.Add(f.Text) : f.Close()
                        Next
                    End Sub
                User.Start()
                Try
                    Body(fMainForm.CreateNewModel("Entities"))
                Finally
                    User.Dispose()
                End Try
            End Sub)
        If m_Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(m_Failure).Throw()
        Return Closed
    End Function

    ''' <summary>
    ''' Posts to Form what a user does there: Steps (their failure fails the test), then OK (if it
    ''' is an edit form).
    ''' </summary>
    Private Shared Function Post(Form As Form, Steps As Action) As Boolean
        Form.BeginInvoke(New MethodInvoker(
            Sub()
                Try
                    Steps()
                Catch ex As Exception
                    m_Failure = ex
                End Try
                TryCast(Form, EditRunEntityForm)?.OK_Button.PerformClick()
            End Sub))
        Return True
    End Function

    ''' <summary>
    ''' Types Text into Box and tabs on, as a user does.
    ''' </summary>
    Private Shared Sub TypeIn(Box As Control, Text As String)
        Assert.True(Box.Focus(), Box.Name & " can't be typed in")
        Box.Text = Text
        Box.FindForm.SelectNextControl(Box, True, True, True, True)
    End Sub

    Private Shared Function Box(Form As Form, Name As String) As Control
        Return Form.Controls.Find(Name, True).Single
    End Function

    ''' <summary>
    ''' Each kind added as Add New adds it: its edit form opens, the user names the entity in its
    ''' name box (planned changes and curbs keep theirs) and presses OK; the model then holds it.
    ''' </summary>
    <Theory>
    <InlineData(GetType(Well), "wf1_name")>
    <InlineData(GetType(Node), "pf1_name")>
    <InlineData(GetType(Reservoir), "res_name")>
    <InlineData(GetType(Network), "NetworkNameTextBox")>
    <InlineData(GetType(Connector), "LinkNameTextBox")>
    <InlineData(GetType(Categorisation), "CategorisationNameTextBox")>
    <InlineData(GetType(ActivityGroup), "NameOfChangeBox")>
    <InlineData(GetType(ReportingGroup), "GroupNameTextBox")>
    <InlineData(GetType(HCField), "HCFieldNameTextBox")>
    <InlineData(GetType(InterTankFlow), "FlowNameTextBox")>
    <InlineData(GetType(PlannedChange), Nothing)>
    <InlineData(GetType(Curb), Nothing)>
    <InlineData(GetType(RecurrentPayment), "PaymentNameTextBox")>
    <InlineData(GetType(SpreadsheetCalculation), "CalculationNameTextBox")>
    Public Sub EachKindIsAddedThroughItsEditForm(Kind As Type, NameBox As String)
        Dim Shown As New List(Of String), Added As EntityInModel = Nothing, Found As EntityInModel = Nothing
        Dim Closed = AsUser(
            Function(f)
                If Not TypeOf f Is EditRunEntityForm Then Return False
                Shown.Add(f.GetType.Name)
                Return Post(f, Sub() If NameBox IsNot Nothing Then TypeIn(Box(f, NameBox), "Added " & Kind.Name))
            End Function,
            Sub(M)
                ' An inter-tank flow joins two reservoirs; a link joins a production and an injection network.
                If Kind Is GetType(InterTankFlow) Then fMainForm.GUIAddNewEntity(GetType(Reservoir), M, False)
                If Kind Is GetType(Connector) Then CType(fMainForm.GUIAddNewEntity(GetType(Network), M, False), Network).NetworkType = Network.NetworkTypeList.ftWaterInjection
                Added = fMainForm.GUIAddNewEntity(Kind, M)
                Found = M.EntityFoundFromNameAndType(If(NameBox Is Nothing, Added.Name, "Added " & Kind.Name), Kind, False)
            End Sub)
        Assert.Empty(Closed)
        Assert.Equal(1, Shown.Count)
        Assert.IsType(Kind, Added)
        Assert.Same(Added, Found)
    End Sub

    ''' <summary>
    ''' Edit > Reservoir: both reservoirs chosen in the Select form and Edit pressed; in the one
    ''' edit form the first is renamed, Next pressed, the second renamed, then OK.
    ''' </summary>
    <Fact>
    Public Sub TwoReservoirsAreEditedInOneDialogFromTheSelectForm()
        Dim Names As String() = Nothing
        Dim Closed = AsUser(
            Function(f)
                If TypeOf f Is SelectReservoirForm Then
                    Return Post(f, Sub()
                                       DirectCast(f, SelectReservoirForm).SelectAllButton.PerformClick()
                                       DirectCast(f, SelectReservoirForm).OKButton.PerformClick()
                                   End Sub)
                ElseIf TypeOf f Is EditReservoirForm Then
                    Return Post(f, Sub()
                                       TypeIn(DirectCast(f, EditReservoirForm).res_name, "North")
                                       DirectCast(f, EditReservoirForm).NextEntityButton.PerformClick()
                                       TypeIn(DirectCast(f, EditReservoirForm).res_name, "South")
                                   End Sub)
                End If
                Return False
            End Function,
            Sub(M)
                fMainForm.GUIAddNewEntity(GetType(Reservoir), M, False)
                fMainForm.EditReservoirToolStripMenuItem.PerformClick()
                Names = M.Reservoirs.Select(Function(r) r.Name).ToArray
            End Sub)
        Assert.Empty(Closed)
        Assert.Equal({"North", "South"}, Names)
    End Sub

    ''' <summary>
    ''' In a new node's edit form an empty name and then the name of the model's well are typed:
    ''' each is refused (its error closed) and the node keeps its name, the well its own.
    ''' </summary>
    <Fact>
    Public Sub EmptyAndDuplicateNamesAreRefused()
        Dim Kept As New List(Of String), Names As String() = Nothing, NodeName As String = Nothing
        Dim Closed = AsUser(
            Function(f)
                If Not TypeOf f Is EditNodeForm Then Return False
                Dim Form = DirectCast(f, EditNodeForm)
                Return Post(f, Sub()
                                   For Each Typed In {"", "NewWell_1"}
                                       TypeIn(Form.pf1_name, Typed)
                                       Kept.Add(Form.GUIEntities(0).Name)
                                   Next
                               End Sub)
            End Function,
            Sub(M)
                NodeName = "NewNode_" & (M.ActiveNetwork.Nodes.Count + 1)
                fMainForm.GUIAddNewEntity(GetType(Node), M)
                Names = M.ActiveNetwork.Nodes.Select(Function(n) n.Name).ToArray
            End Sub)
        Assert.Equal({NodeName, NodeName}, Kept)
        Assert.Equal(1, Names.Count(Function(n) n = "NewWell_1"))
    End Sub

    ''' <summary>
    ''' With 25 wells, Add New > Well Element under the Community licence is refused (its error
    ''' closed): no edit form opens and the model keeps 25 wells.
    ''' </summary>
    <Fact>
    Public Sub TwentySixthWellIsRefusedUnderTheCommunityLicence()
        Dim Wells As String() = Nothing
        Dim Closed = AsUser(
            Function(f) False,
            Sub(M)
                Assert.Equal(FUTUREApplication.LicenceLevels.Community, FutureApp.LicenceLevelHeld)
                For i = 2 To 25
                    fMainForm.GUIAddNewEntity(GetType(Well), M, False)
                Next
                fMainForm.AddNewWellElementToolStripMenuItem.PerformClick()
                Wells = M.WellElements.Select(Function(w) w.Name).ToArray
            End Sub)
        Assert.Equal(25, Wells.Length)
        Assert.DoesNotContain("NewWell_26", Wells)
        Assert.DoesNotContain(Closed, Function(c) c.StartsWith("Edit"))
    End Sub

End Class
