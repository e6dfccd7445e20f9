' Stand-in for AutoCAD's managed API, part Autodesk.AutoCAD.Geometry: the points, vectors and
' transforms that the add-in and the stand-in drawing use. Not Autodesk's code.
Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub

        Public Sub New(xyz() As Double)
            Me.New(xyz(0), xyz(1), xyz(2))
        End Sub

        Public Shared ReadOnly Property Origin As New Point3d(0, 0, 0)

        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z)
        End Operator

        Public Function TransformBy(m As Matrix3d) As Point3d
            Return m.Position + New Vector3d(X * m.Scale.X, Y * m.Scale.Y, Z * m.Scale.Z).RotateBy(m.Rotation, Vector3d.ZAxis)
        End Function

        Public Overrides Function ToString() As String
            Return $"({X},{Y},{Z})"
        End Function
    End Structure

    Public Structure Vector3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub

        Public Shared ReadOnly Property ZAxis As New Vector3d(0, 0, 1)

        ''' <summary>Turns the vector by angle (radians, counter-clockwise) about the axis.</summary>
        Public Function RotateBy(angle As Double, axis As Vector3d) As Vector3d
            Dim len As Double = Math.Sqrt(axis.X * axis.X + axis.Y * axis.Y + axis.Z * axis.Z)
            Dim kx As Double = axis.X / len, ky As Double = axis.Y / len, kz As Double = axis.Z / len
            Dim c As Double = Math.Cos(angle), s As Double = Math.Sin(angle)
            Dim dot As Double = (kx * X + ky * Y + kz * Z) * (1 - c)
            Return New Vector3d(X * c + (ky * Z - kz * Y) * s + kx * dot,
                                Y * c + (kz * X - kx * Z) * s + ky * dot,
                                Z * c + (kx * Y - ky * X) * s + kz * dot)
        End Function
    End Structure

    Public Structure Vector2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
    End Structure

    Public Structure Scale3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
    End Structure

    ''' <summary>A block transform: scale, then rotation about Z, then move to Position.</summary>
    Public Structure Matrix3d
        ''' <summary>
        ''' Unlike AutoCAD's Matrix3d, which is a full 4x4 matrix able to hold any affine transform,
        ''' this stub keeps only a per-axis scale, one rotation about Z and a translation, so
        ''' TransformBy here can apply nothing else, such as a rotation about another axis or a
        ''' shear.
        ''' </summary>
        Friend ReadOnly Position As Point3d
        Friend ReadOnly Rotation As Double
        Friend ReadOnly Scale As Scale3d

        Friend Sub New(position As Point3d, rotation As Double, scale As Scale3d)
            Me.Position = position : Me.Rotation = rotation : Me.Scale = scale
        End Sub
    End Structure

    Public Structure CoordinateSystem3d
        Public ReadOnly Property Origin As Point3d
        Public ReadOnly Property Xaxis As Vector3d
        Public ReadOnly Property Yaxis As Vector3d

        Public Sub New(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            Me.Origin = origin : Me.Xaxis = xAxis : Me.Yaxis = yAxis
        End Sub
    End Structure

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Structure Extents3d
        Public ReadOnly Property MinPoint As Geometry.Point3d
        Public ReadOnly Property MaxPoint As Geometry.Point3d

        Public Sub New(min As Geometry.Point3d, max As Geometry.Point3d)
            MinPoint = min : MaxPoint = max
        End Sub

        Friend Shared Function Around(points As IEnumerable(Of Geometry.Point3d)) As Extents3d
            Return New Extents3d(New Geometry.Point3d(points.Min(Function(p) p.X), points.Min(Function(p) p.Y), points.Min(Function(p) p.Z)),
                                 New Geometry.Point3d(points.Max(Function(p) p.X), points.Max(Function(p) p.Y), points.Max(Function(p) p.Z)))
        End Function
    End Structure

End Namespace
