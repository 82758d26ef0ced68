Option Explicit On

''' <summary>
''' An extension of Form to ease the use of docking controls to main form and floating
''' </summary>
''' <remarks>This class inherits from Form in order to leverage the Form designer for
''' docked controls. It ensures that the controls will still be useable as forms for debugging
''' and automated testing.
''' </remarks>
Partial Public Class FutureGUIDockableControl

#Region "Properties & Methods"

    ''' <summary>
    ''' The form is built as a borderless, non-top-level child so that a dock can host it like
    ''' an ordinary control. ShowAsModalDialog switches these two settings only for as long as
    ''' the dialog is open.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.TopLevel = False
        Me.FormBorderStyle = FormBorderStyle.None
    End Sub


    ''' <summary>
    ''' Returns (if active) the parent dock that holds this control
    ''' </summary>
    Public ReadOnly Property ParentDock() As FutureGUIDock
        Get
            Return m_parentDock
        End Get
    End Property

    ''' <summary>
    ''' Set/Get control's Text string - docked controls also receive window title update
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal s As String)
            MyBase.Text = s
            ' The dock caption is updated only while a dock holds this control. The form's own
            ' Text is always set first.
            If m_parentDock IsNot Nothing Then
                m_parentDock.UpdateCaption(Me, s)
            End If
        End Set
    End Property

#End Region

#Region "Form style replicas (disabled)"

    ''' <summary>
    ''' Revert to hidden state (back to collection of docked controls)
    ''' </summary>
    ''' <exception cref="NotImplementedException">Not Supported!</exception>
    Public Shadows Sub Show()
        ' Shadows hides Form.Show only when it is called through this type. A call made
        ' through a plain Form reference still reaches the base method.
        Throw New NotImplementedException("Not supported. Please use .ShowOnMainForm() or .ShowAsModalDialog()")
    End Sub

    ''' <summary>
    ''' Remove from Parent dock and display as modal
    ''' </summary>
    ''' <exception cref="NotImplementedException">Not Supported!</exception>
    Public Shadows Sub ShowDialog()
        Throw New NotImplementedException("Not supported. Please use .ShowOnMainForm() or .ShowAsModalDialog()")
    End Sub


#End Region

