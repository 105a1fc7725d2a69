' Block table records: what is inserted into them, emptied from them and defined in them.
#If ACAD Then
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
#Else
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
#End If
Imports System.Runtime.CompilerServices

Public Module SupExtBlockRec

    ''' <summary>
    ''' Inserts BlkDef into Spc at InsPnt with the uniform scale Scl and rotation Rot, in the
    ''' caller's transaction. The parts pass Nothing as AttVal: their link blocks hold no attribute
    ''' definitions, so no attributes are made.
    ''' </summary>
    <Extension>
    Public Function AddInsert(ByVal Spc As BlockTableRecord, ByVal BlkDef As BlockTableRecord, ByVal InsPnt As Point3d,
                              ByVal Scl As Double, ByVal Rot As Double, ByVal AttVal As Object) As BlockReference
        Dim BlkRef As New BlockReference(InsPnt, BlkDef.ObjectId)
        BlkRef.ScaleFactors = New Scale3d(Scl, Scl, Scl)
        BlkRef.Rotation = Rot
        Spc.AppendEntity(BlkRef)
        Spc.Database.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(BlkRef, True)
        Return BlkRef
    End Function

    ''' <summary>
    ''' Places an image of ImgDef in Spc with its lower left corner at InsPnt, one drawing unit per
    ''' pixel times Scl, in the caller's transaction.
    ''' </summary>
    <Extension>
    Public Function AddImage(ByVal Spc As BlockTableRecord, ByVal ImgDef As RasterImageDef, ByVal InsPnt As Point3d, ByVal Scl As Double) As RasterImage
        Dim ImgEnt As New RasterImage
        ImgEnt.ImageDefId = ImgDef.ObjectId
        ImgEnt.Orientation = New CoordinateSystem3d(InsPnt, New Vector3d(ImgDef.Size.X * Scl, 0.0, 0.0), New Vector3d(0.0, ImgDef.Size.Y * Scl, 0.0))
        Spc.AppendEntity(ImgEnt)
        Spc.Database.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(ImgEnt, True)
        Return ImgEnt
    End Function

    ''' <summary>Erases every entity of the block definition but those KepLst names (Nothing: all).</summary>
    <Extension>
    Public Sub EmptyContents(ByVal BlkRec As BlockTableRecord, ByVal KepLst As List(Of ObjectId))
        For Each EntOid As ObjectId In BlkRec
            If KepLst Is Nothing OrElse Not KepLst.Contains(EntOid) Then EntOid.GetObject(OpenMode.ForWrite).Erase()
        Next
    End Sub

    ''' <summary>The tags of the block definition's attribute definitions, in their order.</summary>
    <Extension>
    Public Function TagList(ByVal BlkRec As BlockTableRecord) As List(Of String)
        Dim TagLst As New List(Of String)
        For Each EntOid As ObjectId In BlkRec
            Dim AttDef As AttributeDefinition = TryCast(EntOid.GetObject(OpenMode.ForRead), AttributeDefinition)
            If AttDef IsNot Nothing Then TagLst.Add(AttDef.Tag)
        Next
        Return TagLst
    End Function

End Module
