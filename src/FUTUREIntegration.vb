Option Explicit On

''' <summary>
''' A version of the .Net OpenFileDialog. This one remembers the last directory each time it is opened.
''' </summary>
''' <remarks> Replaces the older FutureOpenDialog</remarks>
Public Class FutureOpenFileDialog
    Implements IDisposable


#Region "Initialization and termination"

    ''' <summary>
    ''' Constructor - initializes internals according to parameter. Remembers the directory from where the last
    ''' file was opened and based on that decides where to get and save the initial directory from. 
    ''' Optimized for specific functionalities -currently for Open Database and Open Excel File.
    ''' </summary>
    ''' <param name="RegistrySettingToSaveDirectory">Corresponds to one of the Registry Settings values</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal RegistrySettingToSaveDirectory As String)

        ' AutoUpgradeEnabled = False keeps the older dialog style. The initial folder and
        ' filter come from the settings entry named by the key.
        OFD = New OpenFileDialog() With {.AutoUpgradeEnabled = False, .ValidateNames = True}
        Me.DirectoryRegistrySetting = RegistrySettingToSaveDirectory

        'NOTE: beings REPLICATED FROM UserSettings
        Select Case Me.DirectoryRegistrySetting
            Case "FutureDatabaseDirectory"
                Me.OFD.InitialDirectory = MyFutureUserSettings.FutureDatabaseDirectory
                Me.OFD.Filter = FutureOpenFileDialog.FilterStringForFutureDatabases
                ' FilterIndex is one-based, and FilterStringForFutureDatabases has four
                ' entries. A stored index is applied only when it lies in the range 1 to 4;
                ' otherwise the dialog default is kept.
                If MyFutureUserSettings.FileOpenDialogFilterIndex > 0 AndAlso MyFutureUserSettings.FileOpenDialogFilterIndex < 5 Then
                    Me.OFD.FilterIndex = MyFutureUserSettings.FileOpenDialogFilterIndex
                End If
            Case "ExcelDirectory"
                Me.OFD.InitialDirectory = MyFutureUserSettings.ExcelDirectory
                Me.OFD.Filter = "MS Excel Files (*.xls*)|*.xls*|All files (*.*)|*.*"
            Case "OFMDirectory"
                Me.OFD.InitialDirectory = MyFutureUserSettings.OFMDirectory
                Me.OFD.Filter = FutureOpenFileDialog.FilterStringForGenericDatabases
            Case "VFPDirectory"
                Me.OFD.InitialDirectory = MyFutureUserSettings.VFPDirectory
                Me.OFD.Filter = "All files (*.*)|*.*"
            Case "RSM_FileOpenDirectory"
                Me.OFD.InitialDirectory = MyFutureUserSettings.RSM_FileOpenDirectory
                Me.OFD.Filter = "RSM files (*.rsm)|*.rsm*|Text files (*.txt)|*.txt*|All files (*.*)|*.*"
            Case "PHDWinFutureDirectory"
                Me.OFD.InitialDirectory = MyFutureUserSettings.PHDWinFutureDirectory
                Me.OFD.Filter = FutureOpenFileDialog.FilterStringForFutureDatabases
            Case "PHDWinCsvDirectory"
                Me.OFD.InitialDirectory = MyFutureUserSettings.PHDWinCsvDirectory
                'Added .FUT support
                Me.OFD.Filter = "FUTURES CSV files (*.fut)|*.fut*|CSV files (*.csv)|*.csv*|Text files (*.txt)|*.txt*|All files (*.*)|*.*"
            Case "SelectionXmlDirectory"
                Me.OFD.InitialDirectory = MyFutureUserSettings.SelectionXmlDirectory
                Me.OFD.Filter = "XML files (*.xml)|*.xml*|Text files (*.txt)|*.txt*|All files (*.*)|*.*"
            Case "ImageDirectory"
                Me.OFD.InitialDirectory = MyFutureUserSettings.ImageDirectory
                Me.OFD.Filter = "Image Files(*.BMP;*.JPG;*.GIF;*.PNG;*.TIF)|*.BMP;*.JPG;*.GIF;*.JPEG;*.PNG;*.TIF|All files (*.*)|*.*"
            Case Else
                ' For an unknown key a message is shown, and construction still succeeds with
                ' no initial directory and no filter.
                EvvezoTaskDialog.EvvezoMsgBox("Minor error - Unable to read record of last directory used. Please contact Evvezo.", MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
        End Select
        'NOTE: END - BEING REPLICATED FROM UserSettings
    End Sub

    ''' <summary>
    ''' With no key given, the dialog uses the database directory settings.
    ''' </summary>
    Public Sub New()
        Me.New("FutureDatabaseDirectory")
    End Sub

#End Region

#Region "FileOk handling"

    ''' <summary>
    ''' Saves the directory choice to the appropriate registry setting
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Ignore the event parameter. It is only raised when a valid file name has been chosen.</remarks>
    Private Sub OFD_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OFD.FileOk
        ' FileOk fires only once a valid name has been confirmed. Errors are reported and not
        ' rethrown, and e.Cancel is never set, so the selection is accepted even if saving the
        ' folder fails.
        Try
            ' Only the folder is stored. For example, C:\Data\wells.ftrs gives C:\Data.
            Dim fileSelection = My.Computer.FileSystem.GetParentPath(OFD.FileName)

            Select Case Me.DirectoryRegistrySetting
                Case "FutureDatabaseDirectory"
                    MyFutureUserSettings.FutureDatabaseDirectory = fileSelection
                    ' The filter index is saved only for the database key, which matches the
                    ' range check in the constructor.
                    MyFutureUserSettings.FileOpenDialogFilterIndex = OFD.FilterIndex
                Case "ExcelDirectory"
                    MyFutureUserSettings.ExcelDirectory = fileSelection
                Case "OFMDirectory"
                    MyFutureUserSettings.OFMDirectory = fileSelection
                Case "VFPDirectory"
                    MyFutureUserSettings.VFPDirectory = fileSelection
                Case "RSM_FileOpenDirectory"
                    MyFutureUserSettings.RSM_FileOpenDirectory = fileSelection
                Case "PHDWinFutureDirectory"
                    MyFutureUserSettings.PHDWinFutureDirectory = fileSelection
                Case "PHDWinCsvDirectory"
                    MyFutureUserSettings.PHDWinCsvDirectory = fileSelection
                Case "SelectionXmlDirectory"
                    MyFutureUserSettings.SelectionXmlDirectory = fileSelection
                Case "ImageDirectory"
                    MyFutureUserSettings.ImageDirectory = fileSelection
                Case Else
                    ' This key list must match the one in the constructor. A new key has to be
                    ' added to both Select Case blocks.
                    Throw New ApplicationException("Minor error - Unexpected DirectoryRegistrySetting value (" & Me.DirectoryRegistrySetting & "). Please contact Evvezo - tel +44 1632 960000 or email support@vendor.example. ")
            End Select

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

#End Region

#Region "Properties and Dispose"

    ''' <summary>
    ''' Callers show the dialog and read FileName through this field. WithEvents ties OFD_FileOk
    ''' to whichever dialog the field currently holds.
    ''' </summary>
    Public WithEvents OFD As OpenFileDialog

    ''' <summary>
    ''' The constructor reads this key once, and FileOk reads it again when saving. Changing it
    ''' after construction saves the folder under the new key, while the initial folder still
    ''' comes from the old one.
    ''' </summary>
    Public DirectoryRegistrySetting As String


    ''' <summary>
    ''' A second call does nothing, because OFD is cleared.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        'Possibly hiding inside...
        If OFD IsNot Nothing Then
            OFD.Dispose()
            OFD = Nothing
        End If
    End Sub

#End Region

#Region "converted from UserSettings"

    ''' <summary>
    ''' Initial FILTER values for FUTURES Database-related open dialogs
    ''' </summary>
    '''<exclude /> 
    Friend Shared ReadOnly Property FilterStringForFutureDatabases() As String
        Get
            ' The filter string holds description|pattern pairs, giving four entries. A
            ' pattern such as *.ftr* matches every extension that starts with ftr.
            Return "FUTURES files (*.ftrs, *.ftrl, *.ftrx))|*.ftr*|ODBC data source name files (*.dsn)|*.dsn*|Universal data link files (*.udl)|*.udl*|All files (*.*)|*.*"
        End Get
    End Property
    ''' <summary>
    ''' Initial FILTER values for generic (Sql Server/Oracle) Database-related open dialogs
    ''' </summary>
    '''<exclude /> 
    Friend Shared ReadOnly Property FilterStringForGenericDatabases() As String
        Get
            ' "All files" comes first, so it is the entry selected at the default index of 1.
            Return "All files (*.*)|*.*|SqlServer or Oracle database (*.ftrl)|*.ftrl|ODBC data source name files (*.dsn)|*.dsn*|Universal data link files (*.udl)|*.udl*"
        End Get
    End Property

#End Region

End Class

#Region "Recordset classes"

''' <summary>
''' This is a forward and backward cursor over a DataTable. The Move methods never check bounds;
''' EOF and BOF report when the index is out of range. A typical loop is MoveFirst, then read
''' while Not EOF, calling MoveNext each time.
''' </summary>
Public Class FutureRecordSet

    ''' <summary>
    ''' Represents a 'data column' which can be accessed by name (specified by a 'Name' property
    ''' - should mimic the DataRows in turn mimicing the ADO.Net model)
    ''' </summary>
    ''' <remarks>Whatever field is returned, is returned as typeless object, 
    ''' client code will do the necessary conversion</remarks>
    Public Class RsField
        Public ParentRs As FutureRecordSet
        Public Name As String = ""

        Public Sub New(ByVal Parent_Rs As FutureRecordSet)
            ParentRs = Parent_Rs
        End Sub

        ''' <summary>
        ''' Gets the Value for accessing a particular column of data based on current index
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>The Value property does not require valid columns but needs at least 
        ''' one Row for the system to return something meaningful, if 
        ''' The DataTable's DataColumn.ColumnName = Fields.Name 
        ''' and DataTable.Rows(CurrentRowIndex)(FieldName) do exist then the Value is returned
        ''' otherwise Value throws an exception</remarks>
        Public ReadOnly Property Value() As Object
            Get
                ' This reads the current row each time it is called. It throws if the index
                ' lies outside the rows or if no column has this name.
                Return ParentRs.m_InternalDataTable.Rows(ParentRs.CurrentRowIndex).Item(Me.Name)
            End Get
        End Property

    End Class


    Public Class FutureRSFieldsCollection

        Public ParentRs As FutureRecordSet

        Public Sub New(ByVal Parent_Rs As FutureRecordSet)
            ParentRs = Parent_Rs
        End Sub

        Public ReadOnly Property Count() As Int32
            Get
                ' This counts columns, not rows.
                Return ParentRs.m_InternalDataTable.Columns.Count
            End Get
        End Property

    End Class


    Private m_CurrentRowIndex As Int32 = 0 'ordinal number of current row (zero-based)

    Public ReadOnly Property CurrentRowIndex() As Int32
        Get
            Return m_CurrentRowIndex
        End Get
    End Property

    'THE 'TABLE' OR 'VIEW' THAT WE ARE MIMICKING HERE
    Private m_InternalDataTable As DataTable

    Public ReadOnly Property RecordCount() As Integer
        Get
            Return Me.InternalDataTable.Rows.Count
        End Get
    End Property

    Public Sub MoveFirst()
        m_CurrentRowIndex = 0
    End Sub

    Public Sub MoveLast()
        ' For an empty table the index becomes -1, so BOF is True.
        m_CurrentRowIndex = InternalDataTable.Rows.Count - 1
    End Sub

    Public Sub MoveNext()
        ' Moving past the last row makes EOF True, and Value then throws.
        m_CurrentRowIndex += 1
    End Sub

    Public Sub MovePrevious()
        m_CurrentRowIndex -= 1
    End Sub

    Public Sub Close()
        ' This disposes the very table passed to the constructor. After Close, every member
        ' that reads the table throws a NullReferenceException.
        Me.m_InternalDataTable.Dispose()
        Me.m_InternalDataTable = Nothing
    End Sub

    Public ReadOnly Property [EOF]() As Boolean
        Get
            ' EOF is True for an empty table whatever the index is. For example, with 3 rows,
            ' an index of 3 gives True.
            If Me.InternalDataTable.Rows.Count = 0 Or CurrentRowIndex > InternalDataTable.Rows.Count - 1 Then
                Return True
            End If

            Return False
        End Get
    End Property

    Public ReadOnly Property [BOF]() As Boolean
        Get
            ' BOF is True for an empty table, or at index -1 after MovePrevious from row 0.
            If Me.InternalDataTable.Rows.Count = 0 Or CurrentRowIndex < 0 Then
                Return True
            End If

            Return False
        End Get
    End Property


    Public ReadOnly Property InternalDataTable() As DataTable
        Get
            Return m_InternalDataTable
        End Get
    End Property

    ''' <summary>
    ''' Each call returns a new field bound only to the name. Its Value is read on access, so it
    ''' follows later moves.
    ''' </summary>
    Public Function Fields(ByVal FieldName As String) As RsField
        Dim tempField As New RsField(Me)
        tempField.Name = FieldName
        Return tempField
    End Function

    Private m_FieldsCollection As New FutureRSFieldsCollection(Me)
    Public Function Fields() As FutureRSFieldsCollection
        Return m_FieldsCollection
    End Function

    ''' <summary>
    ''' The table is stored, not copied, and the cursor starts at row 0. DataTableToUse must not
    ''' be Nothing for any member that reads the table.
    ''' </summary>
    Public Sub New(ByVal DataTableToUse As DataTable)
        MyBase.New()

        m_InternalDataTable = DataTableToUse

    End Sub

End Class


#End Region
