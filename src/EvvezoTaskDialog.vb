''' <summary>
''' The message boxes and task dialogs of FUTURES: a main instruction over the message, an optional
''' footnote, and a row of command buttons, shown on Windows Forms.
''' </summary>
Public Module EvvezoTaskDialog

    ''' <summary>
    ''' Returned by the two confirmation dialogs. Closing a dialog without a button maps to Cancel.
    ''' </summary>
    Public Enum TaskDialogResult
        Save
        DoNotSave
        CalculateAndSave
        Cancel
    End Enum

    ''' <summary>
    ''' Used whenever a caller gives no caption, or Nothing or "" as the caption.
    ''' </summary>
    Private Const DefaultCaption As String = "Evvezo FUTURES"

    ''' <summary>
    ''' MessageBox.Show with the FUTURES caption when none is given.
    ''' </summary>
    Public Class EvvezoMessageBox
        Public Shared Function Show(Text As String, Optional Caption As String = "",
                                    Optional Buttons As MessageBoxButtons = MessageBoxButtons.OK,
                                    Optional Icon As MessageBoxIcon = MessageBoxIcon.None,
                                    Optional DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            Return MessageBox.Show(Text, If(String.IsNullOrEmpty(Caption), DefaultCaption, Caption), Buttons, Icon, DefaultButton)
        End Function
    End Class

    ''' <summary>
    ''' MsgBox with the FUTURES caption when none is given.
    ''' </summary>
    Public Function EvvezoMsgBox(Prompt As Object, Optional Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional Title As Object = Nothing) As MsgBoxResult
        ' Nothing or an empty title falls back to the default caption; any other object is
        ' converted with CStr.
        Dim TitleText As String = If(Title Is Nothing, "", CStr(Title))
        Return MsgBox(Prompt, Buttons, If(TitleText = "", DefaultCaption, TitleText))
    End Function

    Public Sub ShowInformationMessage(Owner As IWin32Window, Text As String, Optional Instruction As String = "", Optional Caption As String = "", Optional Footer As String = "")
        ' With a single button, OK is both the accept and the cancel button, so Enter and Esc both
        ' close the dialog.
        ShowTaskDialog(Owner, SystemIcons.Information, Instruction, Text, Footer, Caption, {"OK"}, "OK")
    End Sub

    Public Sub ShowWarningMessage(Owner As IWin32Window, Text As String, Optional Instruction As String = "", Optional Caption As String = "", Optional Footer As String = "")
        ShowTaskDialog(Owner, SystemIcons.Warning, Instruction, Text, Footer, Caption, {"OK"}, "OK")
    End Sub

    ''' <summary>
    ''' Shows the exception's message, with its details as the footnote.
    ''' </summary>
    Public Sub ShowErrorMessage(Ex As Exception)
        ' Shown without an owner, so it is centred on the screen. The footnote holds the
        ' exception's full type name, with its stack trace on the next line when there is one.
        ShowTaskDialog(Nothing, SystemIcons.Error, "An error has occurred.", Ex.Message, Ex.GetType.FullName & If(Ex.StackTrace Is Nothing, "", vbCrLf & Ex.StackTrace), "", {"OK"}, "OK")
    End Sub

    ''' <summary>
    ''' A warning asking Yes or No: returns DialogResult.Yes when the user agrees and
    ''' DialogResult.None otherwise.
    ''' </summary>
    Public Function ShowWarningWithPrompt(Owner As IWin32Window, Text As String, Optional Instruction As String = "", Optional Caption As String = "", Optional Footer As String = "") As DialogResult
        ' "No" is the default button, so Enter answers No. A No, and a dialog closed from the
        ' title bar (""), both give DialogResult.None, so callers cannot tell them apart.
        If ShowTaskDialog(Owner, SystemIcons.Warning, Instruction, Text, Footer, Caption, {"Yes", "No"}, "No") = "Yes" Then Return DialogResult.Yes
        Return DialogResult.None
    End Function

    ''' <summary>
    ''' Offers the given buttons and returns the text of the one clicked ("" when the dialog is closed).
    ''' </summary>
    Public Function ShowUserPrompt(Owner As IWin32Window, Text As String, Buttons As String(), DefaultButton As String, Optional Instruction As String = "", Optional Caption As String = "", Optional Footer As String = "") As String
        ' Buttons appear left to right in the order given, and the text returned matches the
        ' Buttons entry exactly.
        Return ShowTaskDialog(Owner, SystemIcons.Question, Instruction, Text, Footer, Caption, Buttons, DefaultButton)
    End Function

    Public Function ShowConfirmEditDialog(Owner As IWin32Window, Text As String) As TaskDialogResult
        ' Esc clicks the "Cancel" button, and closing from the title bar returns "". Both fall to
        ' Case Else and give Cancel.
        Select Case ShowTaskDialog(Owner, SystemIcons.Question, "", Text, "", "", {"Save", "Don't Save", "Cancel"}, "Save")
            Case "Save"
                Return TaskDialogResult.Save
            Case "Don't Save"
                Return TaskDialogResult.DoNotSave
            Case Else
                Return TaskDialogResult.Cancel
        End Select
    End Function

    ''' <summary>
    ''' Asks what to do with a model's unsaved changes before it closes: calculate and save, save,
    ''' discard or cancel.
    ''' </summary>
    Public Function ShowModelClosingConfirmationDialog(Owner As IWin32Window, ModelName As String, AsPartOfExit As Boolean) As TaskDialogResult
        ' The model name is put into the instruction exactly as given.
        Dim Instruction As String = "Do you want to save the changes to model '" & ModelName & "'?"
        Dim Text As String = If(AsPartOfExit, "FUTURES is closing, and the changes will be lost if not saved.",
                                "The model is being closed, and the changes will be lost if not saved.")
        Select Case ShowTaskDialog(Owner, SystemIcons.Warning, Instruction, Text, "", "", {"Calculate and Save", "Save", "Don't Save", "Cancel"}, "Save")
            Case "Calculate and Save"
                Return TaskDialogResult.CalculateAndSave
            Case "Save"
                Return TaskDialogResult.Save
            Case "Don't Save"
                Return TaskDialogResult.DoNotSave
            Case Else
                Return TaskDialogResult.Cancel
        End Select
    End Function

    ''' <summary>
    ''' Builds and shows the dialog; returns the text of the button clicked, or "" when closed.
    ''' </summary>
    Private Function ShowTaskDialog(Owner As IWin32Window, DialogIcon As Icon, Instruction As String, Text As String, Footer As String,
                                           Caption As String, Buttons As String(), DefaultButton As String) As String
        ' Stays "" unless a button's handler runs, which is how closing from the title bar is
        ' reported.
        Dim Clicked As String = ""
        ' The form sizes itself to its content and is centred on the owner when one is given,
        ' otherwise on the screen.
        Using Dialog As New Form With {.Text = If(String.IsNullOrEmpty(Caption), DefaultCaption, Caption), .FormBorderStyle = FormBorderStyle.FixedDialog,
                                       .MaximizeBox = False, .MinimizeBox = False, .ShowInTaskbar = False, .AutoSize = True,
                                       .AutoSizeMode = AutoSizeMode.GrowAndShrink, .Font = SystemFonts.MessageBoxFont,
                                       .StartPosition = If(Owner Is Nothing, FormStartPosition.CenterScreen, FormStartPosition.CenterParent)}
            ' Two columns: the icon at (0,0) and the messages at (1,0). The button row goes
            ' underneath at (0,1) and spans both columns.
            Dim Layout As New TableLayoutPanel With {.AutoSize = True, .ColumnCount = 2, .Padding = New Padding(12), .Dock = DockStyle.Fill}
            Layout.Controls.Add(New PictureBox With {.Image = DialogIcon.ToBitmap, .SizeMode = PictureBoxSizeMode.AutoSize, .Margin = New Padding(0, 0, 12, 0)}, 0, 0)
            Dim Messages As New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = False}
            If Not String.IsNullOrEmpty(Instruction) Then
                ' A maximum width of 480 with height 0 makes the label wrap at 480 pixels and grow
                ' downwards.
                Messages.Controls.Add(New Label With {.Text = Instruction, .AutoSize = True, .MaximumSize = New Size(480, 0), .ForeColor = Color.DarkBlue,
                                                      .Font = New Font(SystemFonts.MessageBoxFont.FontFamily, SystemFonts.MessageBoxFont.Size * 1.3F)})
            End If
            If Not String.IsNullOrEmpty(Text) Then Messages.Controls.Add(New Label With {.Text = Text, .AutoSize = True, .MaximumSize = New Size(480, 0), .Margin = New Padding(0, 6, 0, 6)})
            If Not String.IsNullOrEmpty(Footer) Then Messages.Controls.Add(New Label With {.Text = Footer, .AutoSize = True, .MaximumSize = New Size(480, 0), .ForeColor = SystemColors.GrayText})
            Layout.Controls.Add(Messages, 1, 0)
            Dim ButtonRow As New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Dock = DockStyle.Fill, .Margin = New Padding(0, 12, 0, 0)}
            For i = Buttons.Length - 1 To 0 Step -1
                ' A fresh local on each pass, so each button's handler records its own text rather
                ' than the loop's last value.
                Dim ButtonText As String = Buttons(i)
                Dim CommandButton As New Button With {.Text = ButtonText, .AutoSize = True, .MinimumSize = New Size(75, 0)}
                AddHandler CommandButton.Click, Sub()
                                                    Clicked = ButtonText
                                                    ' The form is disposed only after ShowDialog
                                                    ' returns, so Clicked is already set by then.
                                                    Dialog.Close()
                                                End Sub
                ButtonRow.Controls.Add(CommandButton)
                ' If no button matches DefaultButton, there is no accept button. With duplicate
                ' texts, the one earliest in the array wins, because the loop runs backwards.
                If ButtonText = DefaultButton Then Dialog.AcceptButton = CommandButton
                ' The button labelled "Cancel", or the only button there is, answers Esc.
                If ButtonText = "Cancel" OrElse Buttons.Length = 1 Then Dialog.CancelButton = CommandButton
            Next
            ' Buttons were added right to left, so the first given stands leftmost.
            Layout.Controls.Add(ButtonRow, 0, 1)
            Layout.SetColumnSpan(ButtonRow, 2)
            Dialog.Controls.Add(Layout)
            ' Keyboard focus starts on the default button.
            If Dialog.AcceptButton IsNot Nothing Then Dialog.ActiveControl = CType(Dialog.AcceptButton, Control)
            Dialog.ShowDialog(Owner)
        End Using
        ' The button text, or "" when the dialog was closed another way.
        Return Clicked
    End Function

End Module
