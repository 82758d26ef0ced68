''' <summary>
''' Shows the change log installed with the program (ChangeLog.txt in the program folder).
''' </summary>
Public Class ChangeLogForm

    Public Sub New()
        InitializeComponent()
        Dim FileName As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "ChangeLog.txt")
        If IO.File.Exists(FileName) Then
            InfoTextBox.Text = IO.File.ReadAllText(FileName)
        Else
            InfoTextBox.Text = "No change log is installed with this copy of FUTURES (" & FileName & " not found)."
        End If
        InfoTextBox.Select(0, 0)
        Me.Text = "Recent Changes - version " & My.Application.Info.Version.ToString
    End Sub

End Class
