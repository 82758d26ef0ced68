''' <summary>
''' Help/Credits: the outside libraries FUTURES is built on, with the versions it references.
''' </summary>
Public Class frmCredits

    Public Sub New()
        InitializeComponent()
        Dim Lines As New List(Of String) From {"FUTURES makes use of the following components:", ""}
        For Each Reference As Reflection.AssemblyName In Reflection.Assembly.GetExecutingAssembly.GetReferencedAssemblies.OrderBy(Function(x) x.Name)
            ' The .NET Framework's own assemblies are not listed.
            If Reference.Name.StartsWith("System") OrElse Reference.Name.StartsWith("Microsoft.VisualBasic") OrElse Reference.Name = "mscorlib" Then Continue For
            Lines.Add(Reference.Name & "  " & Reference.Version.ToString)
        Next
        InfoTextBox.Lines = Lines.ToArray
    End Sub

End Class
