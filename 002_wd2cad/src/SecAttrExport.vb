' Exports the attribute values of selected inserts of a single block to a Word table, with one row
' per insert and one column per attribute tag. The first pass collects each insert's ID and
' insertion point and checks that all inserts share a block name. The list is then sorted with
' CompNode so rows run top to bottom and left to right. The second pass builds the columns from
' the block definition's tags and fills each row from that insert's attributes.
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Module SecAttrExport

    ''' <summary>
    ''' Pairs an insert with its insertion point, so the list can be sorted by position while
    ''' keeping the ID needed to reopen the insert.
    ''' </summary>
    Private Structure VecPnt

        Public NodOid As ObjectId

        Public NodPnt As Point3d

    End Structure

    ''' <summary>
    ''' Orders by Y descending, then by X ascending when Y is equal; identical X and Y compare as
    ''' equal, and Z is ignored. For (5,10), (1,10) and (3,2) the sorted order is (1,10), (5,10),
    ''' (3,2).
    ''' </summary>
    Private Function CompNode(ByVal RecOne As VecPnt, ByVal RecTwo As VecPnt) As Integer

        If RecOne.NodPnt.X = RecTwo.NodPnt.X AndAlso RecOne.NodPnt.Y = RecTwo.NodPnt.Y Then

            Return 0
        ElseIf RecOne.NodPnt.Y > RecTwo.NodPnt.Y Then

            Return -1
        ElseIf RecOne.NodPnt.Y = RecTwo.NodPnt.Y AndAlso RecOne.NodPnt.X < RecTwo.NodPnt.X Then

            Return -1
        Else

            Return 1
        End If

    End Function

    Public Sub AttrExportSub()

        Dim LisTyp As New List(Of TypedValue)
        LisTyp.Add(New TypedValue(DxfCode.Start, "INSERT"))
        EchoString(ActEdt, "DS> Select Blocks w?Attributes ...", True)
        Dim SlcFlt As New SelectionFilter(LisTyp.ToArray)
        Dim SlcRsl As PromptSelectionResult = ActEdt.GetSelection(SlcFlt)

        If SlcRsl.Status = PromptStatus.OK Then

            Dim BlkNam As String = ""
            Dim MltBlk As Boolean = False
            Dim NodLst As New List(Of VecPnt)

            Using LclTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                For Each InsOid As ObjectId In SlcRsl.Value.GetObjectIds
                    Dim InsRef As BlockReference = InsOid.GetObject(OpenMode.ForRead)
                    ' The first insert fixes the block name, and any insert with a different name
                    ' sets MltBlk. Mixed selections therefore export nothing, and no message is
                    ' shown.
                    BlkNam = IIf(BlkNam = "", InsRef.Name, BlkNam)
                    MltBlk = IIf(InsRef.Name = BlkNam, MltBlk, True)
                    Dim NodPnt As New VecPnt
                    NodPnt.NodOid = InsRef.ObjectId
                    NodPnt.NodPnt = InsRef.Position
                    NodLst.Add(NodPnt)
                Next

                LclTrn.Commit()
            End Using

            If MltBlk = False Then

                Dim LclTbl As New DataTable
                LclTbl.TableName = "Attributes"
                NodLst.Sort(AddressOf CompNode)

                Using LclTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                    Dim BlkRec As ObjectId = ActDbs.BlockTableId
                    ' BlkRec is reused: it first holds the block table ID, then the ID of the
                    ' definition named BlkNam, found through the table's indexer.
                    BlkRec = CType(BlkRec.GetObject(OpenMode.ForRead), BlockTable)(BlkNam)
                    ' The definition's tag list fixes the column order, and CntTag below relies on
                    ' that same order to index the cells.
                    Dim TagLst As List(Of String) = SupExtBlockRec.TagList(CType(BlkRec.GetObject(OpenMode.ForRead), BlockTableRecord))
                    For Each TagStr As String In TagLst
                        LclTbl.Columns.Add(TagStr, GetType(String))
                    Next

                    For Cnt As Integer = 0 To NodLst.Count - 1
                        ' Rows are added in sorted order, so row Cnt corresponds to NodLst(Cnt).
                        LclTbl.Rows.Add()
                        Dim SngNod As VecPnt = NodLst(Cnt)
                        Dim NodAtt As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(SngNod.NodOid.GetObject(OpenMode.ForRead))
                        For CntTag As Integer = 0 To TagLst.Count - 1
                            ' An insert that lacks an attribute for a tag of the definition leaves
                            ' its cell empty.
                            If NodAtt.ContainsKey(TagLst(CntTag)) Then LclTbl.Rows(Cnt)(CntTag) = NodAtt(TagLst(CntTag))
                        Next
                    Next

                    LclTrn.Commit()
                End Using

                Using LclWrd As New WordComDriver(-1, True)
                    LclWrd.AddTable(LclTbl)
                    LclWrd.WordOpened = False
                End Using
            End If
        End If
    End Sub

End Module
