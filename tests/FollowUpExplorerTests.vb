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

    ''' <summary>The explorer of that address, its windows made as on screen, as Open Database shows it.</summary>
    Private Shared Function Explorer(Address As String) As EvvezoBrowser
        Dim Browser As EvvezoBrowser = fMainForm.FindExplorerInMDI(Address).ExplorerEvvezoBrowser
        For Each Shown As Control In {Browser, Browser.TreeView, Browser.ListView}
            Assert.NotEqual(IntPtr.Zero, Shown.Handle)
        Next
        Browser.ReloadData()
        Return Browser
    End Function

    Private Shared Function ListNames(Browser As EvvezoBrowser) As IEnumerable(Of String)
        Return Browser.ListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(n) n)
    End Function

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
