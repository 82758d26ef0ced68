''' <summary>
''' Help/About: product, version, copyright, licence level held and the runtime.
''' </summary>
Public Class frmAbout

    Public Sub New()
        InitializeComponent()
        ' Each entry in the array below becomes one line of the text box, read from the running
        ' assembly's attributes except the licence, user and runtime lines.
        With My.Application.Info
            Me.Text = "About " & .Title
            ' The empty string leaves a blank line between the product details and the session
            ' details. The 64-bit or 32-bit tag describes the running process, not the machine.
            InfoTextBox.Lines = {
                .ProductName & " - " & .Description,
                "Version " & .Version.ToString,
                .Copyright,
                .CompanyName,
                "",
                "Licence: " & FutureApp.LicenceLevelHeld.ToString,
                "User: " & FutureApp.UserName,
                "Runtime: " & Environment.Version.ToString & If(Environment.Is64BitProcess, " (64-bit)", " (32-bit)"),
                "Program folder: " & .DirectoryPath}
        End With
    End Sub

End Class
