' Stand-in for the CAD host's drawing files: a plain text format of its own, not DWG.
'
' The format, one object a line:
'   line 1        a DWG version tag, e.g. AC1032 (read from the first bytes like a real drawing)
'   other lines   TYPE<TAB>key=value<TAB>key=value ...   (blank lines and lines starting with # are skipped)
' Every object has handle=<hex>. Symbol table records have name=. Entities have owner=<hex handle of
' their BLOCK> (model space when left out), layer=<name> (0 when left out) and color=<ACI, 256 ByLayer>.
' Xdata follows as x<code>=<value> pairs in order, e.g. x1001=APP<TAB>x1000=2.0<TAB>x1040=1.5.
' Points are x,y,z. In values a tab, a line break and % are written %09, %0A/%0D and %25.
' Objects owned by a dictionary have key=<entry name> (the named objects dictionary when no owner).
' A missing field takes its default. TYPEs and their fields:
'   BLOCK       name, origin                      LTYPE  name       APPID  name
'   LAYER       name, color (ACI), linetype, off, frozen, locked (0/1), lineweight (hundredths of a
'               mm, -3 default), alpha (0-255, 255 opaque), plotstyle, plot (0/1), vpfrozen (0/1),
'               description
'   STYLE       name, size (fixed height, 0 none), font
'   DICTIONARY  (key) ACAD_TABLESTYLE holds the table styles, ACAD_IMAGE_DICT the image definitions
'   TABLESTYLE  (key) notitle, noheader (0/1), dataheight, headerheight, titleheight, hmargin, vmargin
'   IMAGEDEF    (key) file, size (pixels as x,y,0)
' Entities, after the common fields:
'   LINE        start, end                        CIRCLE  center, radius
'   LWPOLYLINE  closed (0/1), vertex=x,y,bulge,startwidth,endwidth once per vertex, in order
'   TEXT        position, height, rotation (radians), textstyle (name), text
'   ATTDEF      TEXT's fields, tag, prompt, constant (0/1); in a BLOCK
'   INSERT      block (name), position, scale (x,y,z), rotation
'   ATTRIB      TEXT's fields, tag; owner is its INSERT
'   MTEXT       location (top left), height, width (0 no wrap), rotation, textstyle, contents (MText codes)
'   ACAD_TABLE  position (top left), tablestyle (handle), widths and heights (comma lists),
'               merge=top,left,bottom,right per merged range, cell<r>,<c>=text, align<r>,<c>=TopLeft ...,
'               style<r>,<c>=_DATA ... (column -1: the whole row)
'   IMAGE       imagedef (handle), origin (lower left), u (width vector), v (height vector)
#If ACAD Then
Namespace Autodesk.AutoCAD.DatabaseServices
#Else
Namespace Teigha.DatabaseServices
#End If

    ''' <summary>One object's line: its fields in order (a key may repeat).</summary>
    Friend Class DwgRecord
        Friend ReadOnly Type As String
        Friend ReadOnly Fields As New List(Of KeyValuePair(Of String, String))
        Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        Friend Sub New(type As String)
            Me.Type = type
        End Sub

        Friend Sub Add(key As String, value As String)
            Fields.Add(New KeyValuePair(Of String, String)(key, value))
        End Sub
        Friend Sub Add(key As String, value As Double)
            Add(key, value.ToString("R", Inv))
        End Sub
        Friend Sub Add(key As String, value As Boolean)
            Add(key, If(value, "1", "0"))
        End Sub
        Friend Sub Add(key As String, p As Geometry.Point3d)
            Add(key, String.Format(Inv, "{0:R},{1:R},{2:R}", p.X, p.Y, p.Z))
        End Sub

        Friend Function [Get](key As String, Optional defaultValue As String = Nothing) As String
            For Each f In Fields
                If String.Equals(f.Key, key, StringComparison.OrdinalIgnoreCase) Then Return f.Value
            Next
            Return defaultValue
        End Function
        Friend Function GetDouble(key As String, Optional defaultValue As Double = 0) As Double
            Dim v = [Get](key)
            Return If(v Is Nothing, defaultValue, Double.Parse(v, Inv))
        End Function
        Friend Function GetBool(key As String, Optional defaultValue As Boolean = False) As Boolean
            Dim v = [Get](key)
            Return If(v Is Nothing, defaultValue, v = "1" OrElse v.Equals("true", StringComparison.OrdinalIgnoreCase))
        End Function
        Friend Function GetAll(key As String) As List(Of String)
            Return Fields.Where(Function(f) String.Equals(f.Key, key, StringComparison.OrdinalIgnoreCase)).Select(Function(f) f.Value).ToList()
        End Function
        Friend Function GetPoint(key As String) As Geometry.Point3d
            Dim v = [Get](key)
            If v Is Nothing Then Return New Geometry.Point3d(0, 0, 0)
            Return ParsePoint(v)
        End Function

        Friend Shared Function ParsePoint(v As String) As Geometry.Point3d
            Dim p = v.Split(","c)
            Return New Geometry.Point3d(Double.Parse(p(0), Inv), Double.Parse(p(1), Inv), If(p.Length > 2, Double.Parse(p(2), Inv), 0))
        End Function

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder(Type)
            For Each f In Fields
                sb.Append(vbTab).Append(f.Key).Append("="c).Append(Escape(f.Value))
            Next
            Return sb.ToString()
        End Function

        Friend Shared Function Parse(line As String) As DwgRecord
            Dim parts = line.Split(ControlChars.Tab)
            Dim r As New DwgRecord(parts(0).Trim().ToUpperInvariant())
            For i As Integer = 1 To parts.Length - 1
                Dim eq = parts(i).IndexOf("="c)
                If eq > 0 Then r.Add(parts(i).Substring(0, eq).Trim(), Unescape(parts(i).Substring(eq + 1)))
            Next
            Return r
        End Function

        Private Shared Function Escape(v As String) As String
            Return v.Replace("%", "%25").Replace(vbTab, "%09").Replace(vbLf, "%0A").Replace(vbCr, "%0D")
        End Function
        Private Shared Function Unescape(v As String) As String
            Return v.Replace("%09", vbTab).Replace("%0A", vbLf).Replace("%0D", vbCr).Replace("%25", "%")
        End Function
    End Class

    ''' <summary>Reads and writes a whole database in the format above.</summary>
    Friend Module DwgFile
        ''' <summary>Makes an empty object of a TYPE; each class that a drawing may hold is listed here.</summary>
        Friend ReadOnly Factory As New Dictionary(Of String, Func(Of DBObject))(StringComparer.OrdinalIgnoreCase) From {
            {"BLOCK", Function() New BlockTableRecord()},
            {"LAYER", Function() New LayerTableRecord()},
            {"LTYPE", Function() New LinetypeTableRecord()},
            {"STYLE", Function() New TextStyleTableRecord()},
            {"APPID", Function() New RegAppTableRecord()},
            {"DICTIONARY", Function() New DBDictionary()},
            {"TABLESTYLE", Function() New TableStyle()},
            {"IMAGEDEF", Function() New RasterImageDef()},
            {"LINE", Function() New Line()},
            {"CIRCLE", Function() New Circle()},
            {"LWPOLYLINE", Function() New Polyline()},
            {"TEXT", Function() New DBText()},
            {"ATTDEF", Function() New AttributeDefinition()},
            {"ATTRIB", Function() New AttributeReference()},
            {"INSERT", Function() New BlockReference()},
            {"MTEXT", Function() New MText()},
            {"ACAD_TABLE", Function() New Table()},
            {"IMAGE", Function() New RasterImage()}
        }

        ''' <summary>True while the object and everything that owns it are in the database and not erased.</summary>
        Friend Function IsLive(obj As DBObject) As Boolean
            While obj IsNot Nothing
                If obj.IsErased OrElse obj.Db Is Nothing Then Return False
                obj = obj.Owner
            End While
            Return True
        End Function

        Friend Sub Read(db As Database, fileName As String)
            Dim lines = IO.File.ReadAllLines(fileName)
            If lines.Length = 0 OrElse Not lines(0).StartsWith("AC") Then Throw New IO.InvalidDataException("Not a drawing file: " & fileName)
            db.VersionTag = lines(0).Trim()
            Dim pending As New List(Of KeyValuePair(Of DBObject, DwgRecord))
            For i As Integer = 1 To lines.Length - 1
                Dim text = lines(i)
                If text.Trim() = "" OrElse text.StartsWith("#") Then Continue For
                Dim rec = DwgRecord.Parse(text)
                Dim make As Func(Of DBObject) = Nothing
                If Not Factory.TryGetValue(rec.Type, make) Then Throw New IO.InvalidDataException("Unknown object type " & rec.Type & " in " & fileName)
                Dim obj = make()
                db.AddObject(obj, Convert.ToInt64(rec.Get("handle", "0"), 16))
                pending.Add(New KeyValuePair(Of DBObject, DwgRecord)(obj, rec))
            Next
            ' Fields and xdata are read once every handle is known, so that an owner may stand after what it owns.
            For Each p In pending
                p.Key.Restore(p.Value)
            Next
            ' Entities are attached after the defaults, so that one with no owner finds model space.
            For Each p In pending.OrderBy(Function(q) TypeOf q.Key Is Entity)
                If TypeOf p.Key Is Entity AndAlso db.BlockTable.Find(BlockTableRecord.ModelSpace) Is Nothing Then db.AddDefaults()
                p.Key.Attach(p.Value.Get("owner"), p.Value.Get("key"))
            Next
            db.AddDefaults()
        End Sub

        Friend Sub Write(db As Database, fileName As String)
            Using w As New IO.StreamWriter(fileName, False, New Text.UTF8Encoding(False))
                w.WriteLine(db.VersionTag)
                For Each obj In db.AllObjects()
                    If Not IsLive(obj) OrElse TypeOf obj Is SymbolTable OrElse obj Is db.Root Then Continue For
                    w.WriteLine(obj.ToRecord().ToString())
                Next
            End Using
        End Sub
    End Module

End Namespace
