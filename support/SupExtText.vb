' Texts: the grid that a rectangular array of texts, or the cells of lines around them, make.
#If ACAD Then
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
#Else
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
#End If

Public Module SupExtText

    Private Class TxtItm
        Public Txt As String
        Public Ext As Extents3d
    End Class

    ''' <summary>
    ''' The grid of the texts Ids name (ByLines False), or of the texts inside the cells that the
    ''' lines Ids name enclose (ByLines True): rows top to bottom, columns left to right, texts
    ''' that share a cell joined by a space, "" in an empty cell. Nothing when Ids make no grid.
    ''' Only reads, in the caller's transaction. Flag: the parts pass True.
    ''' </summary>
    Public Function Array2Table(ByVal Ids As List(Of ObjectId), ByVal ByLines As Boolean, ByVal Flag As Boolean) As DataGridView
        Dim CelTxt(,) As String = If(ByLines, LineCells(Ids), TextCells(Ids))
        If CelTxt Is Nothing Then Return Nothing
        Dim WrkGrd As New DataGridView
        WrkGrd.AllowUserToAddRows = False
        WrkGrd.ColumnCount = CelTxt.GetLength(1)
        For RowIdx As Integer = 0 To CelTxt.GetLength(0) - 1
            Dim RowTxt(CelTxt.GetLength(1) - 1) As Object
            For ColIdx As Integer = 0 To CelTxt.GetLength(1) - 1
                RowTxt(ColIdx) = If(CelTxt(RowIdx, ColIdx), "")
            Next
            WrkGrd.Rows.Add(RowTxt)
        Next
        Return WrkGrd
    End Function

    ''' <summary>
    ''' Free text: texts whose heights overlap, or lie less than a quarter of the lowest text
    ''' apart, share a row; the same across share a column.
    ''' </summary>
    Private Function TextCells(ByVal Ids As List(Of ObjectId)) As String(,)
        Dim TxtLst As List(Of TxtItm) = ReadingOrder(Ids)
        If TxtLst.Count = 0 Then Return Nothing
        Dim GapTol As Double = TxtLst.Min(Function(Itm) Itm.Ext.MaxPoint.Y - Itm.Ext.MinPoint.Y) / 4.0
        ' Rows are grouped on the negated heights, so that the top row comes first.
        Dim RowIdx() As Integer = SpanGroups(TxtLst.Select(Function(Itm) {-Itm.Ext.MaxPoint.Y, -Itm.Ext.MinPoint.Y}), GapTol)
        Dim ColIdx() As Integer = SpanGroups(TxtLst.Select(Function(Itm) {Itm.Ext.MinPoint.X, Itm.Ext.MaxPoint.X}), GapTol)
        Dim CelTxt(RowIdx.Max, ColIdx.Max) As String
        For TxtIdx As Integer = 0 To TxtLst.Count - 1
            PlaceText(CelTxt, RowIdx(TxtIdx), ColIdx(TxtIdx), TxtLst(TxtIdx).Txt)
        Next
        Return CelTxt
    End Function

    ''' <summary>
    ''' Linework: the vertical lines give the column edges and the horizontal ones the row edges;
    ''' each text of the current space lands in the cell that holds its middle.
    ''' </summary>
    Private Function LineCells(ByVal Ids As List(Of ObjectId)) As String(,)
        Dim LinLst As List(Of Line) = Ids.Select(Function(Oid) TryCast(Oid.GetObject(OpenMode.ForRead), Line)).Where(Function(Lin) Lin IsNot Nothing).ToList
        If LinLst.Count = 0 Then Return Nothing
        Dim LinTol As Double = 0.000001 * LinLst.Max(Function(Lin) Lin.StartPoint.DistanceTo(Lin.EndPoint))
        Dim ColEdg As List(Of Double) = Edges(LinLst.Where(Function(Lin) Math.Abs(Lin.StartPoint.X - Lin.EndPoint.X) <= LinTol).Select(Function(Lin) Lin.StartPoint.X), LinTol)
        Dim RowEdg As List(Of Double) = Edges(LinLst.Where(Function(Lin) Math.Abs(Lin.StartPoint.Y - Lin.EndPoint.Y) <= LinTol).Select(Function(Lin) -Lin.StartPoint.Y), LinTol)
        If ColEdg.Count < 2 OrElse RowEdg.Count < 2 Then Return Nothing
        Dim CelTxt(RowEdg.Count - 2, ColEdg.Count - 2) As String
        Dim SpcRec As BlockTableRecord = SupExtDatabase.ActDbs.CurrentSpaceId.GetObject(OpenMode.ForRead)
        For Each TxtObj As TxtItm In ReadingOrder(SpcRec.Cast(Of ObjectId))
            Dim MidHor As Double = (TxtObj.Ext.MinPoint.X + TxtObj.Ext.MaxPoint.X) / 2.0
            Dim MidVer As Double = -(TxtObj.Ext.MinPoint.Y + TxtObj.Ext.MaxPoint.Y) / 2.0
            Dim ColIdx As Integer = ColEdg.FindLastIndex(Function(Edg) Edg <= MidHor)
            Dim RowIdx As Integer = RowEdg.FindLastIndex(Function(Edg) Edg <= MidVer)
            If ColIdx >= 0 AndAlso ColIdx < ColEdg.Count - 1 AndAlso RowIdx >= 0 AndAlso RowIdx < RowEdg.Count - 1 Then
                PlaceText(CelTxt, RowIdx, ColIdx, TxtObj.Txt)
            End If
        Next
        Return CelTxt
    End Function

    ''' <summary>The TEXT and MTEXT among Ids with their extents, top to bottom, then left to right.</summary>
    Private Function ReadingOrder(ByVal Ids As IEnumerable(Of ObjectId)) As List(Of TxtItm)
        Dim TxtLst As New List(Of TxtItm)
        For Each EntOid As ObjectId In Ids
            Dim EntObj As DBObject = EntOid.GetObject(OpenMode.ForRead)
            If TypeOf EntObj Is DBText Then
                TxtLst.Add(New TxtItm With {.Txt = CType(EntObj, DBText).TextString, .Ext = CType(EntObj, Entity).GeometricExtents})
            ElseIf TypeOf EntObj Is MText Then
                TxtLst.Add(New TxtItm With {.Txt = CType(EntObj, MText).Text, .Ext = CType(EntObj, Entity).GeometricExtents})
            End If
        Next
        Return TxtLst.OrderByDescending(Function(Itm) Itm.Ext.MaxPoint.Y).ThenBy(Function(Itm) Itm.Ext.MinPoint.X).ToList
    End Function

    ''' <summary>
    ''' Numbers the spans (low, high) into groups from the lowest up: a span that starts more than
    ''' GapTol beyond the end of the group so far opens the next group. Each span's group, in order.
    ''' </summary>
    Private Function SpanGroups(ByVal Spans As IEnumerable(Of Double()), ByVal GapTol As Double) As Integer()
        Dim SpnArr As Double()() = Spans.ToArray
        Dim GrpIdx(SpnArr.Length - 1) As Integer
        Dim GrpCnt As Integer = -1, GrpEnd As Double = Double.NegativeInfinity
        For Each SpnIdx As Integer In Enumerable.Range(0, SpnArr.Length).OrderBy(Function(Idx) SpnArr(Idx)(0))
            If SpnArr(SpnIdx)(0) > GrpEnd + GapTol Then GrpCnt += 1
            GrpEnd = Math.Max(GrpEnd, SpnArr(SpnIdx)(1))
            GrpIdx(SpnIdx) = GrpCnt
        Next
        Return GrpIdx
    End Function

    ''' <summary>The coordinates in ascending order, those within LinTol of the one before dropped.</summary>
    Private Function Edges(ByVal CrdLst As IEnumerable(Of Double), ByVal LinTol As Double) As List(Of Double)
        Dim EdgLst As New List(Of Double)
        For Each CrdVal As Double In CrdLst.OrderBy(Function(Crd) Crd)
            If EdgLst.Count = 0 OrElse CrdVal > EdgLst(EdgLst.Count - 1) + LinTol Then EdgLst.Add(CrdVal)
        Next
        Return EdgLst
    End Function

    Private Sub PlaceText(ByVal CelTxt(,) As String, ByVal RowIdx As Integer, ByVal ColIdx As Integer, ByVal Txt As String)
        CelTxt(RowIdx, ColIdx) = If(CelTxt(RowIdx, ColIdx) Is Nothing, Txt, CelTxt(RowIdx, ColIdx) & " " & Txt)
    End Sub

End Module
