' Stand-in for the CAD host's database (a plain replacement, not the host's library): objects, ids,
' transactions with undo, symbol tables, dictionaries, xdata and the basic entities.
#If ACAD Then
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Namespace Autodesk.AutoCAD.DatabaseServices
#Else
Imports Teigha.Geometry
Imports Teigha.Colors
Namespace Teigha.DatabaseServices
#End If

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Structure Handle
        Public ReadOnly Property Value As Long
        Public Sub New(value As Long)
            Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
    End Structure

    Public Structure ObjectId
        Friend ReadOnly Obj As DBObject
        Friend Sub New(obj As DBObject)
            Me.Obj = obj
        End Sub
        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Obj Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Obj IsNot Nothing AndAlso Obj.Db IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Obj IsNot Nothing AndAlso Obj.IsErased
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return If(Obj Is Nothing, New Handle(0), Obj.Handle)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return Obj?.Db
            End Get
        End Property
        ''' <summary>Opens the object through the top transaction of the database that owns it.</summary>
        Public Function GetObject(mode As OpenMode, Optional openErased As Boolean = False) As DBObject
            If Obj Is Nothing OrElse Obj.Db Is Nothing Then Throw New InvalidOperationException("eNullObjectId")
            Dim trn = Obj.Db.TransactionManager.TopTransaction
            If trn Is Nothing Then Throw New InvalidOperationException("eNoActiveTransactions")
            Return trn.GetObject(Me, mode, openErased)
        End Function
        Friend Function GetObjectInternal() As DBObject
            Return Obj
        End Function
        Public Overrides Function Equals(other As Object) As Boolean
            Return TypeOf other Is ObjectId AndAlso DirectCast(other, ObjectId).Obj Is Obj
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return If(Obj Is Nothing, 0, System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Obj))
        End Function
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Obj Is b.Obj
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Obj IsNot b.Obj
        End Operator
        Public Overrides Function ToString() As String
            Return "(" & Handle.ToString() & ")"
        End Function
    End Structure

    Public Enum DxfCode
        Start = 0
        Text = 1
        LayerName = 8
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataReal = 1040
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
    End Enum

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode) : Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & TypeCode & "," & Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Class ResultBuffer
        Implements IEnumerable, IDisposable
        Private ReadOnly Items As New List(Of TypedValue)
        Public Sub New(ParamArray values As TypedValue())
            Items.AddRange(values)
        End Sub
        Public Sub Add(value As TypedValue)
            Items.Add(value)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class DBObject
        Implements IDisposable
        Friend Db As Database
        Friend HandleValue As Long
        Friend Owner As DBObject
        Private Erased As Boolean
        Private Xd As New List(Of TypedValue)

        ''' <summary>The TYPE of the object's line in a drawing file, and its name for selection filters.</summary>
        Friend MustOverride ReadOnly Property DxfName As String

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(Db Is Nothing, ObjectId.Null, New ObjectId(Me))
            End Get
        End Property
        Public ReadOnly Property Id As ObjectId
            Get
                Return ObjectId
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(HandleValue)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return Db
            End Get
        End Property
        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return If(Owner Is Nothing, ObjectId.Null, Owner.ObjectId)
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Erased
            End Get
        End Property
        Public Sub [Erase]()
            Erased = True
        End Sub
        Public Sub [Erase](eraseIt As Boolean)
            Erased = eraseIt
        End Sub
        Public Sub UpgradeOpen()
        End Sub

        ''' <summary>The xdata of every application, Nothing when there is none.</summary>
        Public Property XData As ResultBuffer
            Get
                Return If(Xd.Count = 0, Nothing, New ResultBuffer(Xd.ToArray()))
            End Get
            Set(value As ResultBuffer)
                ' Each application named in the buffer has its data replaced; an application with
                ' nothing after its name loses its data.
                Dim groups As New List(Of List(Of TypedValue))
                For Each tv As TypedValue In value
                    If tv.TypeCode = 1001 Then
                        If Db IsNot Nothing AndAlso Not Db.RegAppTable.Has(CStr(tv.Value)) Then Throw New InvalidOperationException("eRegappIdNotFound: " & CStr(tv.Value))
                        groups.Add(New List(Of TypedValue) From {tv})
                    ElseIf groups.Count > 0 Then
                        groups(groups.Count - 1).Add(tv)
                    End If
                Next
                For Each g In groups
                    RemoveXdata(CStr(g(0).Value))
                    If g.Count > 1 Then Xd.AddRange(g)
                Next
            End Set
        End Property
        Private Sub RemoveXdata(appName As String)
            Dim keep As New List(Of TypedValue), skip As Boolean = False
            For Each tv In Xd
                If tv.TypeCode = 1001 Then skip = String.Equals(CStr(tv.Value), appName, StringComparison.OrdinalIgnoreCase)
                If Not skip Then keep.Add(tv)
            Next
            Xd = keep
        End Sub

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>Writes the object's own fields; each class adds its own after its base's.</summary>
        Friend Overridable Sub WriteFields(r As DwgRecord)
        End Sub
        ''' <summary>Reads every field back, with the default for a missing one.</summary>
        Friend Overridable Sub ReadFields(r As DwgRecord)
        End Sub

        Friend Function ToRecord() As DwgRecord
            Dim r As New DwgRecord(DxfName)
            r.Add("handle", HandleValue.ToString("X"))
            If Owner IsNot Nothing AndAlso Owner IsNot Db?.Root Then r.Add("owner", Owner.HandleValue.ToString("X"))
            If TypeOf Owner Is DBDictionary Then r.Add("key", DirectCast(Owner, DBDictionary).KeyOf(Me))
            If Erased Then r.Add("erased", True)
            WriteFields(r)
            For Each tv In Xd
                r.Add("x" & tv.TypeCode, Convert.ToString(tv.Value, Globalization.CultureInfo.InvariantCulture))
            Next
            Return r
        End Function

        ''' <summary>Puts the object back as a record shows it (a transaction's undo).</summary>
        Friend Sub Restore(r As DwgRecord)
            Erased = r.GetBool("erased")
            ReadFields(r)
            Xd = New List(Of TypedValue)
            For Each f In r.Fields
                Dim code As Integer
                If f.Key.StartsWith("x") AndAlso Integer.TryParse(f.Key.Substring(1), code) Then Xd.Add(New TypedValue(code, XdataValue(code, f.Value)))
            Next
        End Sub

        Private Shared Function XdataValue(code As Integer, text As String) As Object
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Select Case code
                Case 1010 To 1013 : Return DwgRecord.ParsePoint(text)
                Case 1040 To 1042 : Return Double.Parse(text, inv)
                Case 1070 : Return Short.Parse(text, inv)
                Case 1071 : Return Integer.Parse(text, inv)
                Case Else : Return text
            End Select
        End Function

        ''' <summary>Joins the object to its owner after a drawing is read (entities default to model space).</summary>
        Friend Overridable Sub Attach(ownerHandle As String, key As String)
            Dim own As DBObject = Nothing
            If ownerHandle IsNot Nothing Then own = Db.FromHandle(Convert.ToInt64(ownerHandle, 16))
            If own Is Nothing Then own = Db.DefaultOwner(Me)
            If own IsNot Nothing Then own.AddChild(Me, key)
        End Sub
        Friend Overridable Sub AddChild(child As DBObject, key As String)
            child.Owner = Me
        End Sub
        Friend Overridable Sub RemoveChild(child As DBObject)
        End Sub
    End Class

    Public MustInherit Class Entity
        Inherits DBObject
        Private LayerName As String = "0"
        Private ColorAci As Short = 256
        Public Property Linetype As String = "ByLayer"

        Public Property Layer As String
            Get
                Return LayerName
            End Get
            Set(value As String)
                LayerName = value
            End Set
        End Property
        Public Property LayerId As ObjectId
            Get
                Dim db = If(Me.Db, HostDatabase())
                Return If(db.LayerTable.Has(LayerName), db.LayerTable(LayerName), ObjectId.Null)
            End Get
            Set(value As ObjectId)
                LayerName = DirectCast(value.GetObjectInternal(), LayerTableRecord).Name
            End Set
        End Property
        Public Property ColorIndex As Integer
            Get
                Return ColorAci
            End Get
            Set(value As Integer)
                ColorAci = CShort(value)
            End Set
        End Property
        Public Property Color As Color
            Get
                Return Color.FromColorIndex(ColorMethod.ByAci, ColorAci)
            End Get
            Set(value As Color)
                ColorAci = value.ColorIndex
            End Set
        End Property
        Public ReadOnly Property Ecs As Matrix3d
            Get
                Return Matrix3d.Identity
            End Get
        End Property
        ''' <summary>The current layer, colour and linetype of the database it goes into (the active one when none).</summary>
        Public Sub SetDatabaseDefaults()
            SetDatabaseDefaults(If(Db, HostDatabase()))
        End Sub
        Public Sub SetDatabaseDefaults(db As Database)
            LayerName = DirectCast(db.Clayer.GetObjectInternal(), LayerTableRecord).Name
            ColorAci = db.Cecolor.ColorIndex
            Linetype = "ByLayer"
            DatabaseDefaults(db)
        End Sub
        ''' <summary>The defaults a kind of entity adds (the current text style for texts).</summary>
        Friend Overridable Sub DatabaseDefaults(db As Database)
        End Sub
        Friend Shared Function HostDatabase() As Database
            Return CadHost.Host.ActiveDatabase
        End Function
        Public Overridable ReadOnly Property GeometricExtents As Extents3d
            Get
                Throw New InvalidOperationException("eNullExtents")
            End Get
        End Property
        ''' <summary>The extents of the box x0..x1, y0..y1 placed at origin and turned by rotation.</summary>
        Friend Shared Function BoxExtents(origin As Point3d, rotation As Double, x0 As Double, y0 As Double, x1 As Double, y1 As Double) As Extents3d
            Dim m = Matrix3d.Displacement(New Vector3d(origin.X, origin.Y, origin.Z)).PostMultiplyBy(Matrix3d.Rotation(rotation, Vector3d.ZAxis, Point3d.Origin))
            Return New Extents3d(New Point3d(x0, y0, 0), New Point3d(x1, y1, 0)).TransformedBy(m)
        End Function
        Public Overridable Sub TransformBy(transform As Matrix3d)
        End Sub

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("layer", LayerName)
            r.Add("color", ColorAci.ToString())
            If Linetype <> "ByLayer" Then r.Add("linetype", Linetype)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            LayerName = r.Get("layer", "0")
            ColorAci = Short.Parse(r.Get("color", "256"))
            Linetype = r.Get("linetype", "ByLayer")
        End Sub
    End Class

    ''' <summary>The host's services: the registry key of the running product and the active drawing's database.</summary>
    Public Class HostApplicationServices
        Private Shared ReadOnly Instance As New HostApplicationServices()
        Public Shared ReadOnly Property Current As HostApplicationServices
            Get
                Return Instance
            End Get
        End Property
        ''' <summary>The product's key under HKEY_CURRENT_USER, one per host.</summary>
        Public ReadOnly Property UserRegistryProductRootKey As String
            Get
                Select Case CadHost.Host.Flavour
                    Case "acad" : Return "Software\Autodesk\AutoCAD\R24.1\ACAD-5101:409"
                    Case "icad" : Return "Software\IntelliCAD\IntelliCAD\10.1\en-US"
                    Case Else : Return "Software\Bricsys\BricsCAD\V23x64\en_US"
                End Select
            End Get
        End Property
    End Class

    Public Class Line
        Inherits Entity
        Public Property StartPoint As Point3d
        Public Property EndPoint As Point3d
        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            StartPoint = pointer1 : EndPoint = pointer2
        End Sub
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LINE"
            End Get
        End Property
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim e As New Extents3d(StartPoint, StartPoint)
                e.AddExtents(New Extents3d(EndPoint, EndPoint))
                Return e
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            StartPoint = transform.Apply(StartPoint) : EndPoint = transform.Apply(EndPoint)
        End Sub
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("start", StartPoint) : r.Add("end", EndPoint)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            StartPoint = r.GetPoint("start") : EndPoint = r.GetPoint("end")
        End Sub
    End Class

    Public Class Circle
        Inherits Entity
        Public Property Center As Point3d
        Public Property Radius As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            Me.Center = center : Me.Normal = normal : Me.Radius = radius
        End Sub
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "CIRCLE"
            End Get
        End Property
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Return New Extents3d(New Point3d(Center.X - Radius, Center.Y - Radius, Center.Z), New Point3d(Center.X + Radius, Center.Y + Radius, Center.Z))
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Center = transform.Apply(Center) : Radius *= transform.ScaleX
        End Sub
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("center", Center) : r.Add("radius", Radius)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            Center = r.GetPoint("center") : Radius = r.GetDouble("radius")
        End Sub
    End Class

End Namespace
