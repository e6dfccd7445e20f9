Imports System.ComponentModel

''' <summary>
''' Covers opening the window, restoring saved state, validating options, the options toggle and the
''' splitter proportion.
''' </summary>
Public Class WindowTests
    <Fact>
    Public Sub CommandShowsOneWindowAndANewOneAfterClosing()
        Ui.Run(Sub()
                   Dim first As F_Main = Ui.OpenWindow()
                   Assert.True(first.Visible)
                   ' Running the command while the window is open returns the same form; a second
                   ' F_Main would make SingleOrDefault in OpenWindow throw.
                   Assert.Same(first, Ui.OpenWindow())
                   first.Close()
                   ' After Close, the command builds a new form.
                   Dim second As F_Main = Ui.OpenWindow()
                   Assert.NotSame(first, second)
                   Assert.True(second.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub WindowOpensWithTheSavedState()
        Ui.Run(Sub()
                   ' Ui.Run has already wiped the settings, so only these values are in effect
                   ' when the window loads them.
                   Dim saved As My.MySettings = My.MySettings.Default
                   saved.BaseDirectoryNamePrevious = Path.Combine(Ui.Photos, "tree")
                   saved.LayoutCreate = True
                   saved.ProjSys_NameFilter = "KRUEGER"
                   saved.AppOptionsVisible = False
                   saved.ProjSys_LastCategory = "V3: Gauss-Krueger (DHDN)"
                   saved.ProjSys_LastProjSysName = "DHDN / Gauss-Krueger zone 4"
                   ' Saving before the window opens is what lets its load step read these values.
                   saved.Save()
                   Dim window As F_Main = Ui.OpenWindow()
                   Assert.Equal(saved.BaseDirectoryNamePrevious, window.TXT_DirectoryName.Text)
                   ' The saved folder is loaded on opening, so the tree is filled without any
                   ' typing.
                   Assert.Equal("tree", window.TREE_Files.Nodes(0).Text)
                   Assert.True(window.CHK_CreateLayouts.Checked)
                   Assert.Equal("KRUEGER", window.TXT_Filter.Text)
                   Assert.False(window.PAN_AppOptions.Visible)
                   Assert.Equal("V3: Gauss-Krueger (DHDN)", window.COMB_ProjSysCategories.Text)
                   Assert.Equal("DHDN / Gauss-Krueger zone 4", window.COMB_ProjSysName.Text)
                   ' The grid edits the shared options instance itself, the same object the next
                   ' test changes from code.
                   Assert.Same(ImgProgProperties.ProgOptionsShared, window.PG_ProgProperties.SelectedObject)
               End Sub)
    End Sub

    <Fact>
    Public Sub OptionsAreSavedAndBadValuesRefused()
        Ui.Run(Sub()
                   Dim options As ImgProgProperties = ImgProgProperties.ProgOptionsShared
                   ' Surrounding spaces are trimmed on assignment, as the later assert of "Camera"
                   ' shows.
                   options.BlockName_A = "  Camera "
                   options.ImageSize_B = 2.5
                   options.LayoutNameToCopy = "Print"
                   ' Each refused assignment shows one message box, in order, and keeps the
                   ' previous value.
                   Dim boxes As List(Of String) = Ui.Answering(Sub()
                                                                   options.BlockName_A = " "
                                                                   options.LayerName_B = ""
                                                                   options.ImageSize_B = 0
                                                               End Sub)
                   Assert.Equal({"Blockname not valid!", "Layername not valid!", "Image-Size (X) has to be > 0.0)"}, boxes)
                   ' Reloading drops unsaved changes, so the asserts below show that the accepted
                   ' values were written out and the refused ones never were.
                   My.MySettings.Default.Reload()
                   Assert.Equal("Camera", options.BlockName_A)
                   Assert.Equal("RalraTia_Position", options.LayerName_B)
                   Assert.Equal(2.5, options.ImageSize_B)
                   Assert.Equal("Print", options.LayoutNameToCopy)
                   ' Only browsable properties appear in the grid, so BlockMoveLocal_X_A stays
                   ' hidden while ImageSize_A is shown.
                   Dim shown As PropertyDescriptorCollection = TypeDescriptor.GetProperties(options, {BrowsableAttribute.Yes})
                   Assert.Null(shown("BlockMoveLocal_X_A"))
                   Assert.NotNull(shown("ImageSize_A"))
               End Sub)
    End Sub

    <Fact>
    Public Sub OptionsButtonHidesAndShowsTheOptions()
        Ui.Run(Sub()
                   Dim window As F_Main = Ui.OpenWindow()
                   ' Each click toggles the panel, flips the button text between "<<" and ">>" and
                   ' saves the new visibility.
                   window.CMD_HideOptions.PerformClick()
                   Assert.False(window.PAN_AppOptions.Visible)
                   Assert.Equal("<<", window.CMD_HideOptions.Text)
                   Assert.False(My.MySettings.Default.AppOptionsVisible)
                   window.CMD_HideOptions.PerformClick()
                   Assert.True(window.PAN_AppOptions.Visible)
                   Assert.Equal(">>", window.CMD_HideOptions.Text)
                   Assert.True(My.MySettings.Default.AppOptionsVisible)
               End Sub)
    End Sub

    <Fact>
    Public Sub DetailsPanelKeepsItsShareOfTheWidth()
        Ui.Run(Sub()
                   Dim window As F_Main = Ui.OpenWindow()
                   ' The details panel's width as a share of Panel5's width, which resizing must
                   ' keep.
                   Dim share As Double = window.PAN_FileDetails.Width / window.Panel5.Width
                   window.Width += 300
                   ' The share is compared to two decimal places, since widths are whole pixels.
                   Assert.Equal(share, window.PAN_FileDetails.Width / window.Panel5.Width, 2)
                   ' Moving the splitter sets a new share, and that share is kept when the window
                   ' shrinks.
                   window.SPLIT_FileDetails.SplitPosition = 200
                   share = window.PAN_FileDetails.Width / window.Panel5.Width
                   window.Width -= 200
                   Assert.Equal(share, window.PAN_FileDetails.Width / window.Panel5.Width, 2)
               End Sub)
    End Sub
End Class
