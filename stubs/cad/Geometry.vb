' Stand-in for the CAD host's geometry types (a plain replacement, not the host's library).
#If ACAD Then
Namespace Autodesk.AutoCAD.Geometry
#Else
Namespace Teigha.Geometry
#End If

    Public Structure Point3d
        Public ReadOnly X As Double, Y As Double, Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property
        Public Function DistanceTo(p As Point3d) As Double
            Return Math.Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2 + (p.Z - Z) ^ 2)
        End Function
        Public Function TransformBy(m As Matrix3d) As Point3d
            Return m.Apply(Me)
        End Function
        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1},{2})", X, Y, Z)
        End Function
    End Structure

    Public Structure Vector3d
        Public ReadOnly X As Double, Y As Double, Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Shared ReadOnly Property ZAxis As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property
    End Structure

    Public Structure Vector2d
        Public ReadOnly X As Double, Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
    End Structure

    ''' <summary>An origin and two axis vectors (an image's lower left corner, its width and height vectors).</summary>
    Public Structure CoordinateSystem3d
        Public ReadOnly Property Origin As Point3d
        Public ReadOnly Property Xaxis As Vector3d
        Public ReadOnly Property Yaxis As Vector3d
        Public Sub New(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            Me.Origin = origin : Me.Xaxis = xAxis : Me.Yaxis = yAxis
        End Sub
    End Structure

    Public Structure Scale3d
        Public ReadOnly X As Double, Y As Double, Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Sub New(f As Double)
            Me.New(f, f, f)
        End Sub
    End Structure

    Public Structure Extents3d
        Private Lo As Point3d, Hi As Point3d
        Public Sub New(minPoint As Point3d, maxPoint As Point3d)
            Lo = minPoint : Hi = maxPoint
        End Sub
        Public ReadOnly Property MinPoint As Point3d
            Get
                Return Lo
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Point3d
            Get
                Return Hi
            End Get
        End Property
        Public Sub AddPoint(p As Point3d)
            Lo = New Point3d(Math.Min(Lo.X, p.X), Math.Min(Lo.Y, p.Y), Math.Min(Lo.Z, p.Z))
            Hi = New Point3d(Math.Max(Hi.X, p.X), Math.Max(Hi.Y, p.Y), Math.Max(Hi.Z, p.Z))
        End Sub
        Public Sub AddExtents(e As Extents3d)
            AddPoint(e.Lo) : AddPoint(e.Hi)
        End Sub
        ''' <summary>The box around this box's eight corners carried through a transform.</summary>
        Friend Function TransformedBy(m As Matrix3d) As Extents3d
            Dim r As New Extents3d(m.Apply(Lo), m.Apply(Lo))
            For Each x In {Lo.X, Hi.X}
                For Each y In {Lo.Y, Hi.Y}
                    For Each z In {Lo.Z, Hi.Z}
                        r.AddPoint(m.Apply(New Point3d(x, y, z)))
                    Next
                Next
            Next
            Return r
        End Function
    End Structure

    ''' <summary>A 4x4 transform; only moves, rotations about Z and scales are ever built.</summary>
    Public Structure Matrix3d
        Private M As Double(,)
        Private ReadOnly Property Cells As Double(,)
            Get
                If M Is Nothing Then M = New Double(3, 3) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}}
                Return M
            End Get
        End Property
        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d()
            End Get
        End Property
        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Dim r As New Matrix3d()
            r.Cells(0, 3) = v.X : r.Cells(1, 3) = v.Y : r.Cells(2, 3) = v.Z
            Return r
        End Function
        Public Shared Function Scaling(scaleAll As Double, center As Point3d) As Matrix3d
            Return Scaling(New Scale3d(scaleAll), center)
        End Function
        Friend Shared Function Scaling(s As Scale3d, center As Point3d) As Matrix3d
            Dim r As New Matrix3d()
            r.Cells(0, 0) = s.X : r.Cells(1, 1) = s.Y : r.Cells(2, 2) = s.Z
            r.Cells(0, 3) = center.X * (1 - s.X) : r.Cells(1, 3) = center.Y * (1 - s.Y) : r.Cells(2, 3) = center.Z * (1 - s.Z)
            Return r
        End Function
        ''' <summary>A rotation about the line through center parallel to Z (the only axis ever used).</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim r As New Matrix3d()
            Dim c = Math.Cos(angle), s = Math.Sin(angle)
            r.Cells(0, 0) = c : r.Cells(0, 1) = -s : r.Cells(1, 0) = s : r.Cells(1, 1) = c
            r.Cells(0, 3) = center.X - c * center.X + s * center.Y : r.Cells(1, 3) = center.Y - s * center.X - c * center.Y
            Return r
        End Function
        Public Function PostMultiplyBy(rightSide As Matrix3d) As Matrix3d
            Dim r As New Matrix3d()
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    Dim s As Double = 0
                    For k As Integer = 0 To 3
                        s += Cells(i, k) * rightSide.Cells(k, j)
                    Next
                    r.Cells(i, j) = s
                Next
            Next
            Return r
        End Function
        Friend Function Apply(p As Point3d) As Point3d
            Dim c = Cells
            Return New Point3d(c(0, 0) * p.X + c(0, 1) * p.Y + c(0, 2) * p.Z + c(0, 3),
                               c(1, 0) * p.X + c(1, 1) * p.Y + c(1, 2) * p.Z + c(1, 3),
                               c(2, 0) * p.X + c(2, 1) * p.Y + c(2, 2) * p.Z + c(2, 3))
        End Function
        Friend Function Apply(v As Vector3d) As Vector3d
            Dim c = Cells
            Return New Vector3d(c(0, 0) * v.X + c(0, 1) * v.Y + c(0, 2) * v.Z, c(1, 0) * v.X + c(1, 1) * v.Y + c(1, 2) * v.Z,
                                c(2, 0) * v.X + c(2, 1) * v.Y + c(2, 2) * v.Z)
        End Function
        ''' <summary>The length that a unit length along X becomes.</summary>
        Friend ReadOnly Property ScaleX As Double
            Get
                Return Math.Sqrt(Cells(0, 0) ^ 2 + Cells(1, 0) ^ 2 + Cells(2, 0) ^ 2)
            End Get
        End Property
        ''' <summary>The angle about Z that the X axis turns through.</summary>
        Friend ReadOnly Property RotationZ As Double
            Get
                Return Math.Atan2(Cells(1, 0), Cells(0, 0))
            End Get
        End Property
    End Structure

End Namespace
