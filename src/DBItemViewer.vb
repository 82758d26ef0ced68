''' <summary>
''' Docked viewer of one database item: a read-only grid of the item's data with the item's
''' properties (author, date added, source, lock) beside it. Derived viewers fill the grid in
''' ReadDataFromDB and the properties in ReadDBItemProperties; the units box switches the grid
''' between field and metric units.
''' </summary>
Public Class DBItemViewer

#Region "Class Variables"

    Protected m_DBItemToView As DatabaseItem
    ''' <summary>
    ''' True while the form is being set up, so the units box does not reload the grid.
    ''' </summary>
    Protected m_initializing As Boolean
    ''' <summary>
    ''' True while the grid's data source is being replaced.
    ''' </summary>
    Protected m_UpdatingTable As Boolean

#End Region

#Region "Class Constructors"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        FormTools.ApplyOSFont(Me)
    End Sub

#End Region

#Region "Class Properties"

    Public ReadOnly Property DBItemToView As DatabaseItem
        Get
            Return m_DBItemToView
        End Get
    End Property

    Public ReadOnly Property DBItemID As String
        Get
            Return m_DBItemToView.ID
        End Get
    End Property

    Public ReadOnly Property DBItemDataBase As FUTUREDatabase
        Get
            Return m_DBItemToView.Database
        End Get
    End Property

    ''' <summary>
    ''' "FIELD" or "METRIC", as chosen in the units box. Nothing chosen counts as field units.
    ''' </summary>
    Public ReadOnly Property DisplayUnits As String
        Get
            If UnitsDropDownComboBox.SelectedItem Is Nothing Then Return "FIELD"
            Return UnitsDropDownComboBox.SelectedItem.ToString.ToUpper
        End Get
    End Property

#End Region

#Region "Subs"

    ''' <summary>
    ''' Shows m_DBItemToView: caption, properties and data.
    ''' </summary>
    Protected Sub UpdateDBItemToView()
        UpdateFormHeadersAndLabels()
        If DBItemDataBase IsNot Nothing Then
            ReadDBItemProperties()
            ReadDataFromDB()
        End If
    End Sub

    Protected Overridable Sub UpdateFormHeadersAndLabels()
        Me.Text = m_DBItemToView.LongName
    End Sub

    ''' <summary>
    ''' Fills DBItemDataGridView with the item's data in DisplayUnits.
    ''' </summary>
    Protected Overridable Sub ReadDataFromDB()
    End Sub

    ''' <summary>
    ''' Fills the property labels from the item's record.
    ''' </summary>
    Protected Overridable Sub ReadDBItemProperties()
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Turns an empty database string into "N/A" so that a label never shows blank.
    ''' </summary>
    Protected Function GetLabelText(ByVal DBString As String) As String
        If DBString = "" Then
            Return "N/A"
        Else
            Return DBString
        End If
    End Function

#End Region

#Region "Events"

    Private Sub UnitsDropDownComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles UnitsDropDownComboBox.SelectedIndexChanged
        If m_initializing OrElse m_DBItemToView Is Nothing Then Return
        Try
            ReadDataFromDB()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        Try
            Dim selectedCells As DataObject = DBItemDataGridView.GetClipboardContent()
            If selectedCells IsNot Nothing Then Clipboard.SetDataObject(selectedCells)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

#End Region

End Class
