Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Module SecAttrExport

''' <summary>
''' Pairs a block reference with its insertion point so references can be ordered by position.
''' </summary>
Private Structure VecPnt                                        ' NEW (19Oct2011)
Dim NodOid As ObjectId
Dim NodPnt As Autodesk.AutoCAD.Geometry.Point3d
End Structure

''' <summary>
''' Writes one table row per selected reference and one column per attribute tag of the block
''' definition; if the selection mixes block names, nothing is exported and no message is shown.
''' </summary>
Public Sub AttrExportSub()

    Dim BlkNam As String
    Dim MltBlk As Boolean
    Dim DatTyp As List(Of TypedValue)
    Dim EntFlt As SelectionFilter
    Dim SlcRsl As PromptSelectionResult
    Dim LclTrn As Transaction
    Dim SetObj As List(Of VecPnt)
    Dim SetRec As VecPnt
    Dim BliObj As BlockReference
    Dim BliTab As DataTable
    Dim BliRec As BlockTableRecord
    Dim BlkTbl As BlockTable
    Dim TagLst As List(Of String)
    Dim BtgNam As String
    Dim BtgSet As Dictionary(Of String, String)
    Dim DtaBli As BlockReference
    Dim DatNde As VecPnt
    Dim CntTag, LstIdx As Integer

    DatTyp = New List(Of TypedValue)                                    'Type of entities to be selected:
    DatTyp.Add(New TypedValue(0, "INSERT"))                             '  ActiveX type INSERT only
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Blocks w?Attributes ...", True)
    EntFlt = New SelectionFilter(DatTyp.ToArray)                        'Transfer to selection filter
    SlcRsl = SupExtEditor.ActEdt.GetSelection(EntFlt)                   'Request selection set
    If SlcRsl.Status = PromptStatus.OK Then                             'If GetSelection ok:
        BlkNam = ""                                                     'Block name:=null
        MltBlk = False                                                  'Payload flag:=null
        SetObj = New List(Of VecPnt)                                    'Prepare object list
        LclTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction 'Prepare transaction:
        Try
            For Each ObjIdc As ObjectId In SlcRsl.Value.GetObjectIds    '  For each object in selection set:
                BliObj = ObjIdc.GetObject(OpenMode.ForRead)             '   Prepare blockref object for reading
                ' The first reference's name becomes the reference name; any later name that
                ' differs sets the mixed flag.
                BlkNam = IIf(BlkNam = "", BliObj.Name, BlkNam)          '   Set blockname, if none
                MltBlk = IIf(BliObj.Name = BlkNam, MltBlk, True)        '   Set flag if mixed block names
                SetRec = New VecPnt                                     '   Prepare new vector
                SetRec.NodOid = BliObj.ObjectId                         '    Store blockref object id
                SetRec.NodPnt = BliObj.Position                         '    Store blockref position
                SetObj.Add(SetRec)                                      '    Store record
            Next
            LclTrn.Commit()                                             '  Commit transaction
        Finally
            If LclTrn IsNot Nothing Then                                '  Release transaction object
                LclTrn.Dispose()
            End If
        End Try
        If MltBlk = False Then                                          ' All blocks same type:
            BliTab = New DataTable()
            BliTab.TableName = "Attributes"
            ' Rows come out top to bottom, then left to right, so the table follows the layout of
            ' the drawing.
            SetObj.Sort(AddressOf CompNode)                             ' sort nodes row by row
            LclTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction 'Prepare transaction:
            Try
                BlkTbl = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead) ' read only
                BliRec = BlkTbl.Item(BlkNam).GetObject(OpenMode.ForRead) ' read only
                ' Columns come from the definition, not from each reference, so every row has the
                ' same columns in the same order.
                TagLst = SupExtBlockRec.TagList(BliRec)                 ' get list of attribute tags
                For Each BtgNam In TagLst                               ' for each tag:
                    BliTab.Columns.Add(BtgNam, GetType(String))
                Next
                For LstIdx = 0 To SetObj.Count - 1                      ' for each node in list:
                    ' Rows are added in the sorted order, so row LstIdx always matches node
                    ' LstIdx.
                    BliTab.Rows.Add()                                   'Add new row each for each node
                    DatNde = SetObj.Item(LstIdx)                        ' get node record
                    DtaBli = DatNde.NodOid.GetObject(OpenMode.ForRead)  ' read only
                    BtgSet = SupExtBlockRef.GetAttributes(DtaBli)       ' get attributes dictionary for block ref
                    For CntTag = 0 To TagLst.Count - 1                  ' for each tag in block:
                        ' A reference that lacks one of the definition's tags leaves its cell empty.
                        If BtgSet.ContainsKey(TagLst.Item(CntTag)) Then BliTab.Rows(LstIdx).Item(CntTag) = BtgSet.Item(TagLst.Item(CntTag)) ' get value
                    Next
                Next
                LclTrn.Commit()                                         '  Commit transaction
            Finally
                If LclTrn IsNot Nothing Then                            '  Release transaction object
                    LclTrn.Dispose()
                End If
            End Try
            Using WrdClt As New WordComDriver(-1, True)                 'Create word in activate state:
                WrdClt.AddTable(BliTab)                                 ' add table to active document
                WrdClt.WordOpened = False                               ' deactivate word
            End Using                                                   'Release word
        End If
    End If

End Sub

''' <summary>
''' Higher Y sorts first, and at equal Y smaller X sorts first: (0,10), (5,10), (0,5) keep that
''' order.
''' </summary>
Private Function CompNode(ByVal RecOne As VecPnt, ByVal RecTwo As VecPnt) As Integer

    ' Coordinates are compared exactly, so a block at Y 9.999 sorts after every block at Y 10
    ' whatever its X.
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

End Module
