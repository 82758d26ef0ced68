' Creates wells in the active model from Excel rows holding the well name, reservoir name, pad
' (node) name, a date and a status flag. When the reservoir or pad node cannot be found it is
' created on the spot, and a new node is hung under the active network's head node. Each well then
' gets the date as termination date in every scenario and is disabled everywhere if the flag is 0.
' ReadCumsAtPredStartFromHistIfNecessary is called on it before it is added to the returned list.
Partial Class CreateWellsFromExcel

    Protected Overrides ReadOnly Property TitleForOpenFileDialog As String
        Get
            Return MyBase.TitleForOpenFileDialog + "wells"
        End Get
    End Property

    Protected Overrides Function CreateEntitiesFromDataArray(dataArray As Object(,)) As List(Of EntityInModel)

        Dim ActiveM = FutureApp.ActiveModel
        Dim CountOfColumns = dataArray.GetLength(1)
        Dim CountOfRows = dataArray.GetLength(0)

        ' Five or more columns pass, and any columns after the fifth are ignored.
        If CountOfColumns < 5 Then
            Throw New ApplicationException(
           "You need to select five columns of data in Excel")
        End If

        Dim EName, ReservoirName, PadName As String
        Dim Items As New List(Of EntityInModel)
        Dim Well As Well
        Dim ResForWell As Reservoir
        Dim NodeForWell As Node
        Try
            For i = 0 To CountOfRows - 1
                EName = Trim(CStr(dataArray(i, 0)))
                If EName <> "" Then
                    ' The result of NameCheck is not compared here: whatever EName holds
                    ' afterwards is the name given to the Well constructor.
                    ActiveM.NameCheck(EName, Nothing, False)
                    ReservoirName = Trim(CStr(dataArray(i, 1)))
                    ResForWell = ActiveM.ReservoirFoundFromName(ReservoirName, False)
                    ' Unknown reservoir names create a new Reservoir, using the name as it stands
                    ' after NameCheck.
                    If ResForWell Is Nothing Then
                        ActiveM.NameCheck(ReservoirName, Nothing, False)
                        ResForWell = New Reservoir(ActiveM, ReservoirName)
                    End If
                    PadName = Trim(CStr(dataArray(i, 2)))
                    NodeForWell = ActiveM.NodeFoundFromName(PadName, False, False)
                    ' New pad nodes are attached directly under the head node of the active
                    ' network.
                    If NodeForWell Is Nothing Then
                        ActiveM.NameCheck(PadName, Nothing, False)
                        NodeForWell = New Node(ActiveM, PadName, True)
                        NodeForWell.ParentNode = ActiveM.ActiveNetwork.HeadNode
                    End If
                    Well = New Well(NodeForWell, ResForWell, EName)
                    ' This default is kept unless the cell is a date or an OLE Automation serial
                    ' between 0 and Date.MaxValue, e.g. 2.25 is day 2 at 06:00.
                    Dim TermDate As Date = New Date(1900, 1, 1)
                    If IsDate(dataArray(i, 3)) Then
                        TermDate = CDate(dataArray(i, 3))
                    ElseIf IsNumeric(dataArray(i, 3)) Then
                        Dim TermNumber = CDbl(dataArray(i, 3))
                        If TermNumber >= 0 And TermNumber <= Date.MaxValue.ToOADate Then
                            TermDate = Date.FromOADate(TermNumber)
                        End If
                    End If
                    For Each sc In Well.ScenarioEntities
                        DirectCast(sc, WellProperties).TerminationDate = TermDate
                    Next
                    ' Only a numeric value equal to 0 disables the well in all scenarios, e.g. a
                    ' text "0" counts as numeric and disables it, while "No" or 1 leave the status
                    ' as it is.
                    If IsNumeric(dataArray(i, 4)) Then
                        If CDbl(dataArray(i, 4)) = 0 Then
                            Well.SetStatusForAllScenarios(NodeStates.Disabled)
                        End If
                    End If
                    Well.ReadCumsAtPredStartFromHistIfNecessary()
                    Items.Add(DirectCast(Well, EntityInModel))
                End If
            Next
        Catch ex As Exception
            ' An exception ends the loop, but wells created before it are still returned.
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

        Return Items

    End Function

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFont(Me)

    End Sub
End Class