#Region "Support for DockForms using ShowAsModalDialog/ShowOnMainForm methods instead of Show/ShowDialog"

    ''' <summary>
    ''' Show this form as modal owned by ownerForm
    ''' </summary>
    ''' <param name="ownerForm"></param>
    ''' <remarks>Useful to avoid accidental loss of data in modeless vs main form focus</remarks>
    Friend Sub ShowAsModalDialog(ByVal ownerForm As Form)
        ' ShowDialog rejects a form that is not top-level, so TopLevel must be True before the
        ' call. ownerForm must not be Nothing, because its Icon is read.
        MyBase.TopLevel = True
        MyBase.FormBorderStyle = FormBorderStyle.Sizable
        MyBase.MinimizeBox = False
        MyBase.Icon = ownerForm.Icon
        MyBase.ShowDialog(ownerForm)
        ' ShowDialog returns only after the dialog has closed. The child style is restored
        ' here so the form can be docked again.
        MyBase.TopLevel = False
        MyBase.FormBorderStyle = FormBorderStyle.None
    End Sub

    ''' <summary>
    ''' Show this form docked to mainform 
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ShowOnMainForm(ByVal parentDock As FutureGUIDock)
        ' parentDock must not be Nothing. It is kept so that Text, OnFormClosing and Dispose
        ' can reach the dock later.
        m_parentDock = parentDock
        m_parentDock.AddDockedControl(Me)
        fMainForm.ActiveDockedControl = Me
    End Sub

    Private m_parentDock As FutureGUIDock


#End Region

#Region "Form Behaviour"


    ''' <summary>
    ''' This flag is set only by DisplayDockedFormAsModalFloat and is cleared there once the
    ''' dialog has returned. While it is set, closing the window only hides the form, which then
    ''' goes back to its dock instead of closing.
    ''' </summary>
    Private m_IsFormDisplayedAsModalFloat As Boolean = False

    ''' <summary>
    ''' Hook into Closing event and send it back to the control to call hide
    ''' brought here. Next time it must show on mainform.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)

        ' This is the close of a modal float. The form is hidden; DisplayDockedFormAsModalFloat
        ' re-docks it once it is a child again. e.Cancel stays False, so the modal loop ends.
        If m_IsFormDisplayedAsModalFloat Then
            MyBase.Hide()
        ElseIf Me.ParentDock IsNot Nothing AndAlso Me.ParentDock.DockingManager1.IsFloating(Me) Then
            Me.ParentDock.DockingManager1.DockControl(Me, Me.ParentDock, Syncfusion.Windows.Forms.Tools.DockingStyle.Top, 200)
            e.Cancel = True
        Else
            ' Base handlers run first so that FormClosing subscribers can cancel. The form
            ' leaves its dock only if the close goes ahead.
            MyBase.OnFormClosing(e)
            If Not e.Cancel AndAlso m_parentDock IsNot Nothing Then
                m_parentDock.RemoveDockedControl(Me)
                m_parentDock = Nothing
            End If
        End If

    End Sub

#End Region

#Region "Cut/Copy/Paste interface"

    ''' <summary>
    ''' Cuts the currently selected item to the clipboard.
    ''' </summary>
    ''' <exception cref="FUTUREException">Inheriting sub-class does not implement this method</exception>
    ''' <remarks>If there is no valid selection or if this operation is not supported by the inheriting sub-class, raises an exception</remarks>
    Friend Overridable Sub CutSelectedItems()
        ' The base versions of the edit operations always throw. A subclass that supports an
        ' operation must override it.
        Throw New FUTUREException("Cut operation not supported by '" & Me.Text & "'.")
    End Sub

    ''' <summary>
    ''' Copies to the clipboard the currently selected item
    ''' </summary>
    ''' <exception cref="FUTUREException">Inheriting sub-class does not implement this method</exception>
    ''' <remarks>If there is no valid selection or if this operation is not supported by the inheriting sub-class, raises an exception</remarks>
    Friend Overridable Sub CopySelectedItems()
        Throw New FUTUREException("Copy operation not supported by '" & Me.Text & "'.")
    End Sub

    ''' <summary>
    ''' Pastes from the clipboard to (wherever appropriate) 
    ''' </summary>
    ''' <exception cref="FUTUREException">Inheriting sub-class does not implement this method</exception>
    ''' <remarks>This operation may behave as inheriting class sees appropriate.
    ''' <para>If this operation is not supported by the inheriting sub-class, raises an exception</para></remarks>
    Friend Overridable Sub PasteFromClipboard()
        Throw New FUTUREException("Paste operation not supported by '" & Me.Text & "'.")
    End Sub

    ''' <summary>
    ''' Pastes from the clipboard without using a "container" 
    ''' </summary>
    ''' <exception cref="FUTUREException">Inheriting sub-class does not implement this method</exception>
    ''' <remarks>This operation may behave as inheriting class sees appropriate.
    ''' <para>If this operation is not supported by the inheriting sub-class, raises an exception</para></remarks>
    Friend Overridable Sub PasteUnaccompanied()
        Throw New FUTUREException("Paste operation without sub-entities not supported by '" & Me.Text & "'.")
    End Sub

#End Region

#Region "Delete (das Loschen) interface"
    ''' <summary>
    ''' Deletes the currently selected items.
    ''' </summary>
    ''' <exception cref="FUTUREException">Inheriting sub-class does not implement this method</exception>
    ''' <remarks>If this operation is not supported by the inheriting sub-class, raises an exception</remarks>
    Friend Overridable Sub DeleteSelectedItems()
        Throw New FUTUREException("Delete operation not supported by '" & Me.Text & "'.")
    End Sub
#End Region

#Region "Display Docked Form as Modal Float"

    ''' <summary>
    ''' Displays this FORM docked control as a modal float form.
    ''' </summary>
    ''' <remarks>
    ''' (First removes it from the FutureGUIDock panel, then hides it, then displays it.)
    ''' </remarks>
    Friend Sub DisplayDockedFormAsModalFloat()

        ' This flag must be set before the dialog opens, because OnFormClosing reads it while
        ' the dialog closes. m_parentDock must be set here, and it is kept so the form can be
        ' docked again.
        m_IsFormDisplayedAsModalFloat = True

        m_parentDock.RemoveDockedControl(Me)
        Me.Hide()
        ' This call blocks until the modal dialog closes, and gives back the child style.
        Me.ShowAsModalDialog(fMainForm)
        m_IsFormDisplayedAsModalFloat = False
        Me.ShowOnMainForm(m_parentDock)

    End Sub

#End Region

End Class
