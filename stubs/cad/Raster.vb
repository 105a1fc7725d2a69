' Stand-in for the CAD host's database (a plain replacement, not the host's library): raster image
' definitions, kept in the image dictionary, and the image entities that show them.
#If ACAD Then
Imports Autodesk.AutoCAD.Geometry
Namespace Autodesk.AutoCAD.DatabaseServices
#Else
Imports Teigha.Geometry
Namespace Teigha.DatabaseServices
#End If

    ''' <summary>An image file known to the drawing; Load reads its size in pixels.</summary>
    Public Class RasterImageDef
        Inherits DBObject
        Private Const DictionaryName As String = "ACAD_IMAGE_DICT"
        Public Property SourceFileName As String = ""
        Public ReadOnly Property Size As Vector2d
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "IMAGEDEF"
            End Get
        End Property
        Public Sub Load()
            Using img = Drawing.Image.FromFile(SourceFileName)
                _Size = New Vector2d(img.Width, img.Height)
            End Using
        End Sub
        ''' <summary>The image dictionary of a database, Null when it has none yet.</summary>
        Public Shared Function GetImageDictionary(database As Database) As ObjectId
            Return If(database.Root.Contains(DictionaryName), database.Root(DictionaryName), ObjectId.Null)
        End Function
        Public Shared Function CreateImageDictionary(database As Database) As ObjectId
            If Not database.Root.Contains(DictionaryName) Then database.Root.SetAt(DictionaryName, New DBDictionary())
            Return database.Root(DictionaryName)
        End Function
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("file", SourceFileName) : r.Add("size", New Point3d(Size.X, Size.Y, 0))
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            SourceFileName = r.Get("file", "")
            Dim p = r.GetPoint("size")
            _Size = New Vector2d(p.X, p.Y)
        End Sub
    End Class

    ''' <summary>An image placed by its lower left corner and its width and height vectors.</summary>
    Public Class RasterImage
        Inherits Entity
        Public Property Orientation As New CoordinateSystem3d(Point3d.Origin, New Vector3d(1, 0, 0), New Vector3d(0, 1, 0))
        Private Definition As DBObject, DefinitionHandle As Long
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "IMAGE"
            End Get
        End Property
        Public Property ImageDefId As ObjectId
            Get
                If Definition Is Nothing AndAlso Db IsNot Nothing Then Definition = Db.FromHandle(DefinitionHandle)
                Return If(Definition Is Nothing, ObjectId.Null, Definition.ObjectId)
            End Get
            Set(value As ObjectId)
                Definition = value.GetObjectInternal()
            End Set
        End Property
        Public ReadOnly Property Position As Point3d
            Get
                Return Orientation.Origin
            End Get
        End Property
        Public ReadOnly Property Width As Double
            Get
                Return Orientation.Xaxis.Length
            End Get
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return Orientation.Yaxis.Length
            End Get
        End Property
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim o = Orientation.Origin, u = Orientation.Xaxis, v = Orientation.Yaxis
                Dim r As New Extents3d(o, o)
                r.AddPoint(New Point3d(o.X + u.X, o.Y + u.Y, o.Z + u.Z))
                r.AddPoint(New Point3d(o.X + v.X, o.Y + v.Y, o.Z + v.Z))
                r.AddPoint(New Point3d(o.X + u.X + v.X, o.Y + u.Y + v.Y, o.Z + u.Z + v.Z))
                Return r
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Orientation = New CoordinateSystem3d(transform.Apply(Orientation.Origin), transform.Apply(Orientation.Xaxis), transform.Apply(Orientation.Yaxis))
        End Sub
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("imagedef", ImageDefId.Handle.ToString())
            Dim u = Orientation.Xaxis, v = Orientation.Yaxis
            r.Add("origin", Orientation.Origin) : r.Add("u", New Point3d(u.X, u.Y, u.Z)) : r.Add("v", New Point3d(v.X, v.Y, v.Z))
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            Definition = Nothing : DefinitionHandle = Convert.ToInt64(r.Get("imagedef", "0"), 16)
            Dim u = r.GetPoint("u"), v = r.GetPoint("v")
            Orientation = New CoordinateSystem3d(r.GetPoint("origin"), New Vector3d(u.X, u.Y, u.Z), New Vector3d(v.X, v.Y, v.Z))
        End Sub
    End Class

End Namespace
