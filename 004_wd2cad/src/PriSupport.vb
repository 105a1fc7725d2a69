' Finds block references tagged with ALVOVEX_WD2CAD extended data, works out which of their links
' to a Word document have changed, and refills those blocks from Word. UpdateDrawing selects the
' tagged inserts and compares each linked file's write time with the stamp stored in the xdata. It
' queues the stale ones in AppPrcLst and then calls UpdateCollection. UpdateCollection walks that
' queue in one transaction: it loads the link's style settings into StySet, copies the named Word
' range into the block definition and writes the xdata back. LinkDataEval and LinkDataSet convert
' between the raw xdata array and LinkDataType; they read two record layouts but write only the
' 2.0 one.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Module PriSupport
    ''' <summary>
    ''' Queue of block reference ids that UpdateDrawing fills and UpdateCollection consumes. It is
    ''' cleared only when a new non-empty selection is evaluated, so calling UpdateCollection on its
    ''' own reprocesses the last queue.
    ''' </summary>
    Public AppPrcLst As New List(Of ObjectId)
    ''' <summary>
    ''' Replaced only when a link's style file is found; otherwise the last loaded settings carry
    ''' over to the next link. It starts empty, so a link met before any style imports nothing.
    ''' </summary>
    Public StySet As New Dictionary(Of String, String)

    ''' <summary>
    ''' Decodes one xdata value array. Index 0 must be the application name and index 1 the layout
    ''' version. Layout 1.0 holds link, date and name at 2, 3 and 4, and scale at 11, with the style
    ''' forced to !defaults. Layout 2.0 holds link, name, date, style and scale at 2 to 6. FilAct
    ''' then resolves the stored path: a bare file name is tried in the drawing's folder, and a
    ''' relative path is tried against the drawing's full name. The unresolved path is kept when
    ''' neither exists.
    ''' </summary>
    Public Function LinkDataEval(UseDat As Array) As LinkDataType
        Dim AddPth, NewRes As String, RetDat As New LinkDataType
        If (UseDat(0) = "ALVOVEX_WD2CAD") Then
            If (UseDat(1) = "1.0" OrElse UseDat(1) = "1.00") Then ' DEC 2007 dotNet Version
                RetDat.FilLnk = UseDat(2) : RetDat.FilAct = ActualFileName(UseDat(2))
                RetDat.LnkNam = UseDat(4) : RetDat.OrgDat = UseDat(3) : RetDat.StyNam = "!defaults"
                RetDat.SclFac = UseDat(11)
            ElseIf (UseDat(1) = "2.0" OrElse UseDat(1) = "2.00") Then ' Version 3.2
                RetDat.FilLnk = UseDat(2) : RetDat.FilAct = ActualFileName(UseDat(2))
                RetDat.LnkNam = UseDat(3) : RetDat.OrgDat = UseDat(4) : RetDat.StyNam = UseDat(5)
                RetDat.SclFac = UseDat(6)
            End If
        End If
        If (RetDat.FilAct.ToLower().StartsWith("file:\\")) Then RetDat.FilAct = RetDat.FilAct.Substring(5)
        If (Not IO.File.Exists(RetDat.FilAct)) Then
            If (IO.Path.GetDirectoryName(RetDat.FilAct) = "") Then     ' A file name, try to find it first in the drawing folder ...
                AddPth = Prefix(ActEdt()) & RetDat.FilAct
                If (IO.File.Exists(AddPth)) Then RetDat.FilAct = AddPth
            ElseIf (IsRelativeName(RetDat.FilAct)) Then                ' Try for relative pathing ...
                NewRes = GetRelativeRev(FullName(ActEdt()), RetDat.FilAct)   ' Drawing relative to Link
                If (IO.File.Exists(NewRes)) Then RetDat.FilAct = NewRes
            End If
        End If
        Return RetDat
    End Function

    ''' <summary>
    ''' Writes LinkDataType back in the 2.0 layout at indices 1 to 6, so a record read as 1.0 is
    ''' upgraded whenever it is saved. Index 0 and any higher index keep their old values.
    ''' </summary>
    Public Sub LinkDataSet(ByRef UseDat As Array, RetDat As LinkDataType)

        UseDat(1) = "2.0" : UseDat(2) = RetDat.FilLnk : UseDat(3) = RetDat.LnkNam
        UseDat(4) = RetDat.OrgDat : UseDat(5) = RetDat.StyNam : UseDat(6) = RetDat.SclFac

    End Sub

    Public Sub UpdateCollection()
        Dim LinDat As LinkDataType, ErrChk As Boolean, NewRes As String
        If (AppPrcLst.Count > 0) Then
            ' One transaction covers every queued block, so all xdata and block contents are
            ' committed together at the end.
            Using CadTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each IdeEnt As ObjectId In AppPrcLst
                    Dim NxtBlkRec As BlockTableRecord, NxtBlkRef As BlockReference
                    Dim TypCod(6) As Short, DatVal(6) As Object
                    NxtBlkRef = IdeEnt.GetObject(OpenMode.ForWrite)
                    ' The definition, not the reference, is opened for write because the Word
                    ' selection is copied into it, which changes every insert of that block.
                    NxtBlkRec = NxtBlkRef.BlockTableRecord.GetObject(OpenMode.ForWrite)

                    If (NxtBlkRef.XdataGet("ALVOVEX_WD2CAD", TypCod, DatVal)) Then
                        ' ErrChk starts as failure and is cleared only when SelectionToBlock
                        ' returns True. A missing Word connection, an unopened file or an unknown
                        ' range therefore all count as errors.
                        ErrChk = True : LinDat = LinkDataEval(DatVal)
                        NewRes = FindStyleByName(LinDat.StyNam, "WSS")
                        If (NewRes <> "") Then StySet = SettingsRead(FindStyleByName(LinDat.StyNam, "WSS")) Else EchoString(ActEdt, "DS> Style File [" & LinDat.StyNam & "] Not Found, Using Previous Settings.", True)
                        EchoString(ActEdt, "DS> Processing (" & LinDat.LnkNam & ") of (" & LinDat.FilAct & ") ...", False)

                        Using MSWApp As New WordComDriver(-1, False)
                            If (MSWApp.Connected) Then
                                SetStatus(ActEdt, "Waiting for Word Connection ... Connected.") : DoEvents()
                                If (MSWApp.ShowOpen(LinDat.FilAct)) Then
                                    If (MSWApp.ShowRange(LinDat.LnkNam)) Then ErrChk = Not (MSWApp.SelectionToBlock(NxtBlkRec.ObjectId))
                                End If
                            Else : SetStatus(ActEdt, "Waiting for Word Connection ... Failed !!!") : DoEvents()
                            End If
                        End Using

                        ' Restamped with the file's current write time only on success, so a failed
                        ' link is tried again; UpdateDrawing compares later edits against this value.
                        If Not (ErrChk) Then LinDat.OrgDat = IO.File.GetLastWriteTime(LinDat.FilAct).ToString
                        ' The xdata is written back even on failure, which turns a 1.0 record into
                        ' the 2.0 layout while the old date stays in place.
                        Call LinkDataSet(DatVal, LinDat) : Call NxtBlkRef.XdataSet(TypCod, DatVal)
                        If Not (ErrChk) Then EchoString(ActEdt, "DS> Processing (" & LinDat.LnkNam & ") of (" & DatVal(2) & ") ... Done.", True) _
                        Else EchoString(ActEdt, "DS> Processing (" & LinDat.LnkNam & ") of (" & DatVal(2) & ") ... Error!", True)
                    End If
                Next
                CadTrn.Commit()
            End Using ' CadTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Regen redraws the inserts so the rewritten block contents show.
            SetStatus(ActEdt, "") : ActEdt.Regen()
        End If ' (AppPrcLst.Count > 0)
    End Sub ' UpdateCollection()

    Public Sub UpdateDrawing(PrcAll As Boolean)
        Dim BlkRef As BlockReference, NxtLst As List(Of ObjectId)
        Dim LinDat As LinkDataType
        Dim ChkMin, DelFuz As Long, ModTim As Date
        Dim FilFlt As New List(Of TypedValue)
        ' DXF code 0 limits the selection to INSERT entities, and code 1001 limits it to those
        ' carrying xdata registered under ALVOVEX_WD2CAD.
        FilFlt.Add(New TypedValue(0, "INSERT")) : FilFlt.Add(New TypedValue(1001, "ALVOVEX_WD2CAD"))
        Dim FilSlc As New Bricscad.EditorInput.SelectionFilter(FilFlt.ToArray)
        Dim SelRes As Bricscad.EditorInput.PromptSelectionResult = Nothing
        ' PrcAll chooses between scanning the whole drawing and letting the user pick.
        If Not (PrcAll) Then SelRes = ActEdt.GetSelection(FilSlc) Else SelRes = ActEdt.SelectAll(FilSlc)
        If (Not SelRes.Value Is Nothing) Then
            If (SelRes.Value.GetObjectIds.Length > 0) Then
                AppPrcLst.Clear()
                Dim NxtDat(7) As Object, NxtCod(7) As Short
                NxtLst = New List(Of ObjectId)(SelRes.Value.GetObjectIds())
                ' DelFuz is a tolerance in minutes read from the registry, with 0 as the default.
                DelFuz = regGetValue("WD2CAD", "Defaults", "DelTim", 0)
                ProgressInit(ActEdt, "Evaluating Objects:", NxtLst.Count)
                Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each IdeEnt As ObjectId In NxtLst
                        BlkRef = IdeEnt.GetObject(OpenMode.ForWrite)
                        If (BlkRef.XdataGet("ALVOVEX_WD2CAD", NxtCod, NxtDat)) Then
                            LinDat = LinkDataEval(NxtDat)
                            If (IO.File.Exists(LinDat.FilAct)) Then
                                Try
                                    ModTim = IO.File.GetLastWriteTime(LinDat.FilAct)
                                    ' DateDiff with "n" counts minutes from the stored stamp to
                                    ' the file's write time. With OrgDat at 10:00 and a write at
                                    ' 10:03 it gives 3, which is queued when DelFuz is 0 but
                                    ' skipped when DelFuz is 5. An unchanged file gives 0, which
                                    ' is never greater than a tolerance of 0.
                                    ChkMin = DateDiff("n", LinDat.OrgDat, ModTim)
                                    If (ChkMin > DelFuz) Then AppPrcLst.Add(IdeEnt) _
                                    Else EchoString(ActEdt, "DS> Link [" & LinDat.LnkNam & "] Appears Unchanged, Skipped.", True)
                                Catch ex As Exception
                                    ' Reached when the stored OrgDat string cannot be read as a
                                    ' date under the current regional settings; that link is
                                    ' neither queued nor reported as unchanged.
                                    EchoString(ActEdt, "DS> *** System Settings Date Format (MM/DD -vs- DD/MM) Error ***", True)
                                End Try
                            Else : EchoString(ActEdt, "DS> File [" & NxtDat(2) & "] Not Found !!!", True)
                            End If
                        End If
                        ProgressBump(ActEdt)
                    Next
                    CurTrn.Commit()
                End Using
                ' UpdateCollection runs after this transaction commits, so it opens the queued
                ' objects again in its own transaction.
                ProgressStop(ActEdt) : Call UpdateCollection()
            End If ' (SelRes.Value.GetObjectIds.Length > 0)
        End If ' (Not SelRes.Value Is Nothing)
    End Sub

End Module
