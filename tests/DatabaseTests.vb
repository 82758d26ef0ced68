Imports System.IO
Imports FUTURE

''' <summary>
''' The .ftrl login file, and a made-up PIN at start-up.
''' </summary>
Public Class DatabaseTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(Folder)
    End Sub

    <Fact>
    Public Sub FtrlLoginReadsBackOnlyWithItsPasswordAndFromItsPlace()
        ' File > New FTRL: the file named, the login typed in, restricted to its location, OK; No to the Database Explorer.
        Dim Address As String = Path.Combine(Folder, "Server.ftrl")
        TestProgram.Run(Sub() AsUser(AddressOf fMainForm.NewFTRLToolStripButton.PerformClick,
                                     Sub(f)
                                         If NameFile(f, Address) Then Return
                                         With CType(f, DbLoginSpecificationForm)
                                             TypeIn(.ServerTextBox, "127.0.0.1")
                                             TypeIn(.PortTextBox, "1433")
                                             TypeIn(.DatabaseTextBox, "Fields")
                                             TypeIn(.UserTextBox, "planner")
                                             TypeIn(.PasswordTextBox, "s3<&>t;x")
                                             .RestrictLocationCheckBox.Checked = True
                                             .OK_Button.PerformClick()
                                         End With
                                     End Sub, Expected:={"Is this a FUTURES database?"}))

        Dim Read As New FtrlContent With {.FileAddress = Address, .FilePassword = GenericDatabase.FtrlFilePassword}
        Assert.True(Read.ReadFromFile())
        Assert.Equal({"127.0.0.1", "Fields", "planner", "s3<&>t;x"}, {Read.ServerName, Read.DatabaseName, Read.UserName, Read.DatabasePassword})
        Assert.Equal(1433, Read.Port)
        Assert.Equal(DatabaseType.ftMicrosoftSQLServer, Read.DatabaseType)

        Dim WrongKey As New FtrlContent With {.FileAddress = Address, .FilePassword = "not the password"}
        Dim Opened As Boolean = False
        Try
            Opened = WrongKey.ReadFromFile()
        Catch ex As ApplicationException
        End Try
        Assert.False(Opened)
        Assert.NotEqual("planner", WrongKey.UserName)

        Dim Moved As String = Path.Combine(Folder, "Moved.ftrl")
        File.Copy(Address, Moved)
        Dim ReadMoved As New FtrlContent With {.FileAddress = Moved, .FilePassword = GenericDatabase.FtrlFilePassword}
        Assert.Throws(Of ApplicationException)(Function() ReadMoved.ReadFromFile())
        Assert.Equal("", ReadMoved.DatabasePassword)
    End Sub

    <Fact>
    Public Sub MadeUpPinGrantsNoLevel()
        Assert.Equal(FUTUREApplication.LicenceLevels.None, FutureApp.GetLicenceLevelFromPIN(123456789.0))
    End Sub

End Class
