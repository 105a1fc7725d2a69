' Keeps Word-linked table blocks current with their source documents. Each linked block reference
' carries DSTP_WD2CAD xdata holding a version tag followed by link fields. LinkDataEval decodes
' these fields and LinkDataSet writes them back. UpdateDrawing selects the linked inserts,
' compares each source file's write time with the stored date and queues the changed ones in
' AppPrcLst. It then calls UpdateCollection, which rebuilds each queued block from its Word range,
' stamps the new date and rewrites the xdata.
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices

Public Module PriSupport
    ''' <summary>
    ''' Cleared and refilled by each UpdateDrawing scan, then read by UpdateCollection; holds ids of
    ''' block references whose source changed.
    ''' </summary>
    Public AppPrcLst As New List(Of Teigha.DatabaseServices.ObjectId)
    ''' <summary>
    ''' Style settings in force; replaced per link when its style file is found, otherwise the
    ''' previous link's settings carry over.
    ''' </summary>
    Public StySet As New Dictionary(Of String, String)

    ' Link Data Management ...
    Public Function LinkDataEval(UseDat As Array) As LinkDataType
        Dim RetDat As New LinkDataType
        If UseDat(0) = "DSTP_WD2CAD" Then
            ' Version 1 records keep the date at index 3, the link name at 4 and the scale at 11
            ' and have no style, so "!defaults" is used; version 2 records keep the link name,
            ' date, style and scale at indices 3 to 6.
            Select Case UseDat(1)
                Case "1.0", "1.00"
                    RetDat.FilLnk = UseDat(2)
                    RetDat.FilAct = ActualFileName(UseDat(2))
                    RetDat.LnkNam = UseDat(4)
                    RetDat.OrgDat = UseDat(3)
                    RetDat.StyNam = "!defaults"
                    RetDat.SclFac = UseDat(11)
                Case "2.0", "2.00"
                    RetDat.FilLnk = UseDat(2)
                    RetDat.FilAct = ActualFileName(UseDat(2))
                    RetDat.LnkNam = UseDat(3)
                    RetDat.OrgDat = UseDat(4)
                    RetDat.StyNam = UseDat(5)
                    RetDat.SclFac = UseDat(6)
            End Select
        End If

        ' Removes the first five characters, e.g. "file:\\server\share\a.docx" becomes
        ' "\\server\share\a.docx".
        If RetDat.FilAct.ToLower.StartsWith("file:\\") Then RetDat.FilAct = RetDat.FilAct.Substring(5)

        ' If the stored path does not exist, a bare file name is tried with the active drawing's
        ' Prefix in front, and a relative path is resolved against the drawing's full name; each
        ' candidate is kept only if that file exists.
        If Not System.IO.File.Exists(RetDat.FilAct) Then
            If System.IO.Path.GetDirectoryName(RetDat.FilAct) = "" Then
                Dim UseNam As String = (Prefix(ActEdt()) & RetDat.FilAct)
                If System.IO.File.Exists(UseNam) Then
                    RetDat.FilAct = UseNam
                End If
            ElseIf SupGenSystem.IsRelativeName(RetDat.FilAct) Then
                Dim UseNam As String = SupGenSystem.GetRelativeRev(FullName(ActEdt()), RetDat.FilAct)
                If System.IO.File.Exists(UseNam) Then
                    RetDat.FilAct = UseNam
                End If
            End If
        End If

        Return RetDat
    End Function
    ''' <summary>
    ''' Always writes the 2.0 layout, so a version 1 record is converted whenever it is saved; the
    ''' array needs at least seven entries.
    ''' </summary>
    Public Sub LinkDataSet(ByRef UseDat As Array, RetDat As LinkDataType)
        UseDat(1) = "2.0"
        UseDat(2) = RetDat.FilLnk
        UseDat(3) = RetDat.LnkNam
        UseDat(4) = RetDat.OrgDat
        UseDat(5) = RetDat.StyNam
        UseDat(6) = RetDat.SclFac
    End Sub

    ' Drawing Update Management ...
    Public Sub UpdateCollection()
        If AppPrcLst.Count > 0 Then
            Using UseTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each UseEnt As Teigha.DatabaseServices.ObjectId In AppPrcLst
                    Dim UseCod(6) As Short
                    Dim UseVal(6) As Object
                    Dim UseObj As BlockReference = UseEnt.GetObject(OpenMode.ForWrite)
                    ' The block definition behind this insert is the one whose id is passed to
                    ' SelectionToBlock for rebuilding.
                    Dim UseBlk As BlockTableRecord = UseObj.BlockTableRecord.GetObject(OpenMode.ForWrite)
                    If XdataGet(UseObj, "DSTP_WD2CAD", UseCod, UseVal) Then
                        Dim ErrChk As Boolean = True
                        Dim LnkDat As LinkDataType = LinkDataEval(UseVal)
                        ' The style file is looked up by name with the WSS type.
                        If FindStyleByName(LnkDat.StyNam, "WSS") <> "" Then
                            StySet = SettingsRead(FindStyleByName(LnkDat.StyNam, "WSS"))
                        Else
                            EchoString(ActEdt(), "DS> Style File [" & LnkDat.StyNam & "] Not Found, Using Previous Settings.", True)
                        End If
                        EchoString(ActEdt(), "DS> Processing (" & LnkDat.LnkNam & ") of (" & LnkDat.FilAct & ") ...", False)
                        Using TestWd = New WordComDriver(-1, False)
                            If TestWd.Connected() Then
                                SetStatus(ActEdt(), "Waiting for Word Connection ... Connected.")
                                SupGenSystem.DoEvents()
                                If TestWd.ShowOpen(LnkDat.FilAct) AndAlso TestWd.ShowRange(LnkDat.LnkNam) Then
                                    ' ErrChk stays True, meaning error, unless the document opens,
                                    ' the range is found and the block is rebuilt.
                                    ErrChk = Not (TestWd.SelectionToBlock(UseBlk.ObjectId))
                                End If
                            Else
                                SetStatus(ActEdt(), "Waiting for Word Connection ... Failed !!!")
                                SupGenSystem.DoEvents()
                            End If
                        End Using
                        ' The stored date moves only on success, so a failed link still looks
                        ' changed and is queued again on the next scan.
                        If ErrChk = False Then LnkDat.OrgDat = IO.File.GetLastWriteTime(LnkDat.FilAct).ToString
                        LinkDataSet(UseVal, LnkDat)
                        ' The xdata is rewritten even on error, which still converts version 1
                        ' records to the 2.0 layout.
                        XdataSet(UseObj, UseCod, UseVal)
                        If ErrChk = False Then
                            EchoString(ActEdt(), "DS> Processing (" & LnkDat.LnkNam & ") of (" & UseVal(2) & ") ... Done.", True)
                        Else
                            EchoString(ActEdt(), "DS> Processing (" & LnkDat.LnkNam & ") of (" & UseVal(2) & ") ... Error!", True)
                        End If
                    End If
                Next
                UseTrans.Commit()
            End Using
            SetStatus(ActEdt(), "")
            ' Regenerates after the commit so the rebuilt block definitions show on screen.
            ActEdt.Regen()
        End If
    End Sub
    ''' <summary>
    ''' PrcAll True takes every matching insert in the drawing; False asks the user to select them.
    ''' </summary>
    Public Sub UpdateDrawing(PrcAll As Boolean)
        ' Gather Possible Objects to Update ...
        Dim UseTyp As New List(Of Teigha.DatabaseServices.TypedValue)
        ' Group code 0 limits the selection to INSERT entities, and 1001 limits it to those
        ' carrying xdata under the DSTP_WD2CAD application name.
        UseTyp.Add(New Teigha.DatabaseServices.TypedValue(0, "INSERT"))
        UseTyp.Add(New Teigha.DatabaseServices.TypedValue(1001, "DSTP_WD2CAD"))
        Dim UseFil As New SelectionFilter(UseTyp.ToArray)
        Dim UseSet As PromptSelectionResult = Nothing
        If Not PrcAll Then
            UseSet = ActEdt.GetSelection(UseFil)
        Else
            UseSet = ActEdt.SelectAll(UseFil)
        End If

        ' Check Link Dates ...
        If UseSet.Value IsNot Nothing Then
            If UseSet.Value.GetObjectIds.Length > 0 Then
                AppPrcLst.Clear()
                Dim UseCod(7) As Short
                Dim UseVal(7) As Object
                Dim UseLst As New List(Of Teigha.DatabaseServices.ObjectId)(UseSet.Value.GetObjectIds)
                ' The allowed gap in minutes between the stored date and the file's write time; it
                ' defaults to 0.
                Dim DelLim As Long = RegGetValue("WD2CAD", "Defaults", "DelTim", 0)
                ProgressInit(ActEdt(), "Evaluating Objects:", UseLst.Count)
                Using UseTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each UseEnt As Teigha.DatabaseServices.ObjectId In UseLst
                        Dim UseObj As BlockReference = UseEnt.GetObject(OpenMode.ForWrite)
                        If XdataGet(UseObj, "DSTP_WD2CAD", UseCod, UseVal) Then
                            Dim LnkDat As LinkDataType = LinkDataEval(UseVal)
                            If IO.File.Exists(LnkDat.FilAct) Then
                                Try
                                    Dim InpDte As DateTime = IO.File.GetLastWriteTime(LnkDat.FilAct)
                                    ' Counts whole minutes from the stored date to the file time,
                                    ' e.g. stored 10:00 and file 10:03 gives 3, and 3 > 0 queues
                                    ' the block; an unchanged file gives 0 and is skipped.
                                    If DateDiff("n", LnkDat.OrgDat, InpDte) > DelLim Then
                                        AppPrcLst.Add(UseEnt)
                                    Else
                                        EchoString(ActEdt(), "DS> Link [" & LnkDat.LnkNam & "] Appears Unchanged, Skipped.", True)
                                    End If
                                Catch ex As Exception
                                    EchoString(ActEdt(), "DS> *** System Settings Date Format (MM/DD -vs- DD/MM) Error ***", True)
                                End Try
                            Else
                                EchoString(ActEdt(), "DS> File [" & UseVal(2) & "] Not Found !!!", True)
                            End If
                        End If
                        ProgressBump(ActEdt())
                    Next
                    UseTrans.Commit()
                End Using
                ProgressStop(ActEdt())
                ' Runs even when nothing was queued; UpdateCollection then does nothing because
                ' AppPrcLst is empty.
                UpdateCollection()
            End If
        End If
    End Sub

End Module
