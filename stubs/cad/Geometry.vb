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
        Public MinPoint As Point3d, MaxPoint As Point3d
        Public Sub New(minPoint As Point3d, maxPoint As Point3d)
            Me.MinPoint = minPoint : Me.MaxPoint = maxPoint
        End Sub
        Public Sub AddExtents(e As Extents3d)
            Dim lo As New Point3d(Math.Min(MinPoint.X, e.MinPoint.X), Math.Min(MinPoint.Y, e.MinPoint.Y), Math.Min(MinPoint.Z, e.MinPoint.Z))
            MaxPoint = New Point3d(Math.Max(MaxPoint.X, e.MaxPoint.X), Math.Max(MaxPoint.Y, e.MaxPoint.Y), Math.Max(MaxPoint.Z, e.MaxPoint.Z))
            MinPoint = lo
        End Sub
    End Structure

    ''' <summary>A 4x4 transform; only moves, rotations about Z and uniform scales are ever built.</summary>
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
        Public Function PreMultiplyBy(leftSide As Matrix3d) As Matrix3d
            Return leftSide.PostMultiplyBy(Me)
        End Function
        Friend Function Apply(p As Point3d) As Point3d
            Dim c = Cells
            Return New Point3d(c(0, 0) * p.X + c(0, 1) * p.Y + c(0, 2) * p.Z + c(0, 3),
                               c(1, 0) * p.X + c(1, 1) * p.Y + c(1, 2) * p.Z + c(1, 3),
                               c(2, 0) * p.X + c(2, 1) * p.Y + c(2, 2) * p.Z + c(2, 3))
        End Function
        ''' <summary>The length that a unit length along X becomes.</summary>
        Friend ReadOnly Property ScaleX As Double
            Get
                Return Math.Sqrt(Cells(0, 0) ^ 2 + Cells(1, 0) ^ 2 + Cells(2, 0) ^ 2)
            End Get
        End Property
    End Structure

End Namespace
