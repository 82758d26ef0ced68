Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' An explorer job seen in passing: one .ftrs opened at addresses spelt with "\" and with "/".
''' </summary>
Public Class FollowUpExplorerTests
    Implements IDisposable

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(m_Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(m_Folder)
    End Sub

    <Fact>
    Public Sub FolderMadeThroughOneSpellingOfTheAddressIsListedThroughTheOther()
        TestProgram.Run(
            Sub()
                ' The program's own "\" joins, as for the database of new models, and a file dialog's "/".
                FutureApp.CreateFtrsDatabase(m_Folder & "\Spelt.ftrs")
                Dim Backslash As EvvezoBrowser = Explorer(m_Folder & "\Spelt.ftrs")
                Dim Slash As EvvezoBrowser = Explorer(m_Folder & "/Spelt.ftrs")
                Slash.FolderLVToolStripMenuItem.PerformClick()
                Backslash.ReloadData()
                Assert.Equal({"New Folder"}, ListNames(Backslash))
            End Sub)
    End Sub

End Class
