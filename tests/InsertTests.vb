Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TORTERIO.TORTERIOAcadConn

Public Class InsertTests
    ''' <summary>
    ''' Photo folder the tests load into the window; its subfolder A holds north.JPG and
    ''' deep/plain.JPG, and subfolder B holds southwest.JPG, the files the assertions name.
    ''' </summary>
    Private Shared ReadOnly Tree As String = Path.Combine(Ui.Photos, "tree")
    ''' <summary>
    ''' One options object for the whole class: OpenWindowOnDrawing sets only the two block names
    ''' back, so any other option a test writes here is not undone by this class for the tests after
    ''' it.
    ''' </summary>
    Private Shared ReadOnly Options As ImgProgProperties = ImgProgProperties.ProgOptionsShared

    ''' <summary>
    ''' Looked up on every call, so each test works on whichever document is active at that moment.
    ''' </summary>
    Private Shared Function Db() As Database
        Return Application.DocumentManager.MdiActiveDocument.Database
    End Function

    ''' <summary>Blocks Cam, CamB and Frame with attributes named after EXIF properties, and two Frames in Layout1.</summary>
    Private Shared Function OpenWindowOnDrawing() As F_Main
        ' Each block gets a line from (0,0) to (8,6) and four attribute definitions whose default
        ' text is "-", so a frame that is never filled still reads "-" (the CreateLayouts test
        ' counts on this).
        Using tr As Transaction = Db().TransactionManager.StartTransaction()
            Dim blocks As BlockTable = tr.GetObject(Db().BlockTableId, OpenMode.ForWrite)
            For Each name As String In {"Cam", "CamB", "Frame"}
                Dim block As New BlockTableRecord With {.Name = name}
                blocks.Add(block)
                block.AppendEntity(New Line(Point3d.Origin, New Point3d(8, 6, 0)))
                For Each tag As String In {"GPSLatitudeDec", "DATETIME_DATE", "make", "FileNameShort"}
                    block.AppendEntity(New AttributeDefinition With {.Tag = tag, .TextString = "-"})
                Next
            Next
            ' Two Frame references in Layout1 at x 0 and x 20 serve as the template that
            ' CreateLayoutsFillsCopiesOfTheTemplateLayout expects to be copied and filled.
            Dim paper As BlockTableRecord = tr.GetObject(TORTERIOAcLayout.getLayout(tr, Db(), "Layout1", OpenMode.ForRead).BlockTableRecordId, OpenMode.ForWrite)
            For Each x As Double In {0, 20}
                TORTERIOAcTools.BlockRefInsert(tr, paper, "Frame", New Point3d(x, 0, 0), ObjectId.Null, New Scale3d(1, 1, 1), 0, True, 0)
            Next
            tr.Commit()
        End Using
        ' Set after the commit, so each test starts with Cam for option set A and CamB for set B,
        ' and may then change them.
        Options.BlockName_A = "Cam"
        Options.BlockName_B = "CamB"
        Return Ui.OpenWindow()
    End Function

    ''' <summary>
    ''' Opens every object of the given space twice, once for the type test and once to add it; the
    ''' entities belong to the caller's transaction, so they are valid only while it is open, and
    ''' they come back in the order the block record enumerates them.
    ''' </summary>
    Private Shared Function Entities(Of T As Entity)(tr As Transaction, spaceId As ObjectId) As List(Of T)
        Dim found As New List(Of T)
        Using items = CType(tr.GetObject(spaceId, OpenMode.ForRead), BlockTableRecord).GetEnumerator()
            While items.MoveNext()
                If TypeOf tr.GetObject(items.Current, OpenMode.ForRead) Is T Then found.Add(tr.GetObject(items.Current, OpenMode.ForRead))
            End While
        End Using
        Return found
    End Function

    Private Shared Function ModelSpace(Of T As Entity)(tr As Transaction) As List(Of T)
        Return Entities(Of T)(tr, TORTERIOAcTools.getModelSpace(tr, Db(), OpenMode.ForRead).ObjectId)
    End Function

    Private Shared Function Attributes(tr As Transaction, reference As BlockReference) As Dictionary(Of String, String)
        ' ToDictionary throws if a reference carries two attributes with the same tag; the blocks
        ' made above have four distinct tags.
        Return reference.AttributeCollection.Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), AttributeReference)).ToDictionary(Function(a) a.Tag, Function(a) a.TextString)
    End Function

    Private Shared Function LayerName(tr As Transaction, item As Entity) As String
        Return CType(tr.GetObject(item.LayerId, OpenMode.ForRead), LayerTableRecord).Name
    End Function

    ''' <summary>
    ''' Each coordinate is checked on its own against an absolute tolerance, with a strict
    ''' less-than.
    ''' </summary>
    Private Shared Sub AssertNear(expected As Point3d, actual As Point3d, tolerance As Double)
        Assert.True(Math.Abs(expected.X - actual.X) < tolerance AndAlso Math.Abs(expected.Y - actual.Y) < tolerance AndAlso Math.Abs(expected.Z - actual.Z) < tolerance, $"expected {expected}, got {actual}")
    End Sub

    <Fact>
    Public Sub CheckedPhotosBecomeCameraBlocksWithTheirPhotos()
        Ui.Run(Sub()
                   Dim window As F_Main = OpenWindowOnDrawing()
                   ' The test expects the <<Make>> placeholder to be replaced by the photo's make
                   ' and the colon to become an underscore, giving the layer Cam_TestCam.
                   Options.LayerName_A = "Cam:<<Make>>"
                   Options.LayerName_B = "NoDirection"
                   Options.BlockRotateDegree_A = 5
                   Options.BlockRotateDegree_B = 30
                   Options.BlockMoveLocal_X_B = 1
                   Options.BlockMoveLocal_Y_B = 2
                   Options.ImageInsert_A = True
                   Options.ImageRelToBlock_X_A = 10
                   Options.ImageSize_A = 4
                   Options.Image_LayerName_A = "Img"
                   window.COMB_ProjSysCategories.SelectedItem = "M3D:UTM, WGS84 Datum"
                   window.COMB_ProjSysName.SelectedItem = "UTM84-32N"
                   window.TXT_DirectoryName.Text = Tree
                   ' Checking folder A brings in its photos, including those of its subfolder
                   ' deep, so two block references are expected.
                   Ui.Node(window, "tree", "A").Checked = True
                   Dim written As String = Ui.CommandLine(Sub() window.CMD_OK.PerformClick())

                   Assert.Contains("Warning: no GPSImageDirection available (Image: " & Path.Combine(Tree, "A", "deep", "plain.JPG") & ")", written)
                   ' The command line must end with a fresh prompt after the add-in's messages.
                   Assert.EndsWith("Command: ", written)
                   Using tr As Transaction = Db().TransactionManager.StartTransaction()
                       Dim references As List(Of BlockReference) = ModelSpace(Of BlockReference)(tr)
                       Assert.Equal(2, references.Count)
                       ' bearing 30 (true) gives 90 - 30 = 60 degrees, plus Rotate-Add 5
                       Dim north As BlockReference = references.Single(Function(r) r.Name = "Cam")
                       ' Zone-32N easting and northing of the photo whose latitude attribute is
                       ' 48.137154, allowing one drawing unit of difference.
                       AssertNear(New Point3d(691650.37, 5334754.25, 0), north.Position, 1)
                       Assert.Equal(65 * Math.PI / 180, north.Rotation, 6)
                       Assert.Equal("Cam_TestCam", LayerName(tr, north))
                       Dim values As Dictionary(Of String, String) = Attributes(tr, north)
                       ' The attribute holds text, so it is parsed back and compared to four
                       ' decimal places.
                       Assert.Equal(48.137154, Double.Parse(values("GPSLatitudeDec")), 4)
                       Assert.Equal("2024-05-17", values("DATETIME_DATE"))
                       Assert.Equal("TestCam", values("make"))
                       Assert.Equal("north.JPG", values("FileNameShort"))
                       ' no bearing: option set B, moved by its Move-Add
                       Dim plain As BlockReference = references.Single(Function(r) r.Name = "CamB")
                       AssertNear(New Point3d(693190.16 + 1, 5341798.53 + 2, 0), plain.Position, 1)
                       ' With no bearing the rotation is only set B's Rotate-Add, 30 degrees; set
                       ' A's 5 degrees does not apply.
                       Assert.Equal(30 * Math.PI / 180, plain.Rotation, 6)
                       Assert.Equal("NoDirection", LayerName(tr, plain))
                       ' the photo 10 units beside the camera, turned with it, 4 wide and 3 high (64 x 48 pixels)
                       Dim photo As RasterImage = Assert.Single(ModelSpace(Of RasterImage)(tr))
                       Assert.Equal("Img", LayerName(tr, photo))
                       ' Worked numbers: at 65 degrees cos is about 0.4226 and sin about 0.9063,
                       ' so the image origin lies (4.226, 9.063) from the block, its X axis is
                       ' (1.690, 3.625) for width 4, and its Y axis is (-2.719, 1.268) for height
                       ' 3 = 4 × 48 / 64.
                       AssertNear(north.Position + New Vector3d(10 * Math.Cos(north.Rotation), 10 * Math.Sin(north.Rotation), 0), photo.Orientation.Origin, 0.000001)
                       AssertNear(New Point3d(4 * Math.Cos(north.Rotation), 4 * Math.Sin(north.Rotation), 0), Point3d.Origin + photo.Orientation.Xaxis, 0.000001)
                       AssertNear(New Point3d(-3 * Math.Sin(north.Rotation), 3 * Math.Cos(north.Rotation), 0), Point3d.Origin + photo.Orientation.Yaxis, 0.000001)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub FailedPhotosAreReportedAndTheOthersGoIn()
        Ui.Run(Sub()
                   Dim window As F_Main = OpenWindowOnDrawing()
                   Options.BlockName_B = "Nope"
                   ' With nothing checked, OK must give only this message and insert nothing.
                   Assert.Equal({"No Images selected in ImageTree"}, Ui.Answering(Sub() window.CMD_OK.PerformClick()))
                   ' Switching to the parent folder and checking each top-level node also takes in
                   ' the folder bad, whose photos must fail.
                   window.TXT_DirectoryName.Text = Ui.Photos
                   For Each folder As TreeNode In window.TREE_Files.Nodes
                       folder.Checked = True
                   Next
                   Dim written As String = Ui.CommandLine(Sub() window.CMD_OK.PerformClick())

                   Assert.Contains("Image does not have valid GPS-coordinates in EXIF-Details (Image: " & Path.Combine(Ui.Photos, "bad", "nogps.JPG") & ")", written)
                   Assert.Contains("Error: unknown GPSImageDirectionRef: 'reserved' (Image: " & Path.Combine(Ui.Photos, "bad", "reserved.JPG") & ")", written)
                   ' plain.JPG has no bearing, so it falls to set B, whose block Nope is not in
                   ' the drawing.
                   Assert.Contains("Blockname 'Nope' not found (Image: " & Path.Combine(Tree, "A", "deep", "plain.JPG") & ")", written)
                   Using tr As Transaction = Db().TransactionManager.StartTransaction()
                       ' Only the two photos with a bearing and valid GPS data end up in model
                       ' space; the names are sorted, because the insertion order is not asserted.
                       Assert.Equal({"north.JPG", "southwest.JPG"}, ModelSpace(Of BlockReference)(tr).Select(Function(r) Attributes(tr, r)("FileNameShort")).OrderBy(Function(n) n))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub BlockMissingInTheDrawingIsTakenFromTheSupportPath()
        ' An empty Tripod.dwg in a folder put on ACADPREFIX: Tripod is not a block of the drawing,
        ' so the insert has to find it through that path.
        Dim support As String = Path.Combine(Path.GetTempPath(), "RalraTiaSymbols")
        Directory.CreateDirectory(support)
        File.WriteAllText(Path.Combine(support, "Tripod.dwg"), "")
        Application.SetSystemVariable("ACADPREFIX", support)
        Try
            Ui.Run(Sub()
                       Dim window As F_Main = OpenWindowOnDrawing()
                       Options.BlockName_A = "Tripod"
                       window.TXT_DirectoryName.Text = Tree
                       ' Only north.JPG is checked, so exactly one reference is expected.
                       Ui.Node(window, "tree", "A", "north.JPG").Checked = True
                       Ui.CommandLine(Sub() window.CMD_OK.PerformClick())
                       Using tr As Transaction = Db().TransactionManager.StartTransaction()
                           Assert.Equal("Tripod", Assert.Single(ModelSpace(Of BlockReference)(tr)).Name)
                       End Using
                   End Sub)
        Finally
            ' Set back in Finally, so a failing assertion does not leave the path in place for
            ' later tests.
            Application.SetSystemVariable("ACADPREFIX", "")
        End Try
    End Sub

    <Fact>
    Public Sub SameNamedPhotosOfTwoFoldersKeepTheirOwnPictures()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "RalraTiaSameNames")
        Dim photos As String() = {Path.Combine(folder, "X", "north.JPG"), Path.Combine(folder, "Y", "north.JPG")}
        ' Copies two different photos under the same file name north.JPG into folders X and Y;
        ' overwriting lets the test run again.
        For Each pair In photos.Zip({Path.Combine(Tree, "A", "north.JPG"), Path.Combine(Tree, "B", "southwest.JPG")}, Function(target, source) (target, source))
            Directory.CreateDirectory(Path.GetDirectoryName(pair.target))
            File.Copy(pair.source, pair.target, True)
        Next
        Ui.Run(Sub()
                   Dim window As F_Main = OpenWindowOnDrawing()
                   Options.ImageInsert_A = True
                   window.TXT_DirectoryName.Text = folder
                   window.TREE_Files.Nodes(0).Checked = True
                   ' twice: the second insert reuses each photo's image definition
                   Ui.CommandLine(Sub() window.CMD_OK.PerformClick())
                   Ui.CommandLine(Sub() window.CMD_OK.PerformClick())
                   Using tr As Transaction = Db().TransactionManager.StartTransaction()
                       Dim definitions As List(Of RasterImageDef) = ModelSpace(Of RasterImage)(tr).Select(Function(i) CType(tr.GetObject(i.ImageDefId, OpenMode.ForRead), RasterImageDef)).ToList()
                       ' Two runs of two photos each give four images.
                       Assert.Equal(4, definitions.Count)
                       ' Each of the two distinct definitions points at its own file, so neither
                       ' photo is shown with the other's picture.
                       Assert.Equal(photos, definitions.Distinct().Select(Function(d) d.SourceFileName).OrderBy(Function(n) n))
                       ' Only two definitions in the image dictionary after two runs, so the
                       ' second run made no new ones.
                       Assert.Equal(2, CType(tr.GetObject(RasterImageDef.GetImageDictionary(Db()), OpenMode.ForRead), DBDictionary).Count)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub CreateLayoutsFillsCopiesOfTheTemplateLayout()
        Ui.Run(Sub()
                   Dim window As F_Main = OpenWindowOnDrawing()
                   window.CHK_CreateLayouts.Checked = True
                   ' Lower-case "frame" while the block is named Frame: the test expects the name
                   ' to match anyway.
                   Options.LayoutBlockToUse = "frame"
                   window.TXT_DirectoryName.Text = Tree
                   window.TREE_Files.Nodes(0).Checked = True
                   ' Without a template layout name, OK must give only this message.
                   Assert.Equal({"No Layoutname defined to be used, see property 'LayoutName to copy' in options."}, Ui.Answering(Sub() window.CMD_OK.PerformClick()))
                   Options.LayoutNameToCopy = "Layout1"
                   Ui.CommandLine(Sub() window.CMD_OK.PerformClick())

                   Using tr As Transaction = Db().TransactionManager.StartTransaction()
                       Dim space = Function(layoutName As String) TORTERIOAcLayout.getLayout(tr, Db(), layoutName, OpenMode.ForRead).BlockTableRecordId
                       Dim frames = Function(layoutName As String) Entities(Of BlockReference)(tr, space(layoutName))
                       ' Three photos over two frames per layout fill Layout1_01 and Layout1_02,
                       ' so no third copy may exist.
                       Assert.Null(TORTERIOAcLayout.getLayout(tr, Db(), "Layout1_03", OpenMode.ForRead))
                       Dim filled As List(Of Dictionary(Of String, String)) = frames("Layout1_01").Concat(frames("Layout1_02")).Select(Function(r) Attributes(tr, r)).ToList()
                       ' Four frames in the two copies for three photos: one frame keeps its
                       ' default "-".
                       Assert.Equal({"-", "north.JPG", "plain.JPG", "southwest.JPG"}, filled.Select(Function(a) a("FileNameShort")).OrderBy(Function(n) n))
                       ' Each of the three photos has the make TestCam.
                       Assert.Equal(3, filled.Where(Function(a) a("make") = "TestCam").Count())
                       ' The template layout itself stays unfilled.
                       Assert.True(frames("Layout1").All(Function(r) Attributes(tr, r)("FileNameShort") = "-"))
                       ' each filled frame has its photo in its own layout, at the frame, as wide as the Frame block (8)
                       For Each copy As String In {"Layout1_01", "Layout1_02"}
                           Dim photos As List(Of RasterImage) = Entities(Of RasterImage)(tr, space(copy))
                           ' Compared in order: the image origins must equal the positions of the
                           ' filled frames, in the order the layout enumerates them.
                           Assert.Equal(frames(copy).Where(Function(r) Attributes(tr, r)("FileNameShort") <> "-").Select(Function(r) r.Position), photos.Select(Function(p) p.Orientation.Origin))
                           ' Xaxis.X of 8 is the x span of the Frame block's line from (0,0) to
                           ' (8,6).
                           Assert.All(photos, Sub(p) Assert.Equal(8, p.Orientation.Xaxis.X, 6))
                       Next
                       Assert.Empty(Entities(Of RasterImage)(tr, space("Layout1")))
                       ' Images go into the copied layouts only, neither into the template nor
                       ' into the Frame block definition.
                       Assert.Empty(Entities(Of RasterImage)(tr, CType(tr.GetObject(Db().BlockTableId, OpenMode.ForRead), BlockTable)("Frame")))
                   End Using
               End Sub)
    End Sub
End Class
