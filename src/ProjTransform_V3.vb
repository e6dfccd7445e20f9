Imports ProjNet.CoordinateSystems
Imports ProjNet.CoordinateSystems.Transformations

Namespace Global.TORTERIO_ProjTransform_V3

    ''' <summary>
    ''' The add-in's own projection systems: Transverse Mercator zones on ETRS89 and on DHDN,
    ''' grouped in categories. ProjNET computes the transformation from WGS84 latitude/longitude.
    ''' </summary>
    Public NotInheritable Class ProjTransform
        ''' <summary>
        ''' The window shows each category with this prefix in front, so transformPtFromLL strips it
        ''' before the lookup. The keys that getProjSysCategories returns do not carry it.
        ''' </summary>
        Public Shared ReadOnly Property ModuleNamePrefix As String = "V3: "

        ''' <summary>
        ''' Each projected WKT built by addTransverseMercator takes this geographic system, or Dhdn,
        ''' as its second element.
        ''' </summary>
        Private Const Etrs89 As String = "GEOGCS[""ETRS89"",DATUM[""European_Terrestrial_Reference_System_1989"",SPHEROID[""GRS 1980"",6378137,298.257222101],TOWGS84[0,0,0,0,0,0,0]],PRIMEM[""Greenwich"",0],UNIT[""degree"",0.0174532925199433]]"
        Private Const Dhdn As String = "GEOGCS[""DHDN"",DATUM[""Deutsches_Hauptdreiecksnetz"",SPHEROID[""Bessel 1841"",6377397.155,299.1528128],TOWGS84[598.1,73.7,418.2,0.202,0.045,-2.455,6.7]],PRIMEM[""Greenwich"",0],UNIT[""degree"",0.0174532925199433]]"

        ' category -> system name -> WKT of the projected coordinate system
        Private Shared ReadOnly pCatalog As New Dictionary(Of String, Dictionary(Of String, String))

        ''' <summary>
        ''' Runs once, before any shared member is used, and fills two categories with two systems
        ''' each. A name added twice to one category would throw from Dictionary.Add, and the type
        ''' would then fail with a TypeInitializationException on every use.
        ''' </summary>
        Shared Sub New()
            addTransverseMercator("UTM (ETRS89)", "ETRS89 / UTM zone 32N", Etrs89, 9, 0.9996, 500000)
            addTransverseMercator("UTM (ETRS89)", "ETRS89 / UTM zone 33N", Etrs89, 15, 0.9996, 500000)
            addTransverseMercator("Gauss-Krueger (DHDN)", "DHDN / Gauss-Krueger zone 3", Dhdn, 9, 1, 3500000)
            addTransverseMercator("Gauss-Krueger (DHDN)", "DHDN / Gauss-Krueger zone 4", Dhdn, 12, 1, 4500000)
        End Sub

        Private Shared Sub addTransverseMercator(ByVal Category As String, ByVal Name As String, ByVal GeogCS As String,
                                                 ByVal CentralMeridian As Integer, ByVal ScaleFactor As Double, ByVal FalseEasting As Integer)
            ' Creates the inner dictionary when a category is first named, so later systems of the
            ' same category join it.
            If Not pCatalog.ContainsKey(Category) Then pCatalog.Add(Category, New Dictionary(Of String, String))
            ' InvariantCulture writes ScaleFactor with a dot on any machine, as WKT needs. For
            ' example, zone 32N gives
            ' PARAMETER["central_meridian",9],PARAMETER["scale_factor",0.9996],PARAMETER["false_easting",500000].
            pCatalog(Category).Add(Name, String.Format(Globalization.CultureInfo.InvariantCulture,
                "PROJCS[""{0}"",{1},PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",0],PARAMETER[""central_meridian"",{2}]," &
                "PARAMETER[""scale_factor"",{3}],PARAMETER[""false_easting"",{4}],PARAMETER[""false_northing"",0],UNIT[""metre"",1]]",
                Name, GeogCS, CentralMeridian, ScaleFactor, FalseEasting))
        End Sub

        Public Shared Function getProjSysCategories() As String()
            Return pCatalog.Keys.ToArray()
        End Function

        Public Shared Function getProjSysNames(ByVal Category As String) As String()
            Dim Names As Dictionary(Of String, String) = Nothing
            ' An unknown category gives an empty array, not Nothing or an exception. Unlike
            ' transformPtFromLL, this lookup does not strip the module prefix.
            Return If(pCatalog.TryGetValue(Category, Names), Names.Keys.ToArray(), New String() {})
        End Function

        ''' <summary>
        ''' WGS84 latitude/longitude to {east, north, height} in the named system; the category
        ''' comes as the window shows it, with the module prefix. The height is not known (NaN).
        ''' False for a system that is not in the catalog.
        ''' </summary>
        Public Shared Function transformPtFromLL(ByVal Latitude As Double, ByVal Longitude As Double, ByVal Category As String, ByVal Name As String,
                                                 ByRef Coords() As Double) As Boolean
            ' For example, "V3: UTM (ETRS89)" becomes "UTM (ETRS89)". A category without the
            ' prefix is used as it stands.
            If Category.StartsWith(ModuleNamePrefix) Then Category = Category.Substring(ModuleNamePrefix.Length)
            Dim Names As Dictionary(Of String, String) = Nothing
            Dim Wkt As String = Nothing
            ' OrElse short-circuits, so Names is read only after the category has been found.
            If Not pCatalog.TryGetValue(Category, Names) OrElse Not Names.TryGetValue(Name, Wkt) Then Return False

            ' The WKT is parsed and the transformation is built again on every call; nothing is
            ' cached between points.
            Dim Target As CoordinateSystem = New CoordinateSystemFactory().CreateFromWkt(Wkt)
            Dim Transform As ICoordinateTransformation = New CoordinateTransformationFactory().CreateFromCoordinateSystems(GeographicCoordinateSystem.WGS84, Target)
            ' ProjNET takes a point as x then y, so longitude goes first and the result comes back
            ' as {easting, northing}.
            Dim EastNorth As Double() = Transform.MathTransform.Transform(New Double() {Longitude, Latitude})
            Coords = {EastNorth(0), EastNorth(1), Double.NaN}
            Return True
        End Function
    End Class

End Namespace
