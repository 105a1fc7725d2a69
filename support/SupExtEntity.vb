' Entities: their xdata as two parallel arrays, their defining points, and the placing of raster
' images.
#If ACAD Then
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
#Else
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
#End If
Imports System.Runtime.CompilerServices

Public Module SupExtEntity

    ''' <summary>
    ''' Reads the xdata that Ent holds under AppNam into two arrays of one size, the group codes
    ''' and the values, element 0 being the 1001 application name. False when there is none; the
    ''' arrays are then left as they were.
    ''' </summary>
    <Extension>
    Public Function XdataGet(ByVal Ent As DBObject, ByVal AppNam As String, ByRef TypCod() As Short, ByRef DatVal() As Object) As Boolean
        Dim AppLst As New List(Of TypedValue)
        Using XdaBuf As ResultBuffer = Ent.XData
            If XdaBuf Is Nothing Then Return False
            For Each XdaVal As TypedValue In XdaBuf
                ' A 1001 code starts each application's data.
                If XdaVal.TypeCode = DxfCode.ExtendedDataRegAppName Then
                    If AppLst.Count > 0 Then Exit For
                    If String.Equals(CStr(XdaVal.Value), AppNam, StringComparison.OrdinalIgnoreCase) Then AppLst.Add(XdaVal)
                ElseIf AppLst.Count > 0 Then
                    AppLst.Add(XdaVal)
                End If
            Next
        End Using
        If AppLst.Count = 0 Then Return False
        ReDim TypCod(AppLst.Count - 1)
        ReDim DatVal(AppLst.Count - 1)
        For XdaIdx As Integer = 0 To AppLst.Count - 1
            TypCod(XdaIdx) = AppLst(XdaIdx).TypeCode
            DatVal(XdaIdx) = AppLst(XdaIdx).Value
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes the parallel arrays as Ent's xdata, replacing what it held under the application
    ''' that element 0 names (code 1001); the application is registered first when missing. Runs
    ''' in the caller's transaction.
    ''' </summary>
    <Extension>
    Public Sub XdataSet(ByVal Ent As DBObject, ByVal TypCod() As Short, ByVal DatVal() As Object)
        Dim AppNam As String = CStr(DatVal(0))
        Dim RegTbl As RegAppTable = Ent.Database.RegAppTableId.GetObject(OpenMode.ForRead)
        If Not RegTbl.Has(AppNam) Then
            RegTbl.UpgradeOpen()
            Dim RegRec As New RegAppTableRecord
            RegRec.Name = AppNam
            RegTbl.Add(RegRec)
            Ent.Database.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(RegRec, True)
        End If
        Using XdaBuf As New ResultBuffer
            For XdaIdx As Integer = 0 To TypCod.Length - 1
                XdaBuf.Add(New TypedValue(TypCod(XdaIdx), DatVal(XdaIdx)))
            Next
            Ent.XData = XdaBuf
        End Using
    End Sub

    ''' <summary>
    ''' The points that define Ent, in its own order: a line's ends, a polyline's vertices, a
    ''' circle's centre, a text's or an insert's position. Other entities give none. Mode 0 is the
    ''' only one the parts ask for.
    ''' </summary>
    <Extension>
    Public Function Points(ByVal Ent As Entity, ByVal Mode As Integer) As List(Of Point3d)
        Dim PntLst As New List(Of Point3d)
        Select Case True
            Case TypeOf Ent Is Line
                PntLst.Add(CType(Ent, Line).StartPoint)
                PntLst.Add(CType(Ent, Line).EndPoint)
            Case TypeOf Ent Is Polyline
                Dim PlyEnt As Polyline = Ent
                For VtxIdx As Integer = 0 To PlyEnt.NumberOfVertices - 1
                    PntLst.Add(PlyEnt.GetPoint3dAt(VtxIdx))
                Next
            Case TypeOf Ent Is Circle
                PntLst.Add(CType(Ent, Circle).Center)
            Case TypeOf Ent Is DBText
                PntLst.Add(CType(Ent, DBText).Position)
            Case TypeOf Ent Is MText
                PntLst.Add(CType(Ent, MText).Location)
            Case TypeOf Ent Is BlockReference
                PntLst.Add(CType(Ent, BlockReference).Position)
        End Select
        Return PntLst
    End Function

    ''' <summary>
    ''' Moves an image placed by its lower left corner down by its height, so that the point it
    ''' was placed at becomes its upper left corner.
    ''' </summary>
    <Extension>
    Public Sub PositionUpperLeft(ByVal Img As RasterImage)
        Dim ImgHgt As Double = Img.GeometricExtents.MaxPoint.Y - Img.GeometricExtents.MinPoint.Y
        Img.TransformBy(Matrix3d.Displacement(New Vector3d(0.0, -ImgHgt, 0.0)))
    End Sub

End Module
