''' <summary>
''' Holds a snapshot of a map's alignment and grid settings that can be read from one EntityMapGUI
''' and written to another. CopyMapGUISettings takes the ruler, overlap and spacing values from the
''' GUI itself, and the grid and alignment values from its displayed MindFusion DiagramPage.
''' ApplyToMapGUI writes the same values back along the same split. Both methods do nothing when
''' given a null GUI.
''' </summary>
Public Class MapAlignmentSettings
    Public Property SnapToGrid As Boolean = False
    Public Property GridSizeX As Single = 25.0F
    Public Property GridSizeY As Single = 25.0F
    Public Property ShowRuler As Boolean = False
    Public Property ShowGrid As Boolean = False
    Public Property IsGridDisplayedAsPoints As Boolean = False
    Public Property AutoAlignNodes As Boolean = True
    Public Property RestrictOverlap As Boolean = False
    Public Property MinimumNodeSpacing As Single = 25.0F

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Starts from the property defaults above and then overwrites them with the given map's
    ''' settings; a null map leaves the defaults in place.
    ''' </summary>
    Public Sub New(mapGUIToCopySettingsFrom As EntityMapGUI)
        Me.New()
        Me.CopyMapGUISettings(mapGUIToCopySettingsFrom)
    End Sub

    Public Sub CopyMapGUISettings(mapGUI As EntityMapGUI)
        If mapGUI IsNot Nothing Then
            With mapGUI
                Me.ShowRuler = .IsRulerVisible
                Me.RestrictOverlap = .IsNodeOverlapRestricted
                Me.MinimumNodeSpacing = .MinimumNodeSpacing
            End With

            Dim displayedMap As MindFusion.Diagramming.DiagramPage = mapGUI.DisplayedMap
            With displayedMap
                Me.AutoAlignNodes = .AutoAlignNodes
                Me.SnapToGrid = .AlignToGrid
                Me.GridSizeX = .GridSizeX
                Me.GridSizeY = .GridSizeY
                Me.ShowGrid = .ShowGrid
                ' Only the Lines style is recorded as lines; any other grid style is stored as
                ' points.
                If .GridStyle = MindFusion.Diagramming.GridStyle.Lines Then
                    Me.IsGridDisplayedAsPoints = False
                Else
                    Me.IsGridDisplayedAsPoints = True
                End If
            End With
        End If
    End Sub

    Public Sub ApplyToMapGUI(mapGUI As EntityMapGUI)
        If mapGUI IsNot Nothing Then
            mapGUI.IsRulerVisible = Me.ShowRuler
            mapGUI.IsNodeOverlapRestricted = Me.RestrictOverlap
            mapGUI.MinimumNodeSpacing = Me.MinimumNodeSpacing

            Dim displayedMap As MindFusion.Diagramming.DiagramPage = mapGUI.DisplayedMap
            With displayedMap
                .AutoAlignNodes = Me.AutoAlignNodes
                .AlignToGrid = Me.SnapToGrid
                .GridSizeX = Me.GridSizeX
                .GridSizeY = Me.GridSizeY
                .ShowGrid = Me.ShowGrid
                ' Only Points or Lines is ever written back. A grid style that was neither when it
                ' was read therefore returns as Points.
                If Me.IsGridDisplayedAsPoints Then
                    .GridStyle = MindFusion.Diagramming.GridStyle.Points
                Else
                    .GridStyle = MindFusion.Diagramming.GridStyle.Lines
                End If
            End With
        End If
    End Sub
End Class
