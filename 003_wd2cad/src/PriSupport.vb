' Refreshes block definitions whose references carry link xdata pointing at a named range in a
' Word document. UpdateDrawing selects INSERT entities tagged with the DSTP_WD2CAD application
' name and reads each link through LinkDataEval. It queues into the shared AppPrcLst those whose
' source file was written more than a registry-set number of minutes after the stored date.
' UpdateCollection then walks that list, loads style settings into StySet, has Word copy each
' range into the block definition, and writes the link back through LinkDataSet. UpdateCollection
' acts only on what UpdateDrawing last queued.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Module PriSupport

''' <summary>
''' Filled by UpdateDrawing and read by UpdateCollection; it is cleared only when a new non-empty
''' selection is made, never after processing.
''' </summary>
Public AppPrcLst As New List(Of ObjectId)
''' <summary>
''' Replaced for each link whose style file is found; when a style is missing, the content stays, so
''' that link uses the settings of the one processed before it.
''' </summary>
Public StySet As New Dictionary(Of String, String)

''' <summary>
''' Element 0 must be the application name and element 1 the format version. Version 1.0 keeps the
''' origin date at 3, the link name at 4 and the scale at 11, and implies the "!defaults" style.
''' Version 2.0 keeps link, date, style and scale at 3 to 6. Any other name or version fills nothing
''' from the array.
''' </summary>
Public Function LinkDataEval(ByVal UseDat As Array) As AppSupport.LinkDataType

    Dim RetDat As New AppSupport.LinkDataType
    Dim RetStr As String

    If UseDat(0) = "DSTP_WD2CAD" Then
        Select Case UseDat(1)
            Case "1.0", "1.00"
                RetDat.FilLnk = UseDat(2)                                       'Specified path as found in *.WD2
                RetDat.FilAct = AppSupport.ActualFileName(UseDat(2))            'Actual path including environment expansion
                RetDat.LnkNam = UseDat(4)
                RetDat.OrgDat = UseDat(3)
                RetDat.StyNam = "!defaults"
                RetDat.SclFac = UseDat(11)
            Case "2.0", "2.00"
                RetDat.FilLnk = UseDat(2)                                       'Specified path as found in *.WD2
                RetDat.FilAct = AppSupport.ActualFileName(UseDat(2))            'Actual path including environment expansion
                RetDat.LnkNam = UseDat(3)
                RetDat.OrgDat = UseDat(4)
                RetDat.StyNam = UseDat(5)
                RetDat.SclFac = UseDat(6)
        End Select
    End If
    ' Dropping five characters leaves the double backslash, so "file:\\server\share\a.doc" becomes
    ' the UNC path "\\server\share\a.doc".
    If RetDat.FilAct.ToLower.StartsWith("file:\\") Then
        RetDat.FilAct = RetDat.FilAct.Substring(5)
    End If
    ' Lookups happen only when the path as given does not exist. If neither fallback finds the
    ' file, FilAct stays unresolved, and UpdateDrawing later reports it as not found.
    If IO.File.Exists(RetDat.FilAct) = False Then                               ' if file does not exist:
        ' GetDirectoryName gives an empty string for a bare name such as "a.doc", which is then
        ' tried under the active editor's prefix.
        If IO.Path.GetDirectoryName(RetDat.FilAct) = "" Then                    ' if no path:
            RetStr = SupExtEditor.Prefix(SupExtEditor.ActEdt) & RetDat.FilAct   '  Assume last (or current) active editor tree:
            If IO.File.Exists(RetStr) Then                                      '  if file found using current prefix
                RetDat.FilAct = RetStr                                          '   use for actual file location
            End If
        ElseIf SupGenSystem.IsRelativeName(RetDat.FilAct) Then                  ' if path is relative:
            RetStr = SupGenSystem.GetRelativeRev(SupExtEditor.FullName(SupExtEditor.ActEdt), RetDat.FilAct)
            If IO.File.Exists(RetStr) Then
                RetDat.FilAct = RetStr
            End If
        End If
    End If
    Return RetDat

