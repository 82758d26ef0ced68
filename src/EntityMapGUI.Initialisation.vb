' Holds the state of a user control that maps an entity on a diagram, and sets it up in two
' stages. The constructor hides the diagram tabs and applies the diagram properties. Initialize
' then binds the represented entity and its parent model, sets up the search box and the highlight
' options, loads the menu images, and refreshes from the entity.
Imports Devart.Data.Oracle
Imports Devart.Data.SQLite
Imports MindFusion.Common.WinForms
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.WinForms
Imports SpreadsheetGear

Partial Public Class EntityMapGUI
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Set only by Initialize, so it stays Nothing until that call.
    ''' </summary>
    Private WithEvents m_EntityWithMap As IEntityWithMapGUI
    Private WithEvents m_parentModel As Model

    Friend WithEvents SubMaps As New DiagramDocument

    Protected m_IsBackgroundImageLocked As Boolean = True

    Protected m_mapUseStraightLines As Boolean = True

    Protected m_mapLinkShape As LinkShape = LinkShape.Polyline

    Protected subMapsIsUpdating As Boolean = False

    Protected m_SuspendRefresh As Boolean = False

    Protected m_EntitiesForRemoval As New List(Of IEntityWithGUI)

    ''' <summary>
    ''' Pairs each diagram node with a page of SubMaps.
    ''' </summary>
    Protected m_SubHeadsMapping As New Dictionary(Of Node, DiagramPage)

    Protected m_IsNodeOverlapRestricted As Boolean = True

    Protected m_MinNodeSpacing As Single = 25

    Protected m_IsMapUnshown As Boolean = True

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        TabbedDiagramView1.ShowTabs = False

        InitializeDiagramProperties()

    End Sub
    Public Sub Initialize(entityRepresented As IEntityWithMapGUI)
        m_EntityWithMap = entityRepresented
        m_parentModel = entityRepresented.ParentModel

        ScenarioSelectionControl1.ParentModel = m_parentModel

        ' Typing matches against the list items and appends the rest of the best match; items are
        ' shown and keyed by their Name property.
        With SearchEntityComboBox
            .DropDownStyle = ComboBoxStyle.DropDown
            .AutoCompleteSource = AutoCompleteSource.ListItems
            .AutoCompleteMode = AutoCompleteMode.SuggestAppend
            .DisplayMember = "Name"
            .ValueMember = "Name"
            .Sorted = True
        End With

        Me.QuickViewToolStrip.Visible = True

        ' The "Is" comparison matches only the exact type, so a subclass of Network takes the Else
        ' branch.
        If entityRepresented.GetType Is GetType(Network) Then
            Me.HighlightSameHCFieldOption.Visible = False
            Me.HighlightPathOption.Visible = True
        Else
            Me.HighlightSameHCFieldOption.Visible = True
            Me.HighlightPathOption.Visible = False
        End If

        UpdateMenuImages()

        ' Runs last, so the options and images above are already set when the refresh reads them.
        RefreshfromEntityProperties()

    End Sub
    Private Sub UpdateMenuImages()
        ItemShapeToolStripMenuItem.Image = fMainForm.GetFuturesImage("shape")
        FillColorToolStripMenuItem.Image = fMainForm.GetFuturesImage("fill")

        RotateLeftToolStripMenuItem.Image = fMainForm.GetFuturesImage("rotateleft")
        RotateRightToolStripMenuItem.Image = fMainForm.GetFuturesImage("rotateright")

        ExportMapToImageFileToolStripMenuItem.Image = fMainForm.GetFuturesImage("imageexport")
        ExportCurrentViewToImageFileToolStripMenuItem.Image = fMainForm.GetFuturesImage("imageexportcropped")


    End Sub

End Class
