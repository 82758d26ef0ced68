''' <summary>
''' Shows a database pipeline as a grid of BHP values, with one row per THP (or per ALQ, GFR, WFR
''' and THP combination) and one column per FLO value. The constructor picks the display units from
''' the active model, stores the pipeline and calls UpdateDBItemToView. ReadDataFromDB loads and
''' scales the pipeline arrays, fills a DataTable and binds it to the grid. ReadDBItemProperties
''' fills the owner, source and date labels from the pipeline's main table.
''' </summary>
Public Class DBPipelineViewer

   Public Sub New(DBItemToView As DatabasePipeline)
      ' The flag stays set only while the units combo box is given its initial selection.
      m_initializing = True

      ' This call is required by the designer.
      InitializeComponent()
      If FutureApp.ActiveModel IsNot Nothing Then
         ' The model's Units string is compared upper-cased, so any casing of metric selects
         ' Metric; any other value, or no active model, selects Field.
         If FutureApp.ActiveModel.Units.ToUpper = "METRIC" Then
            UnitsDropDownComboBox.SelectedItem = "Metric"
         Else
            UnitsDropDownComboBox.SelectedItem = "Field"
         End If
      Else
         UnitsDropDownComboBox.SelectedItem = "Field"
      End If

      m_initializing = False

      m_DBItemToView = DBItemToView
      UpdateDBItemToView()

   End Sub


   Public ReadOnly Property DBPipeline As DatabasePipeline
      Get
         Return DBItemToView
      End Get
   End Property

   Protected Overrides Sub UpdateFormHeadersAndLabels()
      MyBase.UpdateFormHeadersAndLabels()

   End Sub

   Protected Overrides Sub ReadDataFromDB()
      Dim i, j As Integer
      Dim k As Integer
      Dim l As Integer
      Dim m As Integer
      Dim n As Integer
      Dim N_ALQ_Array As Integer
      Dim N_GFR_Array As Integer
      Dim N_WFR_Array As Integer
      Dim N_THP_Array As Integer
      Dim Num_BHP As Integer
      Dim Column_Index As Integer
      Dim Row_Index As Integer
      Dim Temp_Row_Index As Integer


      'This coef later needs to be changed to units conversion value from the model
      'This coef later needs to be changed to units conversion value from the model
      Dim Units_coef(5) As Double

      Dim flowDefinitionLabel As String

      ' The arrays must be loaded before the counts and values below are read from the pipeline.
      DBPipeline.ReadArraysFromDatabase()

      ' POPULATE UNITS CONVERSION ARRAY BASED ON DISPLAY UNITS
      If DisplayUnits = "FIELD" Then
         For i = 1 To 5
            Units_coef(i) = 1.0
         Next i
         If DBPipeline.FLO_defn = "GAS" Then
            flowDefinitionLabel = "kscf"
         Else
            flowDefinitionLabel = "stb"
         End If
      Else
         Units_coef = DBPipeline.GetFieldToMetricConversionFactors()
         flowDefinitionLabel = "m³"
      End If

      N_ALQ_Array = DBPipeline.NALQ
      N_GFR_Array = DBPipeline.NGFR
      N_WFR_Array = DBPipeline.NWFR
      N_THP_Array = DBPipeline.NTHP
      Num_BHP = DBPipeline.NFLO

      '===========================================================================
      Dim pipelineDT As New DataTable

      ' Write column headers 

      With pipelineDT.Columns
         .Add("THP")

         ' Column order fixes where the BHP columns begin: THP sits at 0, and WFR, GFR and ALQ sit
         ' at 1 to 3. This matches Column_Index below.
         If DBPipeline.IsFunctionOfThpAndFloOnly = False Then
            .Add(DBPipeline.WFR_defn)
            .Add(DBPipeline.GFR_defn)
            .Add(DBPipeline.ALQ_defn)
         End If

         'add Flow Values for Header
         For i = 0 To Num_BHP - 1
            If DisplayUnits = "FIELD" Then
               .Add("BHP (psi) at " & Environment.NewLine & DBPipeline.FLO_defn & "=" & (DBPipeline.FLO_values(i) * Units_coef(1)).Round_Value.ToString & " " & flowDefinitionLabel)
            Else
               .Add("BHP (bar) at " & Environment.NewLine & DBPipeline.FLO_defn & "=" & (DBPipeline.FLO_values(i) * Units_coef(1)).Round_Value.ToString & " " & flowDefinitionLabel)
            End If
         Next i
      End With

      Dim thisRow As DataRow
      ' Write P18 data

      For j = 0 To N_ALQ_Array - 1        '>>>>>>>>> reads in the new ALQ
         For k = 0 To N_GFR_Array - 1     '>>>>>>>>> reads in the new GFR
            For l = 0 To N_WFR_Array - 1        '>>>>>>>>>>>> reads in the new WFR value (all the N flowrates) 
               For m = 0 To N_THP_Array - 1     '>>>>>>>>> reads in the N_THP values
                  thisRow = pipelineDT.NewRow
                  If DBPipeline.IsFunctionOfThpAndFloOnly = False Then
                     ' BHP columns start after the four parameter columns, or after THP alone when
                     ' only THP and FLO vary.
                     Column_Index = 4
                     thisRow(DBPipeline.ALQ_defn) = (Units_coef(5) * DBPipeline.ALQ_values(j)).Round_Value
                     thisRow(DBPipeline.GFR_defn) = (Units_coef(4) * DBPipeline.GFR_values(k)).Round_Value
                     thisRow(DBPipeline.WFR_defn) = (Units_coef(3) * DBPipeline.WFR_values(l)).Round_Value
                  Else
                     Column_Index = 1
                  End If
                  thisRow("THP") = (Units_coef(2) * DBPipeline.THP_values(m)).Round_Value


                  ' Offset of this combination's first BHP value in the flat array, where FLO
                  ' varies fastest, then THP, WFR, GFR and ALQ. For example, 3 FLO, 2 THP, 2 WFR
                  ' and 1 GFR values with j=0, k=0, l=1, m=1 give 1*3*2 + 1*3 = 9, so the row
                  ' reads BHP_values(9) to (11).
                  Temp_Row_Index = j * Num_BHP * N_THP_Array * N_WFR_Array * N_GFR_Array + k * Num_BHP * N_THP_Array * N_WFR_Array + l * Num_BHP * N_THP_Array + m * Num_BHP
                  For n = 0 To Num_BHP - 1
                     Row_Index = n + Column_Index
                     thisRow(Row_Index) = (Units_coef(2) * DBPipeline.BHP_values(n + Temp_Row_Index)).Round_Value
                  Next n
                  pipelineDT.Rows.Add(thisRow)
               Next m
            Next l
         Next k
      Next j
      With DBPipeline
         ' Columns get their unit suffixes only after all rows are filled, because the loop above
         ' looks columns up by their plain definition names.
         If DisplayUnits = "FIELD" Then
            pipelineDT.Columns("THP").ColumnName = "THP" & Environment.NewLine & "(psi)"
            If DBPipeline.IsFunctionOfThpAndFloOnly = False Then
               If .WFR_defn = "WGR" Then
                  pipelineDT.Columns(.WFR_defn).ColumnName = .WFR_defn & Environment.NewLine & "(stb/kscf)"
               Else
                  pipelineDT.Columns(.WFR_defn).ColumnName = .WFR_defn & Environment.NewLine & "(stb/stb)"
               End If
               If .GFR_defn = "OGR" Or .GFR_defn = "LGR" Then
                  pipelineDT.Columns(.GFR_defn).ColumnName = .GFR_defn & Environment.NewLine & "(stb/kscf)"
               Else
                  pipelineDT.Columns(.GFR_defn).ColumnName = .GFR_defn & Environment.NewLine & "(kscf/stb)"
               End If
            End If

         Else
            pipelineDT.Columns("THP").ColumnName = "THP" & Environment.NewLine & "(bar)"
            If DBPipeline.IsFunctionOfThpAndFloOnly = False Then
               pipelineDT.Columns(.WFR_defn).ColumnName = .WFR_defn & Environment.NewLine & "(m³/m³)"
               pipelineDT.Columns(.GFR_defn).ColumnName = .GFR_defn & Environment.NewLine & "(m³/m³)"
            End If
         End If
      End With

      Dim pipelineDV = New DataView(pipelineDT)

      m_UpdatingTable = True
      With DBItemDataGridView
         ' Clearing the source first drops the old binding before the new view is attached.
         .DataSource = Nothing
         .DataSource = pipelineDV

      End With

      m_UpdatingTable = False

      DBItemDataGridView.DoubleBuffered(True)
      'freezing parameters
      With DBItemDataGridView
         ' Freezing the parameter columns keeps them in view while the BHP columns scroll
         ' horizontally.
         .Columns(0).Frozen = True
         If DBPipeline.IsFunctionOfThpAndFloOnly = False Then
            .Columns(1).Frozen = True
            .Columns(2).Frozen = True
            .Columns(3).Frozen = True
         End If
      End With

   End Sub

   Protected Overrides Sub ReadDBItemProperties()
      Dim SQL As String
      Dim DBItemPropertiesRecordSet As FutureRecordSet


      ' Single quotes in the ID are doubled so the ID stays inside the quoted SQL literal. The
      ' Chr(9) tab characters only separate names in the select list.
      SQL = "Select DateLoaded, LoadedFromAddress, FileLastModified," & Chr(9) & "Owner," & Chr(9) & "Description FROM " &
            DBItemToView.MainTableSpecification.Name & " WHERE PipelineID ='" & Replace(CStr(DBItemID), "'", "''") & "'"

      DBItemPropertiesRecordSet = DBItemDataBase.OpenReadOnlyRecordSet(SQL)

      ' Each field passes through RemoveDBNullsFromString with an empty default before
      ' GetLabelText formats it.
      AuthorLabel.Text = GetLabelText(Utilities.RemoveDBNullsFromString(DBItemPropertiesRecordSet.Fields("Owner").Value, ""))

      ' The source text shows the load address, then a blank line, then the description.
      SourceRichTextBox.Text = GetLabelText(Utilities.RemoveDBNullsFromString(DBItemPropertiesRecordSet.Fields("LoadedFromAddress").Value, "") &
         Environment.NewLine & Environment.NewLine &
         Utilities.RemoveDBNullsFromString(DBItemPropertiesRecordSet.Fields("Description").Value, ""))

      DateAddedLabel.Text = GetLabelText(Utilities.RemoveDBNullsFromString(DBItemPropertiesRecordSet.Fields("DateLoaded").Value, ""))
      LockLabel.Visible = False
      LockTitleLabel.Visible = False
   End Sub
End Class
