' Stand-in for the CAD host's database (a plain replacement, not the host's library): the database,
' its transactions, symbol tables and dictionaries.
#If ACAD Then
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Namespace Autodesk.AutoCAD.DatabaseServices
#Else
Imports Teigha.Geometry
Imports Teigha.Colors
Namespace Teigha.DatabaseServices
#End If

    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable
        Friend ReadOnly Records As New List(Of SymbolTableRecord)
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "TABLE"
            End Get
        End Property
        Public Function Has(key As String) As Boolean
            Return Find(key) IsNot Nothing
        End Function
        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Dim r = Find(key)
                If r Is Nothing Then Throw New KeyNotFoundException("eKeyNotFound: " & key)
                Return r.ObjectId
            End Get
        End Property
        Friend Function Find(key As String) As SymbolTableRecord
            For Each r In Records
                If Not r.IsErased AndAlso String.Equals(r.Name, key, StringComparison.OrdinalIgnoreCase) Then Return r
            Next
            Return Nothing
        End Function
        Public Function Add(value As SymbolTableRecord) As ObjectId
            If Has(value.Name) Then Throw New ArgumentException("eDuplicateRecordName: " & value.Name)
            If value.Db Is Nothing Then Db.AddObject(value)
            AddChild(value, Nothing)
            Return value.ObjectId
        End Function
        Friend Overrides Sub AddChild(child As DBObject, key As String)
            MyBase.AddChild(child, key)
            Records.Add(DirectCast(child, SymbolTableRecord))
        End Sub
        Friend Overrides Sub RemoveChild(child As DBObject)
            Records.Remove(DirectCast(child, SymbolTableRecord))
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Records.Where(Function(r) Not r.IsErased).Select(Function(r) r.ObjectId).ToList().GetEnumerator()
        End Function
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Public Property Name As String = ""
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("name", Name)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            Name = r.Get("name", "")
        End Sub
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class
    Public Class LayerTable
        Inherits SymbolTable
    End Class
    Public Class LinetypeTable
        Inherits SymbolTable
    End Class
    Public Class TextStyleTable
        Inherits SymbolTable
    End Class
    Public Class RegAppTable
        Inherits SymbolTable
    End Class

    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable
        Friend ReadOnly Entities As New List(Of Entity)
        Public Const ModelSpace As String = "*Model_Space"
        Public Const PaperSpace As String = "*Paper_Space"
        Public Property Origin As Point3d
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "BLOCK"
            End Get
        End Property
        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Name.StartsWith("*Model_Space", StringComparison.OrdinalIgnoreCase) OrElse Name.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        Public Function AppendEntity(entity As Entity) As ObjectId
            If entity.Db Is Nothing Then Db.AddObject(entity)
            AddChild(entity, Nothing)
            Return entity.ObjectId
        End Function
        Friend Overrides Sub AddChild(child As DBObject, key As String)
            MyBase.AddChild(child, key)
            Entities.Add(DirectCast(child, Entity))
        End Sub
        Friend Overrides Sub RemoveChild(child As DBObject)
            Entities.Remove(DirectCast(child, Entity))
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Entities.Where(Function(e) Not e.IsErased).Select(Function(e) e.ObjectId).ToList().GetEnumerator()
        End Function
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("origin", Origin)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            Origin = r.GetPoint("origin")
        End Sub
    End Class

    Public Enum LineWeight
        ByLineWeightDefault = -3
        ByBlock = -2
        ByLayer = -1
        LineWeight000 = 0
        LineWeight005 = 5
        LineWeight009 = 9
        LineWeight013 = 13
        LineWeight015 = 15
        LineWeight018 = 18
        LineWeight020 = 20
        LineWeight025 = 25
        LineWeight030 = 30
        LineWeight035 = 35
        LineWeight040 = 40
        LineWeight050 = 50
        LineWeight053 = 53
        LineWeight060 = 60
        LineWeight070 = 70
        LineWeight080 = 80
        LineWeight090 = 90
        LineWeight100 = 100
        LineWeight106 = 106
        LineWeight120 = 120
        LineWeight140 = 140
        LineWeight158 = 158
        LineWeight200 = 200
        LineWeight211 = 211
    End Enum

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Public Property Color As Color = Color.FromColorIndex(ColorMethod.ByAci, 7)
        Private LinetypeName As String = "Continuous"
        Public Property IsOff As Boolean
        Public Property IsFrozen As Boolean
        Public Property IsLocked As Boolean
        Public Property LineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Public Property Transparency As Transparency = New Transparency(255)
        Public Property PlotStyleName As String = "Normal"
        Public Property IsPlottable As Boolean = True
        ''' <summary>True when the layer is frozen in new viewports.</summary>
        Public Property ViewportVisibilityDefault As Boolean
        Public Property Description As String = ""
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LAYER"
            End Get
        End Property
        ''' <summary>Layer 0 and the current layer are always in use; any other while an entity is on it.</summary>
        Public ReadOnly Property IsUsed As Boolean
            Get
                If Db Is Nothing OrElse Name = "0" OrElse Db.Clayer.GetObjectInternal() Is Me Then Return True
                Return Db.AllObjects().Any(Function(o) TypeOf o Is Entity AndAlso DwgFile.IsLive(o) AndAlso String.Equals(DirectCast(o, Entity).Layer, Name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
        Public Property LinetypeObjectId As ObjectId
            Get
                Return If(Db IsNot Nothing AndAlso Db.LinetypeTable.Has(LinetypeName), Db.LinetypeTable(LinetypeName), ObjectId.Null)
            End Get
            Set(value As ObjectId)
                LinetypeName = DirectCast(value.GetObjectInternal(), LinetypeTableRecord).Name
            End Set
        End Property
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("color", Color.ColorIndex.ToString())
            r.Add("linetype", LinetypeName)
            If IsOff Then r.Add("off", True)
            If IsFrozen Then r.Add("frozen", True)
            If IsLocked Then r.Add("locked", True)
            If LineWeight <> LineWeight.ByLineWeightDefault Then r.Add("lineweight", CInt(LineWeight))
            If Transparency.Alpha <> 255 Then r.Add("alpha", Transparency.Alpha)
            If PlotStyleName <> "Normal" Then r.Add("plotstyle", PlotStyleName)
            If Not IsPlottable Then r.Add("plot", False)
            If ViewportVisibilityDefault Then r.Add("vpfrozen", True)
            If Description <> "" Then r.Add("description", Description)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            Color = Color.FromColorIndex(ColorMethod.ByAci, Short.Parse(r.Get("color", "7")))
            LinetypeName = r.Get("linetype", "Continuous")
            IsOff = r.GetBool("off") : IsFrozen = r.GetBool("frozen") : IsLocked = r.GetBool("locked")
            LineWeight = CType(CInt(r.GetDouble("lineweight", -3)), LineWeight)
            Transparency = New Transparency(CByte(r.GetDouble("alpha", 255)))
            PlotStyleName = r.Get("plotstyle", "Normal") : IsPlottable = r.GetBool("plot", True)
            ViewportVisibilityDefault = r.GetBool("vpfrozen") : Description = r.Get("description", "")
        End Sub
    End Class

    Public Class LinetypeTableRecord
        Inherits SymbolTableRecord
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LTYPE"
            End Get
        End Property
    End Class

    Public Class TextStyleTableRecord
        Inherits SymbolTableRecord
        Public Property TextSize As Double
        Public Property FileName As String = "txt"
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "STYLE"
            End Get
        End Property
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("size", TextSize) : r.Add("font", FileName)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            TextSize = r.GetDouble("size") : FileName = r.Get("font", "txt")
        End Sub
    End Class

    Public Class RegAppTableRecord
        Inherits SymbolTableRecord
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "APPID"
            End Get
        End Property
    End Class

    ''' <summary>Named entries, each an object that the dictionary owns.</summary>
    Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable
        Private ReadOnly Entries As New List(Of KeyValuePair(Of String, DBObject))
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "DICTIONARY"
            End Get
        End Property
        Public Function Contains(entryName As String) As Boolean
            Return Find(entryName) IsNot Nothing
        End Function
        Default Public ReadOnly Property Item(entryName As String) As ObjectId
            Get
                Dim o = Find(entryName)
                If o Is Nothing Then Throw New KeyNotFoundException("eKeyNotFound: " & entryName)
                Return o.ObjectId
            End Get
        End Property
        Public Function SetAt(searchKey As String, newValue As DBObject) As ObjectId
            Dim old = Find(searchKey)
            If old IsNot Nothing Then RemoveChild(old)
            If newValue.Db Is Nothing Then Db.AddObject(newValue)
            AddChild(newValue, searchKey)
            Return newValue.ObjectId
        End Function
        Public Sub Remove(entryName As String)
            Dim o = Find(entryName)
            If o IsNot Nothing Then RemoveChild(o)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Entries.Where(Function(e) Not e.Value.IsErased).Count()
            End Get
        End Property
        Private Function Find(key As String) As DBObject
            For Each e In Entries
                If Not e.Value.IsErased AndAlso String.Equals(e.Key, key, StringComparison.OrdinalIgnoreCase) Then Return e.Value
            Next
            Return Nothing
        End Function
        Friend Function KeyOf(child As DBObject) As String
            Return Entries.First(Function(e) e.Value Is child).Key
        End Function
        Friend Overrides Sub AddChild(child As DBObject, key As String)
            MyBase.AddChild(child, key)
            Entries.Add(New KeyValuePair(Of String, DBObject)(key, child))
        End Sub
        Friend Overrides Sub RemoveChild(child As DBObject)
            Entries.RemoveAll(Function(e) e.Value Is child)
        End Sub
        ''' <summary>Enumerates the entries as DBDictionaryEntry pairs of key and id.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Entries.Where(Function(e) Not e.Value.IsErased).Select(Function(e) New DBDictionaryEntry(e.Key, e.Value.ObjectId)).ToList().GetEnumerator()
        End Function
    End Class

    Public Structure DBDictionaryEntry
        Public ReadOnly Property Key As String
        Public ReadOnly Property Value As ObjectId
        Public Sub New(key As String, value As ObjectId)
            Me.Key = key : Me.Value = value
        End Sub
    End Structure

    Public Class Database
        Implements IDisposable
        Friend VersionTag As String = "AC1032"
        Private ReadOnly Objects As New SortedDictionary(Of Long, DBObject)
        Private NextHandle As Long = &H20
        Friend ReadOnly BlockTable As New BlockTable(), LayerTable As New LayerTable(), LinetypeTable As New LinetypeTable()
        Friend ReadOnly TextStyleTable As New TextStyleTable(), RegAppTable As New RegAppTable(), Root As New DBDictionary()
        Public ReadOnly Property TransactionManager As TransactionManager
        Public Property Filename As String = ""
        Public Property Clayer As ObjectId
        Public Property Textstyle As ObjectId
        Public Property Cecolor As Color = Color.FromColorIndex(ColorMethod.ByLayer, 256)

        Public Sub New()
            Me.New(True, False)
        End Sub
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            TransactionManager = New TransactionManager(Me)
            AddObject(BlockTable, 1) : AddObject(LayerTable, 2) : AddObject(TextStyleTable, 3)
            AddObject(LinetypeTable, 5) : AddObject(RegAppTable, 9) : AddObject(Root, &HC)
            If buildDefaultDrawing Then AddDefaults()
        End Sub

        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return BlockTable.ObjectId
            End Get
        End Property
        Public ReadOnly Property LayerTableId As ObjectId
            Get
                Return LayerTable.ObjectId
            End Get
        End Property
        Public ReadOnly Property LinetypeTableId As ObjectId
            Get
                Return LinetypeTable.ObjectId
            End Get
        End Property
        Public ReadOnly Property TextStyleTableId As ObjectId
            Get
                Return TextStyleTable.ObjectId
            End Get
        End Property
        Public ReadOnly Property RegAppTableId As ObjectId
            Get
                Return RegAppTable.ObjectId
            End Get
        End Property
        Public ReadOnly Property TableStyleDictionaryId As ObjectId
            Get
                Return Root("ACAD_TABLESTYLE")
            End Get
        End Property
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return BlockTable(BlockTableRecord.ModelSpace)
            End Get
        End Property
        Public ReadOnly Property LayerZero As ObjectId
            Get
                Return LayerTable("0")
            End Get
        End Property

        ''' <summary>Reads a drawing file of the stand-in's own format into this (empty) database.</summary>
        Public Sub ReadDwgFile(fileName As String, fileSharing As IO.FileShare, allowCPConversion As Boolean, password As String)
            DwgFile.Read(Me, fileName)
            Me.Filename = IO.Path.GetFullPath(fileName)
        End Sub
        Public Sub SaveAs(fileName As String)
            DwgFile.Write(Me, fileName)
            Me.Filename = IO.Path.GetFullPath(fileName)
        End Sub

        ''' <summary>The id of the object with a handle, Null when there is none.</summary>
        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, xRefId As Integer) As ObjectId
            Dim o = FromHandle(objHandle.Value)
            Return If(o Is Nothing, ObjectId.Null, o.ObjectId)
        End Function

        Friend Sub AddObject(obj As DBObject, Optional handle As Long = 0)
            If handle = 0 Then handle = NextHandle
            If Objects.ContainsKey(handle) Then Throw New IO.InvalidDataException("Duplicate handle " & handle.ToString("X"))
            obj.Db = Me : obj.HandleValue = handle
            Objects(handle) = obj
            NextHandle = Math.Max(NextHandle, handle + 1)
        End Sub
        Friend Sub RemoveObject(obj As DBObject)
            obj.Owner?.RemoveChild(obj)
            Objects.Remove(obj.HandleValue)
            obj.Db = Nothing
        End Sub
        Friend Function FromHandle(handle As Long) As DBObject
            Dim o As DBObject = Nothing
            Objects.TryGetValue(handle, o)
            Return o
        End Function
        Friend Function AllObjects() As List(Of DBObject)
            Return Objects.Values.ToList()
        End Function

        ''' <summary>Where an object read without an owner belongs.</summary>
        Friend Function DefaultOwner(obj As DBObject) As DBObject
            If TypeOf obj Is BlockTableRecord Then Return BlockTable
            If TypeOf obj Is LayerTableRecord Then Return LayerTable
            If TypeOf obj Is LinetypeTableRecord Then Return LinetypeTable
            If TypeOf obj Is TextStyleTableRecord Then Return TextStyleTable
            If TypeOf obj Is RegAppTableRecord Then Return RegAppTable
            If TypeOf obj Is Entity Then Return BlockTable.Find(BlockTableRecord.ModelSpace)
            Return Root
        End Function

        ''' <summary>The records every drawing holds.</summary>
        Friend Sub AddDefaults()
            AddMissing(BlockTable, New BlockTableRecord() With {.Name = BlockTableRecord.ModelSpace})
            AddMissing(BlockTable, New BlockTableRecord() With {.Name = BlockTableRecord.PaperSpace})
            For Each lt In {"ByBlock", "ByLayer", "Continuous"}
                AddMissing(LinetypeTable, New LinetypeTableRecord() With {.Name = lt})
            Next
            AddMissing(LayerTable, New LayerTableRecord() With {.Name = "0"})
            AddMissing(TextStyleTable, New TextStyleTableRecord() With {.Name = "Standard"})
            AddMissing(RegAppTable, New RegAppTableRecord() With {.Name = "ACAD"})
            If Not Root.Contains("ACAD_TABLESTYLE") Then Root.SetAt("ACAD_TABLESTYLE", New DBDictionary())
            Dim styles = DirectCast(Root("ACAD_TABLESTYLE").GetObjectInternal(), DBDictionary)
            If Not styles.Contains("Standard") Then styles.SetAt("Standard", New TableStyle())
            For Each extra In DefaultObjects
                extra(Me)
            Next
            If Not Clayer.IsValid Then Clayer = LayerZero
            If Not Textstyle.IsValid Then Textstyle = TextStyleTable("Standard")
        End Sub
        Private Sub AddMissing(table As SymbolTable, record As SymbolTableRecord)
            If Not table.Has(record.Name) Then table.Add(record)
        End Sub
        ''' <summary>More defaults, added by the parts of the stand-in that hold them.</summary>
        Friend Shared ReadOnly DefaultObjects As New List(Of Action(Of Database))

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class TransactionManager
        Private ReadOnly Db As Database
        Friend ReadOnly Active As New List(Of Transaction)
        Friend Sub New(db As Database)
            Me.Db = db
        End Sub
        Public Function StartTransaction() As Transaction
            Dim t As New Transaction(Me)
            Active.Add(t)
            Return t
        End Function
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(Active.Count = 0, Nothing, Active(Active.Count - 1))
            End Get
        End Property
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return id.GetObject(mode)
        End Function
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            TopTransaction.AddNewlyCreatedDBObject(obj, add)
        End Sub
    End Class

    ''' <summary>Commit keeps what was changed; Dispose without Commit puts every opened object back.</summary>
    Public Class Transaction
        Implements IDisposable
        Private ReadOnly Manager As TransactionManager
        Private ReadOnly Snapshots As New Dictionary(Of DBObject, DwgRecord)
        Private ReadOnly Created As New List(Of DBObject)
        Private Ended As Boolean

        Friend Sub New(manager As TransactionManager)
            Me.Manager = manager
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode, Optional openErased As Boolean = False) As DBObject
            Dim obj = id.GetObjectInternal()
            If obj Is Nothing OrElse obj.Db Is Nothing Then Throw New InvalidOperationException("eNullObjectId")
            If obj.IsErased AndAlso Not openErased Then Throw New InvalidOperationException("eWasErased")
            If mode = OpenMode.ForWrite AndAlso Not Snapshots.ContainsKey(obj) AndAlso Not Created.Contains(obj) Then Snapshots(obj) = obj.ToRecord()
            Return obj
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then Created.Add(obj)
        End Sub

        Public Sub Commit()
            Ended = True
            Manager.Active.Remove(Me)
        End Sub

        Public Sub Abort()
            If Ended Then Return
            Ended = True
            Manager.Active.Remove(Me)
            For i As Integer = Created.Count - 1 To 0 Step -1
                If Created(i).Db IsNot Nothing Then Created(i).Db.RemoveObject(Created(i))
            Next
            For Each s In Snapshots
                s.Key.Restore(s.Value)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Abort()
        End Sub
    End Class

End Namespace
