Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The Map Layout ribbon on a model's network map: background colour and image (from a file or
''' from the database), Remove Overlap, and Read Network Layout from another saved model.
''' </summary>
Public Class MapLayoutJobTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(Folder)
    End Sub

    ''' <summary>A new model in Db (a new .ftrs of this test's folder if not given), its network map shown.</summary>
    Private Function ModelWithMapShown(Name As String, Optional Db As FUTUREDatabase = Nothing) As Model
        Dim M As Model = fMainForm.CreateNewModel(Name, If(Db, NewDatabase(Folder, Name)), "1")
        fMainForm.GetModelGUI(M).DisplayMapView(M.ActiveNetwork)
        Return M
    End Function

    ''' <summary>A node added under the head node, placed at (X, Y) on the map.</summary>
    Private Shared Function NodePlacedAt(M As Model, X As Single, Y As Single) As Node
        M.ActiveNetwork.ActiveNode = M.ActiveNetwork.HeadNode
        Dim N As Node = CType(fMainForm.GUIAddNewEntity(GetType(Node), M, False), Node)
        N.PictogramProps.UpdateCoordinates(X, Y, True)
        Return N
    End Function

    <Fact>
    Public Sub BackgroundColourPickedIsTheMapsBackground()
        TestProgram.Run(
            Sub()
                Dim M As Model = ModelWithMapShown("Coloured")
                ' Map Layout > Background Color: the user clicks the light blue swatch, OK.
                AsUser(AddressOf fMainForm.BackgroundColorToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, EvvezoExtendedColorDialog)
                            Dim Swatch = .PalettePanel.Controls.Cast(Of Control).First(Function(c) c.BackColor.ToArgb = Drawing.Color.LightBlue.ToArgb)
                            ClickOn(Swatch)
                            .OK_Button.PerformClick()
                        End With
                    End Sub)
                Assert.Equal(Drawing.Color.LightBlue.ToArgb, M.ActiveNetwork.MapModel.MapBackColor.ToArgb)
                Assert.Equal(Drawing.Color.LightBlue.ToArgb, CType(MapOf(M).DisplayedMap.BackBrush, MindFusion.Drawing.SolidBrush).Color.ToArgb)
                ' Saved, the network's row keeps it.
                Assert.True(M.FileSaveFromGUI(False, False))
                M.Database.PauseUntilBackgroundTransactionsExecuted("")
                Assert.Equal("LightBlue", CStr(M.Database.OpenDataTable($"SELECT BackColorHTML FROM GUINetworks WHERE Run = '{M(False).ID}'", Nothing).Rows(0)(0)))
            End Sub)
    End Sub

    ''' <summary>
    ''' Map Layout > Background Image > Select Image from File (the image loaded into the model's
    ''' database through its form) or from Database (an image stored before, picked in the
    ''' explorer): the map is drawn over the image, of its size.
    ''' </summary>
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub BackgroundImageIsShownUnderTheMap(FromFile As Boolean)
        TestProgram.Run(
            Sub()
                Dim M As Model = ModelWithMapShown("Backdrop")
                Dim Png As String = Path.Combine(Folder, "field.png")
                Using Picture As New Drawing.Bitmap(40, 30)
                    Picture.Save(Png, Drawing.Imaging.ImageFormat.Png)
                End Using
                If FromFile Then
                    AsUser(AddressOf fMainForm.SelectImageFromFileToolStripMenuItem.PerformClick,
                        Sub(f)
                            With CType(f, LoadImage)
                                .ImageFileBrowseControl.Text = Png
                                .OKButton.PerformClick()
                            End With
                        End Sub, Expected:={$"'{Png}' successfully imported to 'DB:\field.png'."})
                Else
                    Dim Stored As New DatabaseImage(M.Database, "DB:\field.png")
                    Stored.ReadImageFromFile(Png)
                    Stored.WritePropertiesToDatabase()
                    AsUser(AddressOf fMainForm.SelectImageFromDatabaseToolStripMenuItem.PerformClick,
                        Sub(f)
                            With CType(f, OpenRunExplorer)
                                SelectRow(.OpenRunEvvezoBrowser, "field.png")
                                .OK_Button.PerformClick()
                            End With
                        End Sub)
                End If
                Dim Image As DatabaseImage = M.Database.DatabaseImageFromLongName("DB:\field.png", True)
                Assert.Equal(New Guid(Image.ID), M.ActiveNetwork.MapModel.BackgroundImageGuid)
                Dim Under = MapOf(M).BackgroundImageNode
                Assert.True(Under.Visible)
                Assert.Equal(New Drawing.Size(40, 30), Under.Image.Size)
            End Sub)
    End Sub

    <Fact>
    Public Sub RemoveOverlapMovesNodesApart()
        TestProgram.Run(
            Sub()
                Dim M As Model = ModelWithMapShown("Crowded")
                Dim A As Node = NodePlacedAt(M, 300, 300), B As Node = NodePlacedAt(M, 305, 302)
                Dim Map As EntityMapGUI = MapOf(M)
                Dim Drawn = Function(N As Node) Map.DisplayedMap.Nodes.OfType(Of NodePictogram).Single(Function(p) p.NodeRepresented Is N)
                Assert.True(Drawn(A).Bounds.IntersectsWith(Drawn(B).Bounds))

                fMainForm.RemoveOverlapToolStripButton.PerformClick()
                Assert.False(Drawn(A).Bounds.IntersectsWith(Drawn(B).Bounds))
                ' The nodes keep where they were drawn.
                Assert.Equal(Drawn(B).Bounds.Left, B.PictogramProps.PictureBoxLeft)
            End Sub)
    End Sub

    ''' <summary>
    ''' Map Layout > Read Network Layout on a saved model: the other saved model picked in the
    ''' explorer; its node's place and the map's colour come to this model's map.
    ''' </summary>
    <Fact>
    Public Sub NetworkLayoutIsReadFromAnotherSavedModel()
        TestProgram.Run(
            Sub()
                Dim Source As Model = ModelWithMapShown("Laid Out")
                NodePlacedAt(Source, 420, 260)
                Source.ActiveNetwork.MapModel.MapBackColor = Drawing.Color.Khaki
                Assert.True(Source.FileSaveFromGUI(False, False))
                Dim Target As Model = ModelWithMapShown("Unlaid", Source.Database)
                Dim N As Node = NodePlacedAt(Target, 100, 100)
                Assert.True(Target.FileSaveFromGUI(False, False))

                AsUser(AddressOf fMainForm.ReadNetworkLayoutToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, OpenRunExplorer)
                            SelectRow(.OpenRunEvvezoBrowser, "Laid Out")
                            .OK_Button.PerformClick()
                        End With
                    End Sub)
                Assert.Equal(420.0F, N.PictogramProps.PictureBoxLeft)
                Assert.Equal(Drawing.Color.Khaki.ToArgb, Target.ActiveNetwork.MapModel.MapBackColor.ToArgb)
                Dim Drawn = MapOf(Target).DisplayedMap.Nodes.OfType(Of NodePictogram).Single(Function(p) p.NodeRepresented Is N)
                Assert.Equal(New Drawing.PointF(420, 260), Drawn.Bounds.Location)
            End Sub)
    End Sub

End Class
