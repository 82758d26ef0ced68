Option Strict On
Imports System.Xml.Serialization
Imports MindFusion.Diagramming

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class EntityMapGUI
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base UserControl is still disposed if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so the managed component
            ' container is left alone and only the base class cleans up.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposing the container disposes every component that was registered with it in
                ' one call; controls placed on the user control are not in it and are disposed by
                ' the base call below.
                components.Dispose()
            End If
        Finally
            ' With disposing True, the base UserControl also disposes its child controls, so the
            ' split containers, diagram view, menus and other hosted controls declared below are
            ' released here.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in the other part of this partial class bind to these
    ''' controls. Renaming a field here breaks those clauses.
    ''' </summary>
    Friend WithEvents SplitContainer1 As EvvezoCollapsibleSplitContainer
    ''' <summary>
    ''' The four split containers share one splitter type, so a handler written for that type's
    ''' events can list several of them in a single Handles clause.
    ''' </summary>
    Friend WithEvents SplitContainer3 As EvvezoCollapsibleSplitContainer
    Friend WithEvents SplitContainer4 As EvvezoCollapsibleSplitContainer
    Friend WithEvents DrawGroupOption As System.Windows.Forms.RadioButton
    Friend WithEvents SelectOption As System.Windows.Forms.RadioButton
    Friend WithEvents DetailsLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' The tabbed view, zoom control, overview and ruler all come from the same diagramming library
    ''' that supplies the DiagramPage held in m_MainMap.
    ''' </summary>
    Friend WithEvents TabbedDiagramView1 As MindFusion.Diagramming.WinForms.TabbedDiagramView
    Friend WithEvents SplitContainer2 As EvvezoCollapsibleSplitContainer
    Friend WithEvents ZoomControl1 As MindFusion.Common.WinForms.ZoomControl
    Friend WithEvents QuickViewToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddViewToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SearchEntityComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents searchLabel As System.Windows.Forms.Label
    Friend WithEvents Overview1 As MindFusion.Diagramming.WinForms.Overview
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Two separate context menus exist, so the menu shown can differ depending on what is under
    ''' the pointer; each item below belongs to whichever strip the designer added it to.
    ''' </summary>
    Friend WithEvents MapContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents EditMapEntityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomInToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomOutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomToFitWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MapItemsContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TraceNodePathToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AncestorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DescendantsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisplayBranchSeparatelyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BranchAndNodeToolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddNewReservoirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddNewInterTankFlowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomTo100ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DrawLabelOption As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A TrackBar reports an Integer Value clamped between its Minimum and Maximum, so code reading
    ''' it never sees a fraction or an out-of-range number.
    ''' </summary>
    Friend WithEvents HighlightLevelTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents HighlightCategorisationOption As System.Windows.Forms.RadioButton
    Friend WithEvents HighlightPathOption As System.Windows.Forms.RadioButton
    Friend WithEvents HighlightSelectionOption As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' The highlight choices are RadioButtons, whose Checked state is made mutually exclusive only
    ''' among buttons that share the same parent container.
    ''' </summary>
    Friend WithEvents NoHighlightOption As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents HighlightFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowPathsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents IncludeStepChildrenCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents IncludeStepParentsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UpperNodesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LowerNodesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CategorisationListBox As System.Windows.Forms.ListBox
    Friend WithEvents LockHighlightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DividerGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HighlightSameHCFieldOption As System.Windows.Forms.RadioButton
    Friend WithEvents BranchAndNodeToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RotateRightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RotateLeftToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ruler1 As MindFusion.Diagramming.WinForms.Ruler
    Friend WithEvents ScenarioSelectionControl1 As ScenarioSelectionControl
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PasteWithoutSubentitiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LockPositionsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExportMapToImageFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportCurrentViewToImageFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemShapeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FillColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Typed as an interface, so any entity type implementing it can be made active; it is Nothing
    ''' until assigned.
    ''' </summary>
    Private m_ActivePrimaryEntity As IEntityWithPrimaryDiagram
    ''' <summary>
    ''' Starts as Nothing, so code using it before it is assigned must check for that first.
    ''' </summary>
    Private m_MainMap As MindFusion.Diagramming.DiagramPage
    ''' <summary>
    ''' Holds a colour packed as one 32-bit ARGB value, as produced by Color.ToArgb and read back by
    ''' Color.FromArgb; opaque white, for example, is &amp;HFFFFFFFF, which as a signed Integer is
    ''' -1.
    ''' </summary>
    Private m_mapBackColorARGB As Integer
    ''' <summary>
    ''' A library brush kept alongside the ARGB value, so the two must be updated together or the
    ''' stored colour and the painted background disagree.
    ''' </summary>
    Private m_mapBackBrush As MindFusion.Drawing.Brush
    ''' <summary>
    ''' System.Drawing.Image is IDisposable, so replacing this reference without disposing the old
    ''' image leaves its GDI+ resources held until finalization.
    ''' </summary>
    Private m_mapBackgroundImage As System.Drawing.Image
    ''' <summary>
    ''' Starts as Nothing, so code that sizes or moves this node must check for that first.
    ''' </summary>
    Private m_BackgroundImageNode As MindFusion.Diagramming.ShapeNode
    ''' <summary>
    ''' Defaults to False, so a background image may be stretched unless this is set.
    ''' </summary>
    Private m_IsBackgroundImageFixedAspectRatio As Boolean


    ''' <summary>
    ''' Where this feeds Color.FromArgb as the alpha, it must stay in 0 to 255 or that call throws
    ''' ArgumentException; 0 is fully transparent and 255 fully opaque.
    ''' </summary>
    Private m_transparencyAlphaValue As Integer

    ''' <summary>
    ''' Point is a value type, so this defaults to (0, 0) rather than Nothing and cannot signal that
    ''' no press has happened yet.
    ''' </summary>
    Private m_MouseDownPt As Point
    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Private m_IsPanning As Boolean
    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Private m_DragAlsoLowerNodes As Boolean

    ''' <summary>
    ''' Defaults to Nothing, so code that reads it must check for that first.
    ''' </summary>
    Private m_selectedNodeToDrag As NodePictogram

    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Private m_IsLinkBeingModified As Boolean

    'Set the minimum gap between nodes at runtime for picture stock direction
End Class