End Function

''' <summary>
''' The 2.0 layout is always written to elements 1 to 6, so a 1.0 record read by LinkDataEval is
''' rewritten in 2.0 order. Element 0 and anything past 6 are left as they were.
''' </summary>
Public Sub LinkDataSet(ByRef UseDat As Array, ByVal RetDat As AppSupport.LinkDataType)

    With RetDat
        UseDat(1) = "2.0"
        UseDat(2) = .FilLnk
        UseDat(3) = .LnkNam
        UseDat(4) = .OrgDat
        UseDat(5) = .StyNam
        UseDat(6) = .SclFac
    End With

End Sub

''' <summary>
''' A single transaction covers every queued block and is committed after the loop. If an exception
''' leaves the loop, disposing the uncommitted transaction discards the changes to all blocks.
''' </summary>
Public Sub UpdateCollection()

    Dim StyPth As String
    Dim LnkDat As New AppSupport.LinkDataType

    If AppPrcLst.Count > 0 Then
        Using UseTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim BliObj As BlockReference
            Dim BliRec As BlockTableRecord
            Dim ErrChk As Boolean
            For Each ObjIdc As ObjectId In AppPrcLst
                Dim ArrSht(6) As Short
                Dim ArrVal(6) As Object
                BliObj = ObjIdc.GetObject(OpenMode.ForWrite)
                BliRec = BliObj.BlockTableRecord.GetObject(OpenMode.ForWrite)
                If SupExtEntity.XdataGet(BliObj, "DSTP_WD2CAD", ArrSht, ArrVal) Then
                    ErrChk = True
                    LnkDat = LinkDataEval(ArrVal)
                    ' An empty result means no "WSS" style file of that name was found.
                    StyPth = AppSupport.FindStyleByName(LnkDat.StyNam, "WSS")
                    If StyPth <> "" Then
                        StySet = AppSupport.SettingsRead(AppSupport.FindStyleByName(LnkDat.StyNam, "WSS"))
                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Style File [" & LnkDat.StyNam & "] Not Found, Using Previous Settings.", True)
                    End If
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing (" & LnkDat.LnkNam & ") of (" & LnkDat.FilAct & ") ...", False)
                    ' A fresh Word driver is made for each link and is released before the xdata
                    ' is written back.
                    Using WrdClt As New WordComDriver(-1, False)
                        If WrdClt.Connected Then
                            SupExtEditor.SetStatus(SupExtEditor.ActEdt, "Waiting for Word Connection ... Connected.")
                            SupGenSystem.DoEvents()
                            If WrdClt.ShowOpen(LnkDat.FilAct) Then
                                If WrdClt.ShowRange(LnkDat.LnkNam) Then
                                    ' ErrChk stays True, meaning error, unless Word connects, the
                                    ' file and range open, and the copy succeeds.
                                    ErrChk = WrdClt.SelectionToBlock(BliRec.ObjectId) = False
                                End If
                            End If
                        Else
                            SupExtEditor.SetStatus(SupExtEditor.ActEdt, "Waiting for Word Connection ... Failed !!!")
                            SupGenSystem.DoEvents()
                        End If
                    End Using
                    ' The origin date moves to the file's write time only on success. A failed
                    ' link keeps its old date, so the next UpdateDrawing queues it again.
                    If ErrChk = False Then LnkDat.OrgDat = IO.File.GetLastWriteTime(LnkDat.FilAct).ToString
                    LinkDataSet(ArrVal, LnkDat)
                    ' The xdata is written back even on error, which converts a 1.0 record to the
                    ' 2.0 layout.
                    SupExtEntity.XdataSet(BliObj, ArrSht, ArrVal)
                    If ErrChk = False Then
                        ' The message shows ArrVal(2), the path as stored in the link, not the
                        ' resolved FilAct.
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing (" & LnkDat.LnkNam & ") of (" & ArrVal(2) & ") ... Done.", True)
                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing (" & LnkDat.LnkNam & ") of (" & ArrVal(2) & ") ... Error!", True)
                    End If
                End If
            Next
            UseTrans.Commit()
        End Using
        SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")
        ' The regen makes the references show their rewritten definitions.
        SupExtEditor.ActEdt.Regen()
    End If

