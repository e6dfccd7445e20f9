''' <summary>
''' Checks the projection pickers of the main window. The category list holds systems with both the
''' V3 and the M3D prefix, the name list follows the chosen category and the filter text, and each
''' choice is saved to settings. The chosen system is then used to give the selected photo's local
''' east and north.
''' </summary>
Public Class ProjectionTests
    Private Shared Function Names(window As F_Main) As String()
        ' The items are turned into strings so whole lists can be compared with Assert.Equal.
        Return window.COMB_ProjSysName.Items.Cast(Of String).ToArray()
    End Function

    <Fact>
    Public Sub BothModulesSystemsAreOfferedAndFiltered()
        Ui.Run(Sub()
                   Dim window As F_Main = Ui.OpenWindow()
                   Assert.Equal({"V3: UTM (ETRS89)", "V3: Gauss-Krueger (DHDN)", "M3D:UTM, WGS84 Datum"}, window.COMB_ProjSysCategories.Items.Cast(Of String))
                   ' The first category is selected on opening, and an empty filter shows all of
                   ' its systems.
                   Assert.Equal({"ETRS89 / UTM zone 32N", "ETRS89 / UTM zone 33N"}, Names(window))
                   window.COMB_ProjSysCategories.SelectedItem = "M3D:UTM, WGS84 Datum"
                   Assert.Equal({"UTM84-31N", "UTM84-32N", "UTM84-33N"}, Names(window))
                   Assert.Equal("M3D:UTM, WGS84 Datum", My.MySettings.Default.ProjSys_LastCategory)
                   ' Matching ignores case, so "32n" finds "UTM84-32N", and the sole match becomes
                   ' the saved last system.
                   window.TXT_Filter.Text = "32n"
                   Assert.Equal({"UTM84-32N"}, Names(window))
                   Assert.Equal("32n", My.MySettings.Default.ProjSys_NameFilter)
                   Assert.Equal("UTM84-32N", My.MySettings.Default.ProjSys_LastProjSysName)
                   window.TXT_Filter.Text = "zone"
                   ' When nothing matches, a placeholder item is listed instead of an empty list.
                   Assert.Equal({"no ProjectionSystems available"}, Names(window))
                   ' A lone bracket, which is malformed as a pattern, must also end in the
                   ' placeholder rather than an exception.
                   window.TXT_Filter.Text = "["
                   Assert.Equal({"no ProjectionSystems available"}, Names(window))
               End Sub)
    End Sub

    <Fact>
    Public Sub ChosenSystemGivesThePhotosLocalPoint()
        Ui.Run(Sub()
                   Dim window As F_Main = Ui.OpenWindow()
                   window.TXT_DirectoryName.Text = Path.Combine(Ui.Photos, "tree")
                   window.TREE_Files.SelectedNode = Ui.Node(window, "tree", "A", "north.JPG")
                   ' The same details object is read after each change of system, so its local
                   ' coordinates are expected to update in place.
                   Dim details As GpsImageLib.GpsImageExifInfo = CType(window.PG_ImageDetails.SelectedObject, GpsImageLib.GpsImageExifInfo)
                   window.COMB_ProjSysCategories.SelectedItem = "M3D:UTM, WGS84 Datum"
                   window.COMB_ProjSysName.SelectedItem = "UTM84-32N"
                   ' 48.137154 N, 11.576124 E in UTM zone 32N: 691650.37 E, 5334754.25 N (PROJ's cs2cs)
                   Assert.InRange(details.GPSLocalEast, 691649.5, 691651.5)
                   Assert.InRange(details.GPSLocalNorth, 5334753.5, 5334755.5)
                   ' The category is switched before the name, because the name list only holds
                   ' systems of the chosen category.
                   window.COMB_ProjSysCategories.SelectedItem = "V3: Gauss-Krueger (DHDN)"
                   window.COMB_ProjSysName.SelectedItem = "DHDN / Gauss-Krueger zone 4"
                   ' the same point in DHDN Gauss-Krueger zone 4: 4468559.78 E, 5333322.66 N (cs2cs)
                   Assert.InRange(details.GPSLocalEast, 4468558.5, 4468561.0)
                   Assert.InRange(details.GPSLocalNorth, 5333321.5, 5333324.0)
                   ' A filter that leaves no system resets the local coordinates to 0.
                   window.TXT_Filter.Text = "no such system"
                   Assert.Equal(0.0, details.GPSLocalEast)
               End Sub)
    End Sub
End Class
