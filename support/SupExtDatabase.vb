' The active drawing's database, its current space and open transaction, and its symbol tables:
' blocks, layers, text styles and raster image definitions.
#If ACAD Then
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports CadCor = Autodesk.AutoCAD.ApplicationServices.Core.Application
#ElseIf ICAD Then
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports CadCor = IntelliCAD.ApplicationServices.Core.Application
#Else
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports CadCor = Bricscad.ApplicationServices.Application
#End If
Imports System.Runtime.CompilerServices

Public Module SupExtDatabase

    Public Function ActDbs() As Database
        Return CadCor.DocumentManager.MdiActiveDocument.Database
    End Function

    ''' <summary>The current space (model or paper) of ActDbs, open for write in ActTrn.</summary>
    Public Function ActSpc() As BlockTableRecord
        Return ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite)
    End Function

    ''' <summary>The transaction the caller has open on ActDbs: new objects join it.</summary>
    Public Function ActTrn() As Transaction
        Return ActDbs.TransactionManager.TopTransaction
    End Function

    ''' <summary>The id of block definition BlkNam, an empty one made when missing.</summary>
    <Extension>
    Public Function BlockAdd(ByVal Dbs As Database, ByVal BlkNam As String) As ObjectId
        Dim BlkTbl As BlockTable = Dbs.BlockTableId.GetObject(OpenMode.ForRead)
        If BlkTbl.Has(BlkNam) Then Return BlkTbl(BlkNam)
        BlkTbl.UpgradeOpen()
        Dim BlkRec As New BlockTableRecord
        BlkRec.Name = BlkNam
        Dim BlkOid As ObjectId = BlkTbl.Add(BlkRec)
        Dbs.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(BlkRec, True)
        Return BlkOid
    End Function

    ''' <summary>The id of layer LayNam, made when missing with colour ColIdx (below 0: white).</summary>
    <Extension>
    Public Function LayerAdd(ByVal Dbs As Database, ByVal LayNam As String, ByVal ColIdx As Integer) As ObjectId
        Dim LayTbl As LayerTable = Dbs.LayerTableId.GetObject(OpenMode.ForRead)
        If LayTbl.Has(LayNam) Then Return LayTbl(LayNam)
        LayTbl.UpgradeOpen()
        Dim LayRec As New LayerTableRecord
        LayRec.Name = LayNam
        If ColIdx >= 0 Then LayRec.Color = Color.FromColorIndex(ColorMethod.ByAci, CShort(ColIdx))
        Dim LayOid As ObjectId = LayTbl.Add(LayRec)
        Dbs.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(LayRec, True)
        Return LayOid
    End Function

    ''' <summary>The layer names; Flag True keeps those of attached drawings ("xref|name").</summary>
    <Extension>
    Public Function LayerList(ByVal Dbs As Database, ByVal Flag As Boolean) As List(Of String)
        Return TableNames(Dbs.LayerTableId, Flag).Keys.ToList
    End Function

    ''' <summary>The text style names; Flag True keeps those of attached drawings.</summary>
    <Extension>
    Public Function StyleList(ByVal Dbs As Database, ByVal Flag As Boolean) As List(Of String)
        Return TableNames(Dbs.TextStyleTableId, Flag).Keys.ToList
    End Function

    ''' <summary>Each text style's name with its id; Flag True keeps those of attached drawings.</summary>
    <Extension>
    Public Function StyleDictionary(ByVal Dbs As Database, ByVal Flag As Boolean) As Dictionary(Of String, ObjectId)
        Return TableNames(Dbs.TextStyleTableId, Flag)
    End Function

    Private Function TableNames(ByVal TblOid As ObjectId, ByVal XrfUse As Boolean) As Dictionary(Of String, ObjectId)
        Dim RecDic As New Dictionary(Of String, ObjectId)
        For Each RecOid As ObjectId In CType(TblOid.GetObject(OpenMode.ForRead), SymbolTable)
            Dim RecNam As String = CType(RecOid.GetObject(OpenMode.ForRead), SymbolTableRecord).Name
            If XrfUse OrElse Not RecNam.Contains("|") Then RecDic(RecNam) = RecOid
        Next
        Return RecDic
    End Function

    ''' <summary>
    ''' The image definition of ImgFil in the drawing's image dictionary, made and loaded when
    ''' missing; it is kept under the file's name.
    ''' </summary>
    <Extension>
    Public Function ImageLoad(ByVal Dbs As Database, ByVal ImgFil As String) As RasterImageDef
        Dim DicOid As ObjectId = RasterImageDef.GetImageDictionary(Dbs)
        If DicOid.IsNull Then DicOid = RasterImageDef.CreateImageDictionary(Dbs)
        Dim ImgDic As DBDictionary = DicOid.GetObject(OpenMode.ForWrite)
        Dim ImgNam As String = IO.Path.GetFileNameWithoutExtension(ImgFil)
        If ImgDic.Contains(ImgNam) Then Return ImgDic(ImgNam).GetObject(OpenMode.ForWrite)
        Dim ImgDef As New RasterImageDef
        ImgDef.SourceFileName = ImgFil
        ImgDef.Load()
        ImgDic.SetAt(ImgNam, ImgDef)
        Dbs.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(ImgDef, True)
        Return ImgDef
    End Function

End Module