End Sub

''' <summary>
''' When PrcAll is True, every matching block in the drawing is taken; otherwise the user is
''' prompted. DXF code 0 restricts the filter to INSERT entities, and 1001 keeps only those carrying
''' this application's xdata.
''' </summary>
Public Sub UpdateDrawing(ByVal PrcAll As Boolean)

    Dim UseSet As PromptSelectionResult
    Dim UseTrans As Transaction
    Dim ArrSht(7) As Short
    Dim ArrVal(7) As Object
    Dim BliObj As BlockReference
    Dim DatTyp As New List(Of TypedValue)
    Dim EntFlt As SelectionFilter
    Dim DelLim As Long
    Dim SetLst As List(Of ObjectId)
    Dim InpDte As DateTime
    Dim ChkMin As Long
    Dim LnkDat As AppSupport.LinkDataType

    DatTyp.Add(New TypedValue(0, "INSERT"))
    DatTyp.Add(New TypedValue(1001, "DSTP_WD2CAD"))
    EntFlt = New SelectionFilter(DatTyp.ToArray)
    UseSet = Nothing
    If PrcAll = False Then
        UseSet = SupExtEditor.ActEdt.GetSelection(EntFlt)
    Else
        UseSet = SupExtEditor.ActEdt.SelectAll(EntFlt)
    End If
    ' A cancelled prompt gives no value, so nothing is queued and UpdateCollection is not called.
    If UseSet.Value Is Nothing = False Then
        If UseSet.Value.GetObjectIds.Length > 0 Then
            AppPrcLst.Clear()
            SetLst = New List(Of ObjectId)(UseSet.Value.GetObjectIds)
            ' This is a threshold in minutes, with 0 when no registry value exists. DateDiff "n"
            ' counts minute boundaries crossed: a stored 10:00:30 against a write at 10:01:10
            ' gives 1, which exceeds 0, so the link is queued. Two times inside the same minute
            ' give 0, and the link is skipped.
            DelLim = SupExtRegistry.RegGetValue("WD2CAD", "Defaults", "DelTim", 0)
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating Objects:", SetLst.Count)
            UseTrans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Try
                For Each ObjIdc As ObjectId In SetLst
                    BliObj = ObjIdc.GetObject(OpenMode.ForWrite)
                    If SupExtEntity.XdataGet(BliObj, "DSTP_WD2CAD", ArrSht, ArrVal) Then
                        LnkDat = LinkDataEval(ArrVal)
                        If IO.File.Exists(LnkDat.FilAct) Then
                            Try         ' dependent on setting (21Jan2010)
                                InpDte = IO.File.GetLastWriteTime(LnkDat.FilAct)        ' get "date last modified"
                                ' OrgDat is text produced by ToString when the link was last
                                ' refreshed. Converting it back follows the current system date
                                ' format, and a mismatch throws into the Catch. Such a link is
                                ' then neither queued nor reported as unchanged.
                                ChkMin = DateDiff("n", LnkDat.OrgDat, InpDte)
                                If ChkMin > DelLim Then
                                    AppPrcLst.Add(ObjIdc)
                                Else
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Link [" & LnkDat.LnkNam & "] Appears Unchanged, Skipped.", True)
                                End If
                            Catch ex As Exception
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> *** System Settings Date Format (MM/DD -vs- DD/MM) Error ***", True)
                            End Try
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> File [" & ArrVal(2) & "] Not Found !!!", True)
                        End If
                    End If
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
                UseTrans.Commit()
            Finally
                If UseTrans IsNot Nothing Then
                    UseTrans.Dispose()
                End If
            End Try
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            ' The queue is processed straight after evaluation; with an empty queue
            ' UpdateCollection does nothing.
            UpdateCollection()
        End If
    End If

End Sub

End Module
