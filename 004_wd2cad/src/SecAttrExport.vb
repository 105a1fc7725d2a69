' Exports the attribute values of selected block inserts to a Word table. The selection pass
' records each insert's id and position and checks that every insert uses the same block name. A
' mixed selection exports nothing. Otherwise the inserts are sorted top row first and left to
' right, with one table column per tag of the block definition. One row is filled per insert
' before WordComDriver.AddTable sends the table to Word.
Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Module SecAttrExport
    ''' <summary>
    ''' Pairs an insert's id with its insertion point so the list can be sorted by position without
    ''' reopening objects.
    ''' </summary>
    Private Structure VecPnt : Dim NodOid As ObjectId : Dim NodPnt As Point3d : End Structure

    Public Sub AttrExportSub()
        Dim InsLst As List(Of VecPnt), CmpNam As String, MltBlk As Boolean
        Dim BlkIns As BlockReference, BlkTbl As BlockTable, BlkRec As BlockTableRecord
        Dim FldLst As List(Of String), DatTab As DataTable
        Dim FilFlt As New List(Of TypedValue), SelFlt As SelectionFilter, SelPrm As PromptSelectionResult
        FilFlt.Add(New TypedValue(0, "INSERT"))
        EchoString(ActEdt, "DS> Select Blocks w?Attributes ...", True)
        SelFlt = New SelectionFilter(FilFlt.ToArray) : SelPrm = ActEdt.GetSelection(SelFlt)
        If (SelPrm.Status = PromptStatus.OK) Then
            CmpNam = "" : MltBlk = False : InsLst = New List(Of VecPnt)
            Using CadTrn = ActDbs.TransactionManager.StartTransaction()
                For Each NxtOid As ObjectId In SelPrm.Value.GetObjectIds
                    BlkIns = NxtOid.GetObject(OpenMode.ForRead)
                    ' The first name seen becomes CmpNam, and any later different name sets
                    ' MltBlk, which is never reset.
                    CmpNam = IIf(CmpNam = "", BlkIns.Name, CmpNam) : MltBlk = IIf(BlkIns.Name = CmpNam, MltBlk, True)
                    InsLst.Add(New VecPnt With {.NodOid = BlkIns.ObjectId, .NodPnt = BlkIns.Position})
                Next ' For Each NxtOid As ObjectId In SelPrm.Value.GetObjectIds
                CadTrn.Commit()
            End Using ' CadTrn = ActDbs.TransactionManager.StartTransaction()

            If Not (MltBlk) Then
                DatTab = New DataTable : DatTab.TableName = "Attributes" : InsLst.Sort(AddressOf CompNode)
                Using CadTrn = ActDbs.TransactionManager.StartTransaction()
                    BlkTbl = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
                    BlkRec = BlkTbl.Item(CmpNam).GetObject(OpenMode.ForRead)
                    ' Columns come from the definition's tags; an instance lacking one of them
                    ' gets an empty cell.
                    FldLst = BlkRec.TagList() : For Each NxtFld As String In FldLst : DatTab.Columns.Add(NxtFld, GetType(String)) : Next
                    For CntVar As Integer = 0 To (InsLst.Count - 1)
                        Dim SngNod As VecPnt, CurIns As BlockReference, AttLst As Dictionary(Of String, String)
                        ' One row is added per insert, so row CntVar always matches the insert at
                        ' InsLst(CntVar).
                        DatTab.Rows.Add() : SngNod = InsLst(CntVar) : CurIns = SngNod.NodOid.GetObject(OpenMode.ForRead)
                        AttLst = CurIns.GetAttributes()
                        For CntTag As Integer = 0 To (FldLst.Count - 1) : DatTab.Rows(CntVar).Item(CntTag) = If(AttLst.ContainsKey(FldLst(CntTag)), AttLst(FldLst(CntTag)), "") : Next
                    Next
                    CadTrn.Commit()
                End Using ' CadTrn = ActDbs.TransactionManager.StartTransaction()

                Using MSWApp As New WordComDriver(-1, True)
                    Call MSWApp.AddTable(DatTab) : MSWApp.WordOpened = False
                End Using ' Using MSWApp As New WordComDriver()
            End If ' Not MltBlk
        End If ' (SelPrm.Status = PromptStatus.OK)
    End Sub

    ''' <summary>
    ''' Orders by descending Y, then by ascending X when Y is equal, using exact comparisons. For
    ''' example, (0,10), (5,10) and (0,0) sort in that order, while a point at Y 10.001 counts as a
    ''' separate, higher row.
    ''' </summary>
    Private Function CompNode(RecOne As VecPnt, RecTwo As VecPnt) As Integer
        If (RecOne.NodPnt.X = RecTwo.NodPnt.X AndAlso RecOne.NodPnt.Y = RecTwo.NodPnt.Y) Then Return 0

        If (RecOne.NodPnt.Y > RecTwo.NodPnt.Y) Then
            Return -1
        ElseIf (RecOne.NodPnt.Y = RecTwo.NodPnt.Y) Then
            If (RecOne.NodPnt.X < RecTwo.NodPnt.X) Then Return -1 Else Return 1
        Else : Return 1
        End If

    End Function

End Module
