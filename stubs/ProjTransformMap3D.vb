' Stand-in for the coordinate systems of AutoCAD Map 3D (a host program), as the add-in's module
' TORTERIO_ProjTransform_Map3D hands them on: a small catalog of its own (UTM zones on WGS84),
' whose transformations the ProjNET package computes.
Imports ProjNet.CoordinateSystems
Imports ProjNet.CoordinateSystems.Transformations

Namespace TORTERIO_ProjTransform_Map3D
    Public NotInheritable Class ProjTransform
        Public Shared ReadOnly Property ModuleNamePrefix As String = "M3D:"

        ' category -> coordinate system code -> UTM zone (northern hemisphere)
        Private Shared ReadOnly pCatalog As New Dictionary(Of String, Dictionary(Of String, Integer)) From {
            {"UTM, WGS84 Datum", New Dictionary(Of String, Integer) From {{"UTM84-31N", 31}, {"UTM84-32N", 32}, {"UTM84-33N", 33}}}}

        Public Shared Function getProjSysCategories() As String()
            Return pCatalog.Keys.ToArray()
        End Function

        Public Shared Function getProjSysNames(category As String) As String()
            Dim names As Dictionary(Of String, Integer) = Nothing
            Return If(pCatalog.TryGetValue(category, names), names.Keys.ToArray(), New String() {})
        End Function

        ''' <summary>WGS84 latitude/longitude to {east, north, height}; False for an unknown system.</summary>
        Public Shared Function transformPtFromLL(latitude As Double, longitude As Double, category As String, name As String, ByRef coords() As Double) As Boolean
            If category.StartsWith(ModuleNamePrefix) Then category = category.Substring(ModuleNamePrefix.Length)
            Dim names As Dictionary(Of String, Integer) = Nothing
            Dim zone As Integer
            If Not pCatalog.TryGetValue(category, names) OrElse Not names.TryGetValue(name, zone) Then Return False
            Dim transform As ICoordinateTransformation = New CoordinateTransformationFactory().CreateFromCoordinateSystems(GeographicCoordinateSystem.WGS84, ProjectedCoordinateSystem.WGS84_UTM(zone, True))
            Dim eastNorth As Double() = transform.MathTransform.Transform(New Double() {longitude, latitude})
            coords = {eastNorth(0), eastNorth(1), 0.0}
            Return True
        End Function
    End Class
End Namespace
