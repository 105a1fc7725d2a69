' Stand-in for the CAD host's database (a plain replacement, not the host's library): the entities
' single-line text, block inserts with their attributes, and polylines.
#If ACAD Then
Imports Autodesk.AutoCAD.Geometry
Namespace Autodesk.AutoCAD.DatabaseServices
#Else
Imports Teigha.Geometry
Namespace Teigha.DatabaseServices
#End If

    ''' <summary>Single-line text; its extents are estimated from the height and the number of characters.</summary>
    Public Class DBText
        Inherits Entity
        Public Property Position As Point3d
        Public Property TextString As String = ""
        Public Property Height As Double = 0.2
        Public Property Rotation As Double
        Friend StyleName As String = "Standard"
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "TEXT"
            End Get
        End Property
        Public Property TextStyleId As ObjectId
            Get
                Return TextStyleOf(If(Db, HostDatabase()), StyleName)
            End Get
            Set(value As ObjectId)
                StyleName = DirectCast(value.GetObjectInternal(), TextStyleTableRecord).Name
            End Set
        End Property
        Friend Shared Function TextStyleOf(db As Database, name As String) As ObjectId
            Return If(db IsNot Nothing AndAlso db.TextStyleTable.Has(name), db.TextStyleTable(name), ObjectId.Null)
        End Function
        Friend Overrides Sub DatabaseDefaults(db As Database)
            StyleName = DirectCast(db.Textstyle.GetObjectInternal(), TextStyleTableRecord).Name
        End Sub
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Return BoxExtents(Position, Rotation, 0, 0, TextString.Length * MTextLayout.CharWidth * Height, Height)
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Position = transform.Apply(Position) : Height *= transform.ScaleX : Rotation += transform.RotationZ
        End Sub
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("position", Position) : r.Add("height", Height) : r.Add("rotation", Rotation)
            r.Add("textstyle", StyleName) : r.Add("text", TextString)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            Position = r.GetPoint("position") : Height = r.GetDouble("height", 0.2) : Rotation = r.GetDouble("rotation")
            StyleName = r.Get("textstyle", "Standard") : TextString = r.Get("text", "")
        End Sub
    End Class

    ''' <summary>An attribute in a block definition: its tag, prompt and default (or constant) value.</summary>
    Public Class AttributeDefinition
        Inherits DBText
        Public Property Tag As String = ""
        Public Property Prompt As String = ""
        Public Property Constant As Boolean
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "ATTDEF"
            End Get
        End Property
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("tag", Tag) : r.Add("prompt", Prompt)
            If Constant Then r.Add("constant", True)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            Tag = r.Get("tag", "") : Prompt = r.Get("prompt", "") : Constant = r.GetBool("constant")
        End Sub
    End Class

    ''' <summary>An attribute's value on an insert, owned by the BlockReference.</summary>
    Public Class AttributeReference
        Inherits DBText
        Public Property Tag As String = ""
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "ATTRIB"
            End Get
        End Property
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("tag", Tag)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            Tag = r.Get("tag", "")
        End Sub
    End Class

    ''' <summary>The attributes of an insert; For Each gives their ObjectIds.</summary>
    Public Class AttributeCollection
        Implements IEnumerable
        Private ReadOnly Insert As BlockReference
        Friend Sub New(insert As BlockReference)
            Me.Insert = insert
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Insert.Attributes.Where(Function(a) Not a.IsErased).Count()
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Insert.Attributes.Where(Function(a) Not a.IsErased).Select(Function(a) a.ObjectId).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>An insert of a block definition at a position, scale and rotation, with its attributes.</summary>
    Public Class BlockReference
        Inherits Entity
        Public Property Position As Point3d
        Public Property ScaleFactors As New Scale3d(1)
        Public Property Rotation As Double
        Friend ReadOnly Attributes As New List(Of AttributeReference)
        Private Block As BlockTableRecord, BlockName As String = ""
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.Position = position : Me.BlockTableRecord = blockTableRecord
        End Sub
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "INSERT"
            End Get
        End Property
        Private ReadOnly Property Definition As BlockTableRecord
            Get
                If Block Is Nothing AndAlso Db IsNot Nothing Then Block = TryCast(Db.BlockTable.Find(BlockName), BlockTableRecord)
                Return Block
            End Get
        End Property
        Public Property BlockTableRecord As ObjectId
            Get
                Return If(Definition Is Nothing, ObjectId.Null, Definition.ObjectId)
            End Get
            Set(value As ObjectId)
                Block = DirectCast(value.GetObjectInternal(), BlockTableRecord) : BlockName = Block.Name
            End Set
        End Property
        Public ReadOnly Property Name As String
            Get
                Return If(Definition Is Nothing, BlockName, Definition.Name)
            End Get
        End Property
        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return New AttributeCollection(Me)
            End Get
        End Property
        ''' <summary>Block coordinates to drawing coordinates: from the block's origin, scaled, turned, to the position.</summary>
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Dim o = If(Definition Is Nothing, Point3d.Origin, Definition.Origin)
                Return Matrix3d.Displacement(New Vector3d(Position.X, Position.Y, Position.Z)).PostMultiplyBy(
                    Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin)).PostMultiplyBy(
                    Matrix3d.Scaling(ScaleFactors, Point3d.Origin)).PostMultiplyBy(Matrix3d.Displacement(New Vector3d(-o.X, -o.Y, -o.Z)))
            End Get
        End Property
        ''' <summary>The block's entities (attribute definitions other than constant ones left out) carried
        ''' to the insert, and the insert's attributes; an empty block has none, as in the host.</summary>
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim parts As New List(Of Extents3d)
                If Definition IsNot Nothing Then
                    For Each e In Definition.Entities
                        If e.IsErased OrElse (TypeOf e Is AttributeDefinition AndAlso Not DirectCast(e, AttributeDefinition).Constant) Then Continue For
                        parts.Add(e.GeometricExtents.TransformedBy(BlockTransform))
                    Next
                End If
                For Each a In Attributes.Where(Function(x) Not x.IsErased)
                    parts.Add(a.GeometricExtents)
                Next
                If parts.Count = 0 Then Throw New InvalidOperationException("eInvalidExtents")
                Dim r = parts(0)
                For Each p In parts
                    r.AddExtents(p)
                Next
                Return r
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim f = transform.ScaleX
            Position = transform.Apply(Position) : Rotation += transform.RotationZ
            ScaleFactors = New Scale3d(ScaleFactors.X * f, ScaleFactors.Y * f, ScaleFactors.Z * f)
            For Each a In Attributes
                a.TransformBy(transform)
            Next
        End Sub
        Friend Overrides Sub AddChild(child As DBObject, key As String)
            MyBase.AddChild(child, key)
            Attributes.Add(DirectCast(child, AttributeReference))
        End Sub
        Friend Overrides Sub RemoveChild(child As DBObject)
            Attributes.Remove(DirectCast(child, AttributeReference))
        End Sub
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("block", Name) : r.Add("position", Position)
            r.Add("scale", New Point3d(ScaleFactors.X, ScaleFactors.Y, ScaleFactors.Z)) : r.Add("rotation", Rotation)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            BlockName = r.Get("block", "") : Block = Nothing
            Position = r.GetPoint("position") : Rotation = r.GetDouble("rotation")
            Dim s = If(r.Get("scale") Is Nothing, New Point3d(1, 1, 1), r.GetPoint("scale"))
            ScaleFactors = New Scale3d(s.X, s.Y, s.Z)
        End Sub
    End Class

    ''' <summary>A lightweight polyline: 2D vertices with bulges and widths, at elevation 0.</summary>
    Public Class Polyline
        Inherits Entity
        Private ReadOnly Vertices As New List(Of Double())  ' x, y, bulge, start width, end width
        Public Property Closed As Boolean
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LWPOLYLINE"
            End Get
        End Property
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return Vertices.Count
            End Get
        End Property
        Public Function GetPoint3dAt(value As Integer) As Point3d
            Return New Point3d(Vertices(value)(0), Vertices(value)(1), 0)
        End Function
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                If Vertices.Count = 0 Then Throw New InvalidOperationException("eInvalidExtents")
                Dim r As New Extents3d(GetPoint3dAt(0), GetPoint3dAt(0))
                For i As Integer = 1 To Vertices.Count - 1
                    r.AddPoint(GetPoint3dAt(i))
                Next
                Return r
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            For Each v In Vertices
                Dim p = transform.Apply(New Point3d(v(0), v(1), 0))
                v(0) = p.X : v(1) = p.Y : v(3) *= transform.ScaleX : v(4) *= transform.ScaleX
            Next
        End Sub
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            If Closed Then r.Add("closed", True)
            For Each v In Vertices
                r.Add("vertex", String.Join(",", v.Select(Function(d) d.ToString("R", Globalization.CultureInfo.InvariantCulture))))
            Next
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            Closed = r.GetBool("closed")
            Vertices.Clear()
            For Each v In r.GetAll("vertex")
                Dim d = v.Split(","c).Select(Function(t) Double.Parse(t, Globalization.CultureInfo.InvariantCulture)).ToList()
                While d.Count < 5
                    d.Add(0)
                End While
                Vertices.Add(d.ToArray())
            Next
        End Sub
    End Class

End Namespace
