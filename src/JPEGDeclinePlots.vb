' Exports decline charts for the chosen wells as JPEG or PDF files into a chosen folder, one file
' per chart type, well and scenario. Load fills the selection list with well names, and the four
' option buttons refill it with wells, reservoirs, nodes or reporting groups. On OK each selected
' entry is turned into production well names, every reservoir's well segments are scanned for
' those names, and each match goes through LoadWellsFormAndPlot and then ExportChart. m_Run is the
' model shared by all handlers, and m_Initialising keeps the option handlers idle until
' construction ends.
Imports System.Drawing.Printing.PaperKind
Imports Steema.TeeChart
Imports Steema.TeeChart.Styles
Imports Steema.TeeChart.Tools
Imports Steema.TeeChart.Drawing
Imports System.Drawing.Drawing2D

Partial Friend Class JPEGDeclinePlots
    Inherits FutureBaseModalForm
    ''' <summary>
    ''' Stays True while InitializeComponent runs, so CheckedChanged events raised by the designer's
    ''' radio setup return at once, before m_Run has been set.
    ''' </summary>
    Dim m_Initialising As Boolean = True
    ''' <summary>
    ''' Set in Load and read by every handler. ExportChart changes its ActiveScenario.
    ''' </summary>
    Dim m_Run As Model

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        ' Cleared only after setup, so later option changes refill the list.
        m_Initialising = False
    End Sub

    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click

        Me.Close()
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim FolderBrowser1 As FolderBrowserDialog = New FolderBrowserDialog
        FolderBrowser1.Description = "Create JPEG/PDF chart files in folder"
        FolderBrowser1.ShowNewFolderButton = True
        ' The chosen path replaces the text box. Cancelling keeps the folder already shown.
        If FolderBrowser1.ShowDialog(fMainForm) = System.Windows.Forms.DialogResult.OK Then
            FolderNameTextBox.Text = FolderBrowser1.SelectedPath
        End If
    End Sub

    Private Sub JPEGDeclinePlots_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Any error skips the rest of Load without a message, leaving the form open with whatever
        ' was filled in.
        On Error GoTo L0

        FolderNameTextBox.Text = MyFutureUserSettings.JpegDeclineDirectory
        m_Run = FutureApp.ActiveModel
        ' Setup events were suppressed, so the list is filled here. The handler reads the sender's
        ' Checked, so wells are listed only if optionWells starts checked.
        optionWells_CheckedChanged(optionWells, New System.EventArgs)

L0:
    End Sub

    ''' <summary>
    ''' Each ticked box gets its own new chart form, which is closed and disposed after export so
    ''' forms do not pile up. The log and linear rate-time exports use the same form type and differ
    ''' only in the forced linear axis. If no box is ticked, nothing is exported for the well.
    ''' </summary>
    Private Sub LoadWellsFormAndPlot(ByVal ForWellSegment As Well)
        Dim ChartToExport As InteractiveChartForm
        If Me.LogRatesVsTimeCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChartToExport = New InteractiveRateTimeChartForm
            Call ExportChart(ChartToExport, ForWellSegment, "LogRatesTime")
            ChartToExport.Close()
            ChartToExport.Dispose()
        End If
        If Me.LinearRatesVsTimeCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChartToExport = New InteractiveRateTimeChartForm
            Call ExportChart(ChartToExport, ForWellSegment, "LinearRatesTime", True)
            ChartToExport.Close()
            ChartToExport.Dispose()
        End If
        If Me.OilRateVsCumCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChartToExport = New InteractiveOilRateCumChartForm
            Call ExportChart(ChartToExport, ForWellSegment, "OilRate_CumOil")
            ChartToExport.Close()
            ChartToExport.Dispose()
        End If
        If Me.BswGorCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChartToExport = New InteractiveBSWCumChartForm
            Call ExportChart(ChartToExport, ForWellSegment, "BSW_CumOil")
            ChartToExport.Close()
            ChartToExport.Dispose()
        End If
        If Me.GasRateVsCumCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChartToExport = New InteractivePZChartForm
            Call ExportChart(ChartToExport, ForWellSegment, "GasRate_CumGas")
            ChartToExport.Close()
            ChartToExport.Dispose()
        End If
        If Me.FglrCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
            ChartToExport = New InteractiveFGLRChartForm
            Call ExportChart(ChartToExport, ForWellSegment, "FGLR_CumLiq")
            ChartToExport.Close()
            ChartToExport.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Exports the form's chart once for every scenario in m_Run, to JPEG and/or PDF depending on
    ''' the radio buttons.
    ''' </summary>
    Private Sub ExportChart(ByVal ChartToExport As InteractiveChartForm, ByVal ForWellSegment As Well, ByVal ChartNameSuffix As String, Optional ByVal ForceLinearYaxis As Boolean = False)
        ChartToExport.SetModelEntity(ForWellSegment)
        ' Only the linear rate-time request passes True. Every other chart keeps the axis scale
        ' its form sets.
        If ForceLinearYaxis Then ChartToExport.Chart1.Axes.Left.Logarithmic = False
        Dim ScMnem As String
        ' The form's own title is kept before it is overwritten, so each exported title can end
        ' with it.
        Dim ChartDescr As String = ChartToExport.Chart1.Text
        ' 1000 by 707 is about √2 to 1, the A-series paper ratio.
        ChartToExport.Width = 1000
        ChartToExport.Height = 707
        ChartToExport.Chart1.SubHeader.Visible = True
        ' This MemoryStream is here to force the Chart to draw (JPEG export) and the Legend is then displayed correctly in all charts
        Dim myMemoryStream As New System.IO.MemoryStream
        With ChartToExport.Chart1
            .SetSubHeaderLocation()
            .Text = "To get legend in right place - " & ForWellSegment.Name & " " & ChartDescr
            .Export.Image.JPEG.Width = .Width
            .Export.Image.JPEG.Height = .Height
            ' The quality is low because this image is thrown away. It is only drawn so the layout
            ' settles.
            .Export.Image.JPEG.Quality = 5
            .Export.Image.JPEG.Save(myMemoryStream)
        End With
        myMemoryStream.Dispose()
        myMemoryStream = Nothing
        ' Now you can export the Chart correctly with legend and all
        For Each Sc As Scenario In m_Run.Scenarios
            ' Switching the model's scenario is what makes each file differ. No earlier scenario
            ' is restored, so the model is left on the last one.
            m_Run.ActiveScenario = Sc
            ' For example, scenario "Base", well "W1" and suffix "OilRate_CumOil" give "Base W1 -
            ' OilRate_CumOil.jpg" in the folder.
            ScMnem = Sc.Name_ReadOnly & " " & ForWellSegment.Name
            With ChartToExport.Chart1
                .SetSubHeaderLocation()
                ' Text to write in the actual JPEG file
                .Text = Sc.Name_ReadOnly & " - " & ForWellSegment.Name & " " & ChartDescr
                ' The two checks are independent, so whichever format button is checked decides
                ' the file type.
                If JpegRadioButton.Checked Then
                    .Export.Image.JPEG.Width = .Width
                    .Export.Image.JPEG.Height = .Height
                    .Export.Image.JPEG.Quality = 95
                    .Export.Image.JPEG.Save(Me.FolderNameTextBox.Text & "\" & ScMnem & " - " & ChartNameSuffix & ".jpg")
                End If
                If PdfRadioButton.Checked Then
                    .Export.Image.PDF.Width = .Width
                    .Export.Image.PDF.Height = .Height
                    .Export.Image.PDF.Save(Me.FolderNameTextBox.Text & "\" & ScMnem & " - " & ChartNameSuffix & ".pdf")
                End If
            End With
        Next

    End Sub
    ''' <summary>
    ''' Gathers production well names from the selection according to the active option, exports
    ''' each matching well segment, saves the folder and closes.
    ''' </summary>
    Private Sub okButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKbutton.Click
        On Error GoTo L0
        Dim iCount As Short
        Dim upNode As Node
        Dim lowerNode As Node
        Dim constituentWell As Well
        Dim thisReservoir As Reservoir
        Dim thisGroup As ReportingGroup
        ' Duplicates can collect here when selections overlap. They cause no repeat exports,
        ' because the final loop only tests membership.
        Dim wellNames As New System.Collections.Specialized.StringCollection

        ' Returns before the cursor changes, so the form stays open for another try.
        If WellListJPEG.SelectedItems.Count = 0 Then
            EvvezoTaskDialog.EvvezoMessageBox.Show("You have not selected any wells", "No wells selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        SetMicePointers(System.Windows.Forms.Cursors.WaitCursor)

        ' iCount is a Short, so a list longer than 32767 items overflows and ends up in the error
        ' handler.
        For iCount = 0 To WellListJPEG.Items.Count - 1
            If WellListJPEG.GetSelected(iCount) Then

                ' Only one option block applies to a run. Each block maps the selected item's text
                ' to well names.
                If optionWells.Checked Then
                    wellNames.Add(CStr(WellListJPEG.Items(iCount)))
                End If

                If optionReservoirs.Checked Then
                    thisReservoir = m_Run.ReservoirFoundFromName(CStr(WellListJPEG.Items(iCount)), False)
                    If thisReservoir IsNot Nothing Then
                        For Each constituentWell In thisReservoir.WellSegments
                            ' Only segments whose network is a production network are kept.
                            If constituentWell.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                                wellNames.Add(constituentWell.Name)
                            End If
                        Next
                    End If
                End If

                If optionNodes.Checked Then
                    upNode = m_Run.NodeFoundFromName(CStr(WellListJPEG.Items(iCount)), False, False)
                    If upNode IsNot Nothing Then
                        For Each lowerNode In upNode.AllLowerNodes
                            ' Base nodes below the chosen node are taken as wells by name.
                            If lowerNode.NodeTypeIsBase Then
                                wellNames.Add(lowerNode.Name)
                            End If
                        Next
                    End If
                End If

                If optionGroups.Checked Then
                    thisGroup = m_Run.ReportingGroupFoundFromName(CStr(WellListJPEG.Items(iCount)), False)
                    If thisGroup IsNot Nothing Then
                        ' Initialise runs before the membership is read, and the membership's keys
                        ' are the member wells.
                        thisGroup.Initialise()
                        For Each constituentWell In thisGroup.GetFullWellMembership.Keys
                            If constituentWell.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                                wellNames.Add(constituentWell.Name)
                            End If
                        Next
                    End If
                End If

            End If
        Next

        ' Exports follow the reservoirs' well segments in order, matched by name. A selected name
        ' that is not a segment of any reservoir yields no charts, and a name is exported once for
        ' every reservoir that holds it.
        For Each thisReservoir In m_Run.Reservoirs
            For Each constituentWell In thisReservoir.WellSegments
                If wellNames.Contains(constituentWell.Name) Then LoadWellsFormAndPlot(constituentWell)
            Next
        Next

        ' The folder is remembered only after every export has finished without error.
        MyFutureUserSettings.JpegDeclineDirectory = FolderNameTextBox.Text

        SetMicePointers(System.Windows.Forms.Cursors.Default)
        Me.Close()


        Exit Sub
' Any error in collecting or exporting is reported here, and the form closes. Files already
' written stay, and the folder is not saved.
L0:
        ErrorsFromGUI(True, Nothing, "", Nothing)

        SetMicePointers(System.Windows.Forms.Cursors.Default)
        Me.Close()
    End Sub

    Private Sub optionGroups_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionGroups.CheckedChanged
        ' Each radio change raises this for both buttons. Only the newly checked one refills the
        ' list through the late-bound Checked.
        If m_Initialising Then Exit Sub
        ' A failing statement is skipped, so the list can be left partly filled.
        On Error Resume Next
        If eventSender.Checked Then
            listLabel.Text = "Name of reporting group (use 'Ctrl' and mouse for multiple selection)"
            Dim reportingGroupName As ReportingGroup
            WellListJPEG.Items.Clear()
            For Each reportingGroupName In m_Run.ReportingGroups
                WellListJPEG.Items.Add(reportingGroupName.Name)
            Next
        End If
    End Sub

    Private Sub optionWells_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionWells.CheckedChanged
        On Error Resume Next
        If m_Initialising Then Exit Sub
        If eventSender.Checked Then
            Dim baseNode As Node
            Dim tempNetwork As Network
            ' Base nodes of every production network are gathered first, network by network, then
            ' listed by name.
            Dim wellList As New Collection
            listLabel.Text = "Name of well (use 'Ctrl' and mouse for multiple selection)"

            WellListJPEG.Items.Clear()
            For Each tempNetwork In m_Run.Networks
                If tempNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                    For Each baseNode In tempNetwork.Nodes
                        If baseNode.NodeTypeIsBase Then
                            wellList.Add(baseNode)
                        End If
                    Next
                End If
            Next
            For Each baseNode In wellList
                WellListJPEG.Items.Add(baseNode.Name)
            Next

        End If
    End Sub
    ''' <summary>
    ''' Lists every reservoir's name. OK later keeps only the production segments of each chosen
    ''' reservoir.
    ''' </summary>
    Private Sub optionReservoirs_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionReservoirs.CheckedChanged
        If m_Initialising Then Exit Sub
        If eventSender.Checked Then
            On Error Resume Next
            Dim thisReservoir As Reservoir
            listLabel.Text = "Name of reservoir (use 'Ctrl' and mouse for multiple selection)"
            WellListJPEG.Items.Clear()
            For Each thisReservoir In m_Run.Reservoirs
                WellListJPEG.Items.Add(thisReservoir.Name)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Lists the non-base nodes of production networks, the opposite of the wells list. OK expands
    ''' each chosen node to the base nodes below it.
    ''' </summary>
    Private Sub optionNodes_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionNodes.CheckedChanged
        If m_Initialising Then Exit Sub

        If eventSender.Checked Then
            Dim baseNode As Node, tempNetwork As Network
            On Error Resume Next
            listLabel.Text = "Name of node (use 'Ctrl' and mouse for multiple selection)"

            WellListJPEG.Items.Clear()
            For Each tempNetwork In m_Run.Networks
                If tempNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                    For Each baseNode In tempNetwork.Nodes
                        If Not baseNode.NodeTypeIsBase Then
                            WellListJPEG.Items.Add(baseNode.Name)
                        End If
                    Next
                End If
            Next
        End If
    End Sub
End Class
