''' <summary>
''' Drives the main window on the shared window thread through Ui.Run, using the photos/tree fixture
''' folder. Typing a path into the folder box rebuilds the file tree and saves the path, checking a
''' folder node cascades to everything below it, and selecting a photo fills the preview and the
''' EXIF property grid. The last two tests call GpsImageLib directly, with no window, to check how
''' EXIF values are decoded and how date and angle text is parsed.
''' </summary>
Public Class PhotoTests
    ''' <summary>
    ''' Fixture layout, as the expected strings show: A/deep/plain.JPG, A/north.JPG and
    ''' B/southwest.JPG.
    ''' </summary>
    Private Shared ReadOnly Tree As String = Path.Combine(Ui.Photos, "tree")

    ''' <summary>The tree as text: each node with its children in brackets, sorted by name.</summary>
    Private Shared Function Describe(nodes As TreeNodeCollection) As String
        ' Siblings are sorted by Text so the string does not depend on the order in which the tree
        ' adds nodes, and a leaf gets no brackets; e.g. A holding deep (with plain.JPG) and
        ' north.JPG gives "A[deep[plain.JPG] north.JPG]".
        Return String.Join(" ", nodes.Cast(Of TreeNode).OrderBy(Function(n) n.Text).Select(Function(n) n.Text & If(n.Nodes.Count > 0, "[" & Describe(n.Nodes) & "]", "")))
    End Function

    <Fact>
    Public Sub TypedFolderGivesTheTreeOfFoldersAndPhotosAndIsSaved()
        Ui.Run(Sub()
                   Dim window As F_Main = Ui.OpenWindow()
                   ' Setting the text alone, with no button, is enough to load the tree, and the
                   ' root node is named after the folder's last segment.
                   window.TXT_DirectoryName.Text = Path.Combine(Tree, "A")
                   Assert.Equal("A[deep[plain.JPG] north.JPG]", Describe(window.TREE_Files.Nodes))
                   ' Typing the parent folder replaces the old tree, so there is still just one
                   ' root.
                   window.TXT_DirectoryName.Text = Tree
                   Assert.Equal("tree[A[deep[plain.JPG] north.JPG] B[southwest.JPG]]", Describe(window.TREE_Files.Nodes))
                   Dim plain As ImgTreeNode = Ui.Node(window, "tree", "A", "deep", "plain.JPG")
                   Assert.True(plain.pIsImageNode)
                   Assert.Equal(Path.Combine(Tree, "A", "deep", "plain.JPG"), plain.pImgFullFileName)
                   Assert.Equal(Path.Combine(Tree, "A", "deep"), Ui.Node(window, "tree", "A", "deep").pDirFullName)
                   Assert.Equal(Tree, My.MySettings.Default.BaseDirectoryNamePrevious)
               End Sub)
    End Sub

    <Fact>
    Public Sub EmptyOrMissingFolderLeavesTheTreeEmptyAndSavesNothing()
        Ui.Run(Sub()
                   Dim window As F_Main = Ui.OpenWindow()
                   ' A valid folder is loaded first so the final assert can show that the blank
                   ' and missing paths did not overwrite the saved one.
                   window.TXT_DirectoryName.Text = Tree
                   ' Text that is only whitespace counts as empty and clears the tree.
                   window.TXT_DirectoryName.Text = " "
                   Assert.Equal(0, window.TREE_Files.Nodes.Count)
                   window.TXT_DirectoryName.Text = Path.Combine(Tree, "missing")
                   Assert.Equal(0, window.TREE_Files.Nodes.Count)
                   Assert.Equal(Tree, My.MySettings.Default.BaseDirectoryNamePrevious)
               End Sub)
    End Sub

    <Fact>
    Public Sub CheckingAFolderChecksAllBelowIt()
        Ui.Run(Sub()
                   Dim window As F_Main = Ui.OpenWindow()
                   window.TXT_DirectoryName.Text = Tree
                   Dim folderA As ImgTreeNode = Ui.Node(window, "tree", "A")
                   ' Setting Checked from code is enough to cascade, and it reaches every depth,
                   ' down to deep/plain.JPG.
                   folderA.Checked = True
                   Assert.True(Ui.Node(window, "tree", "A", "deep", "plain.JPG").Checked)
                   Assert.True(Ui.Node(window, "tree", "A", "north.JPG").Checked)
                   ' The sibling folder B is left alone.
                   Assert.False(Ui.Node(window, "tree", "B", "southwest.JPG").Checked)
                   ' Unchecking cascades the same way.
                   folderA.Checked = False
                   Assert.False(Ui.Node(window, "tree", "A", "deep", "plain.JPG").Checked)
               End Sub)
    End Sub

    <Fact>
    Public Sub SelectingAPhotoShowsItAndItsExifDetails()
        Ui.Run(Sub()
                   Dim window As F_Main = Ui.OpenWindow()
                   window.TXT_DirectoryName.Text = Tree
                   ' Searching all children finds the box at any nesting depth, and Single fails
                   ' the test if the name is missing or appears twice.
                   Dim preview As PictureBox = CType(window.Controls.Find("PICBOX_ImagePreview", True).Single(), PictureBox)
                   window.TREE_Files.SelectedNode = Ui.Node(window, "tree", "A", "north.JPG")
                   Assert.NotNull(preview.Image)
                   Dim details As GpsImageLib.GpsImageExifInfo = CType(window.PG_ImageDetails.SelectedObject, GpsImageLib.GpsImageExifInfo)
                   ' The precision of 4 compares the values rounded to four decimal places.
                   Assert.Equal(48.137154, details.GPSLatitudeDec, 4)
                   Assert.Equal(11.576124, details.GPSLongitudeDec, 4)
                   Assert.Equal("North latitude", details.GPSLatitudeRef)
                   Assert.Equal("30", details.GPSImgDirection)
                   Assert.Equal("True direction", details.GPSImgDirectionRef)
                   Assert.Equal("2024-05-17", details.DateTime_DATE)
                   Assert.Equal("TestCam", details.Make)
                   Assert.Equal("north.JPG", details.FileNameShort)
                   ' Selecting a folder node clears the preview.
                   window.TREE_Files.SelectedNode = Ui.Node(window, "tree", "A")
                   Assert.Null(preview.Image)
               End Sub)
    End Sub

    <Fact>
    Public Sub ExifValuesAreDecodedToText()
        Dim southWest As GpsImageLib.GpsImageExifInfo = GpsImageLib.getExifInfo(Path.Combine(Tree, "B", "southwest.JPG"))
        Assert.Equal("South latitude", southWest.GPSLatitudeRef)
        Assert.Equal("West longitude", southWest.GPSLongitudeRef)
        Assert.Equal("Magnetic direction", southWest.GPSImgDirectionRef)
        ' A reference code with no known meaning decodes to "reserved".
        Assert.Equal("reserved", GpsImageLib.getExifInfo(Path.Combine(Ui.Photos, "bad", "reserved.JPG")).GPSImgDirectionRef)
        ' Latitude text is unsigned degrees, minutes and seconds, and the south reference supplies
        ' the sign: 33 + 30/60 gives -33.5.
        Assert.Equal("33° 30' 0""", southWest.GPSLatitude)
        Assert.Equal(-33.5, southWest.GPSLatitudeDec, 6)
        Assert.Equal(-70.25, southWest.GPSLongitudeDec, 6)
        Assert.Equal("F/2.8", southWest.FNumber)
        Assert.Equal("1/250 sec", southWest.ExposureTime)
        Assert.Equal("2024:05:17 10:30:00", southWest.DateTime)
    End Sub

    <Fact>
    Public Sub DatesAndAnglesAreParsedFromText()
        ' The seconds use a comma as decimal separator and the sign sits in the text: 43 + 20/60 +
        ' 12.89/3600 = 43.336914, negated, and 8 + 30/60 = 8.5.
        Dim info As New GpsImageLib.GpsImageExifInfo With {.DateTime = "2013:01:01 12:15:00", .GPSLatitude = "-43° 20' 12,89""", .GPSLongitude = "8° 30' 0"""}
        Assert.Equal("2013-01-01", info.DateTime_DATE)
        Assert.Equal(-43.336914, info.GPSLatitudeDec, 6)
        Assert.Equal(8.5, info.GPSLongitudeDec, 6)
        ' An unset date gives an empty string and an unset latitude gives 0.
        Assert.Equal("", New GpsImageLib.GpsImageExifInfo().DateTime_DATE)
        Assert.Equal(0.0, New GpsImageLib.GpsImageExifInfo().GPSLatitudeDec)
    End Sub
End Class
