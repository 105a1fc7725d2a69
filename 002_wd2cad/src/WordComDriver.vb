' Drives Microsoft Word through late-bound COM: it attaches to or starts an application instance,
' writes grids, tables and pictures into the active document, opens files, saves them and selects
' bookmarks. SelectionToBlock goes the other way and rebuilds the current Word selection inside a
' drawing block. It exports the selection as RTF and splits it into one fragment per line. Table
' rows become a Table, pictures become raster images and other lines become MText, stacked
' downward and wrapped into further columns. Every member works on the one _WrdApp object set up
' by the constructor, and Dispose quits Word only when this instance started it.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.IO
Imports System.Runtime.InteropServices

Public Class WordComDriver
  Implements IDisposable
    ''' <summary>
    ''' Nothing in the code shown reads this list.
    ''' </summary>
    Private InvLst As New List(Of String)({"and", "are", "as", "for", "not", "in", "is", "it", "of", "on", "so", "or", "the", "to"})
    ''' <summary>
    ''' Holds the exception text when the constructor ends without an application object; LastError
    ''' exposes it.
    ''' </summary>
    Private _LstErr As String = ""
    ''' <summary>
    ''' Set once reading merged cells has moved Word's selection, so that Dispose collapses the
    ''' selection again.
    ''' </summary>
    Private _SelMod As Boolean = False
    Private _WrdApp As Object = Nothing
    ''' <summary>
    ''' Records the ShoVis value the constructor was given; SelectionToBlock brings Word to the
    ''' front only when this is True.
    ''' </summary>
    Private _WrdVis As Boolean = False
    ''' <summary>
    ''' True when this instance started Word, which makes Dispose quit that application; the
    ''' WordOpened property lets the caller change it.
    ''' </summary>
    Private _WrdOpn As Boolean = False
    Private _Disposed As Boolean = False
    ''' <summary>
    ''' NewSes selects the mode. With 0 it attaches to a running Word. With -1 it starts Word and
    ''' adds a blank document, and with -2 it starts Word with no document. With 1 it takes a
    ''' running Excel application or starts one. ShoVis sets the visibility of any application it
    ''' starts.
    ''' </summary>
    Public Sub New(Optional ByVal NewSes As Integer = 0,
                   Optional ByVal ShoVis As Boolean = True)
        ' In mode 1, a failure to find a running instance is caught and a new instance is created
        ' instead; _WrdOpn stays False in this mode.
        If NewSes = 1 Then
            Try
                _WrdApp = GetObject(, "Excel.Application")
            Catch eX As System.Exception
                _WrdApp = CreateObject("Excel.Application")
                _WrdApp.Visible = ShoVis
            End Try
        Else
            Try
                If NewSes = 0 Then
                    ' Attaching leaves _WrdOpn False, so Dispose will release this Word but never
                    ' quit it.
                    _WrdApp = Marshal.GetActiveObject("Word.Application")
                    _WrdOpn = False
                    _LstErr = ""
                ElseIf NewSes = -1 Then
                    _WrdApp = CreateObject("Word.Application")
                    _WrdApp.Visible = ShoVis
                    _WrdApp.Documents.Add()
                    _WrdOpn = True
                    _LstErr = ""
                ElseIf NewSes = -2 Then
                    _WrdApp = CreateObject("Word.Application")
                    _WrdApp.Visible = ShoVis
                    _WrdOpn = True
                    _LstErr = ""
                End If
            Catch eX As System.Exception
                ' A failed start in mode -1 or -2 is retried once with a new Word and a blank
                ' document. A failed attach in mode 0 is not retried: _WrdApp stays Nothing,
                ' Connected returns False and LastError holds the exception text.
                If NewSes <> 0 Then
                    _WrdApp = CreateObject("Word.Application")
                    _WrdApp.Documents.Add()
                    _WrdApp.Visible = ShoVis
                    _WrdOpn = True
                    _LstErr = ""
                End If

                If _WrdApp Is Nothing Then _LstErr = eX.ToString
            Finally
                ' The Finally block records the requested visibility whether or not a Word object
                ' was obtained.
                _WrdVis = ShoVis
            End Try
        End If
    End Sub
#Region " Word Com Methods "
    ''' <summary>
    ''' Brings the Word window to the front by its caption; it does nothing when no application is
    ''' held.
    ''' </summary>
    Public Sub Activate()
        If _WrdApp Is Nothing = False Then
            AppActivate(_WrdApp.Caption)
        End If
    End Sub
    ''' <summary>
    ''' Inserts a bordered Word table at the selection with the same number of rows and columns as
    ''' the grid, fills each cell from the grid's values and fits the columns to their content. Any
    ''' failure is echoed to the editor instead of thrown.
    ''' </summary>
    Public Sub AddGrid(ByVal WrkGrd As DataGridView)
        Try
            Dim DtaRng = _WrdApp.Selection.Range
            Dim DtaTbl = _WrdApp.ActiveDocument.Tables.Add(DtaRng, WrkGrd.RowCount, WrkGrd.ColumnCount, , 1)
            With DtaTbl
                .Borders.InsideLineStyle = 1
                .Borders.OutsideLineStyle = 1
            End With

            For DtaRow = 0 To WrkGrd.RowCount - 1
                For DtaCol = 0 To WrkGrd.ColumnCount - 1
                    ' DataGridView is indexed column first, while Word cells are 1-based. A cell
                    ' whose Value is Nothing, such as an empty one, gives an empty Word cell.
                    DtaTbl.Cell(DtaRow + 1, DtaCol + 1).Range.Text = Convert.ToString(WrkGrd(DtaCol, DtaRow).Value)
                Next
            Next

            DtaTbl.Columns.AutoFit()
        Catch ex As Exception
            EchoString(ActEdt(), ex.ToString, True)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a picture file at the selection, records the active drawing's full name as its
    ''' alternative text and multiplies its size by the two scales. For example, a 200 by 100 point
    ''' picture with HorScl 0.5 and VerScl 2 becomes 100 by 200.
    ''' </summary>
    Public Sub AddMetafile(ByVal FilNam As String, ByVal VerScl As Double, ByVal HorScl As Double, ByVal RotAng As Double)
        Dim DtaRng = _WrdApp.Selection.Range

        _WrdApp.ScreenUpdating = False
        Try
            ' A rotation can only be set on a floating shape. So a rotated picture is added as a
            ' Shape, rotated, and then turned into an inline shape before scaling; an unrotated
            ' picture is added inline directly.
            If RotAng = 0 Then
                Dim DtaPic = _WrdApp.ActiveDocument.InlineShapes.AddPicture(FilNam, False, True, DtaRng)
                With DtaPic
                    .AlternativeText = FullName(ActEdt)
                    .Width *= HorScl
                    .Height *= VerScl
                End With
            Else
                Dim DtaPic = _WrdApp.ActiveDocument.Shapes.AddPicture(FilNam, False, True, , , , , DtaRng)
                With DtaPic
                    .AlternativeText = FullName(ActEdt)
                    .Rotation = RotAng
                    .ConvertToInlineShape()
                    .Width *= HorScl
                    .Height *= VerScl
                End With
            End If
        Finally
            ' Screen updating is turned back on even when the insert fails.
            _WrdApp.ScreenUpdating = True
        End Try
    End Sub
    ''' <summary>
    ''' Works like AddGrid but adds one extra Word row for a header: row 1 gets the column names in
    ''' bold, and data row n of the DataTable goes to Word row n + 1.
    ''' </summary>
    Public Sub AddTable(ByVal WrkTbl As DataTable)
        Try
            Dim DtaRng = _WrdApp.Selection.Range
            Dim DtaTbl = _WrdApp.ActiveDocument.Tables.Add(DtaRng, WrkTbl.Rows.Count + 1, WrkTbl.Columns.Count, , 1)
            With DtaTbl
                .Borders.InsideLineStyle = 1
                .Borders.OutsideLineStyle = 1
            End With

            For DtaCol = 0 To WrkTbl.Columns.Count - 1
                DtaTbl.Cell(1, DtaCol + 1).Range.Text = WrkTbl.Columns(DtaCol).ColumnName.ToString
                DtaTbl.Cell(1, DtaCol + 1).Range.Font.Bold = True
            Next

            For DtaRow = 0 To WrkTbl.Rows.Count - 1
                For DtaCol = 0 To WrkTbl.Columns.Count - 1
                    ' Values go through ToString, so a DBNull field gives an empty cell.
                    DtaTbl.Cell(DtaRow + 2, DtaCol + 1).Range.Text = WrkTbl.Rows(DtaRow)(DtaCol).ToString
                Next
            Next

            DtaTbl.Columns.AutoFit()
        Catch ex As Exception
            EchoString(ActEdt(), ex.ToString, True)
        End Try
    End Sub
    ''' <summary>
    ''' Setting the property adds a bookmark of that name over the current selection. Any error,
    ''' such as a name Word rejects, is silently dropped.
    ''' </summary>
    Public WriteOnly Property BookmarkName() As String
        Set(ByVal value As String)
            Try
                _WrdApp.ActiveDocument.Bookmarks.Add(value, _WrdApp.Selection)
            Catch
            Finally
            End Try
        End Set
    End Property
    ''' <summary>
    ''' When the selection spans exactly one paragraph, as a bare cursor does, the whole document is
    ''' selected instead and the result is True. Otherwise the selection is left alone and the
    ''' result is False.
    ''' </summary>
    Public Function CheckSelection() As Boolean
        Dim SelTst As Boolean = False
        If _WrdApp.Selection.Paragraphs.Count = 1 Then
            _WrdApp.ActiveDocument.Select()
            SelTst = True
        End If
        Return SelTst
    End Function
    Public Function Connected() As Boolean
        Return _WrdApp IsNot Nothing
    End Function
    ''' <summary>
    ''' Replaces the contents of the block BlkOid with the current Word selection and returns True
    ''' only when the export gave at least one RTF line. It returns False without touching the block
    ''' when PriSupport.StySet is empty. Objects are opened with GetObject and added through ActTrn,
    ''' so an open transaction on ActDbs is expected. PosHor and PosVer hold the next insertion
    ''' point; it starts at the origin and moves down.
    ''' </summary>
    Public Function SelectionToBlock(ByVal BlkOid As ObjectId) As Boolean
        Dim PosHor As Double, PosVer As Double
        Dim RetFlg As Boolean = False
        If PriSupport.StySet.Count > 0 Then
            Dim PagOvr As Single = SupExtStrings.ToSingle(PriSupport.StySet("OvrSiz"))
            Dim PagWid As Single = SupExtStrings.ToSingle(PriSupport.StySet("PagWid"))
            Dim LinSpc As Single = SupExtStrings.ToSingle(PriSupport.StySet("LinSpc"))
            Dim TabSca As Single = SupExtStrings.ToSingle(PriSupport.StySet("TabScl"))
            Dim ImgInd As Single = SupExtStrings.ToSingle(PriSupport.StySet("ImgInd"))
            Dim ImgScl As Single = SupExtStrings.ToSingle(PriSupport.StySet("ImgScl"))
            Dim WrpAbl As Boolean = SupExtStrings.ToBoolean(PriSupport.StySet("WrpCol"))
            Dim WrpHgt As Single = SupExtStrings.ToSingle(PriSupport.StySet("WrpHgt"))
            Dim WrpGap As Single = SupExtStrings.ToSingle(PriSupport.StySet("WrpGap"))
            Dim OvrFnt As String = PriSupport.StySet("OvrFnt")
            Dim ColSca As Single = SupExtStrings.ToSingle(PriSupport.StySet("ColScl"))
            Dim WrdFnt As Single = SupExtStrings.ToSingle(PriSupport.StySet("WrdFnt"))

            ' Converts Word measurements in points to drawing units by the ratio of drawing text
            ' height to Word font size. For example, PagOvr 2.5 and WrdFnt 10 give 0.25, so a
            ' 72-point column becomes 18 units when ColScl is 1.
            Dim DefTabFac As Single = PagOvr / WrdFnt

            Dim WrkWrd As String = ""
            Dim ExpInd As Single = 0

            Dim CurSty As ObjectId = ObjectId.Null
            Dim TabDic As DBDictionary = ActDbs.TableStyleDictionaryId.GetObject(OpenMode.ForWrite)
            ' The Word2CAD table style is created only once per drawing, with title and header
            ' rows suppressed, text height PagOvr and cell margins of half that. It uses PagOvr as
            ' read from the settings, before any text-style override below changes it.
            If TabDic.Contains("Word2CAD") = False Then
                Dim TabSty As New TableStyle
                With TabSty
                    .IsTitleSuppressed = True
                    .IsHeaderSuppressed = True
                    .SetTextHeight(PagOvr, 1)
                    .HorizontalCellMargin = PagOvr * 0.5
                    .VerticalCellMargin = PagOvr * 0.5
                End With
                TabDic.SetAt("Word2CAD", TabSty)
                ActTrn.AddNewlyCreatedDBObject(TabSty, True)
            End If
            CurSty = TabDic("Word2CAD")

            Dim PagTxt As ObjectId = ActDbs.Textstyle
            StyleDictionary(ActDbs, False)
            ' When an override text style is named and loaded, MText uses that style, and the
            ' style's fixed TextSize, when it is above zero, replaces PagOvr as the text height.
            ' When the style is missing a message is echoed and OvrFnt is cleared, so Word's own
            ' fonts are kept.
            If SupExtStrings.IsValid(OvrFnt) Then
                If StyleList(ActDbs, False).Contains(OvrFnt) Then
                    PagTxt = CType(ActDbs.TextStyleTableId.GetObject(OpenMode.ForRead), TextStyleTable)(OvrFnt)
                    Dim TxtSty As TextStyleTableRecord = PagTxt.GetObject(OpenMode.ForRead)
                    If TxtSty.TextSize > 0 Then
                        PagOvr = TxtSty.TextSize
                    End If
                    PagTxt = TxtSty.ObjectId
                Else
                    EchoString(ActEdt(), "DS> Designated Text Style Not Loaded !!!", True)
                    OvrFnt = ""
                End If
            End If

            Dim RtfTmp As String = Path.GetTempPath & "Word2CAD.rtf"
            Dim RtfLst As New List(Of String)

            ' The old temp file is deleted first, so the File.Exists check below can only find
            ' what this export wrote.
            File.Delete(RtfTmp)

            ' With the TogApp registry default on, the Word window is brought to the front before
            ' the export and the CAD window afterward.
            If SupExtRegistry.RegGetValue("WD2CAD", "Defaults", "TogApp", False) = True AndAlso _WrdVis Then
                AppActivate(_WrdApp.Caption)
            End If

            ' Word 12 and later export the selected range straight to RTF with ExportFragment.
            ' Earlier versions copy the range into a new hidden document, save that as RTF and
            ' close it without saving.
            If _WrdApp.Version >= 12 Then
                _WrdApp.Selection.Range.ExportFragment(RtfTmp, 6)
            Else
                Dim DtaDoc As Object = Nothing
                _WrdApp.Selection.Range().Copy()
                DtaDoc = _WrdApp.Documents.Add(, , , False)
                DtaDoc.Content.Paste()
                DtaDoc.SaveAs(RtfTmp, 6)
                DtaDoc.Characters(1).Copy()
                DtaDoc.Close(False, False)
                DtaDoc = Nothing
            End If

            If SupExtRegistry.RegGetValue("WD2CAD", "Defaults", "TogApp", False) = True Then
                AppActivate(Caption(ActEdt()))
            End If

            If File.Exists(RtfTmp) Then
                Using RtfCom As New RichTextBox
                    RtfCom.LoadFile(RtfTmp)
                    ' An all-caps selection is upper-cased a letter at a time: the capital is
                    ' put in just after the letter, whose formatting it takes, and the letter is
                    ' removed, so that the formatting, tables and pictures stay.
                    If _WrdApp.Selection.Range.Font.AllCaps = True Then
                        Dim CapTxt As String = RtfCom.Text
                        For ChrIdx = 0 To CapTxt.Length - 1
                            If Char.IsLower(CapTxt(ChrIdx)) Then
                                RtfCom.Select(ChrIdx + 1, 0)
                                RtfCom.SelectedText = Char.ToUpper(CapTxt(ChrIdx))
                                RtfCom.Select(ChrIdx, 1)
                                RtfCom.SelectedText = ""
                            End If
                        Next
                    End If
                    ' The text is cut into lines and each line's RTF is kept as one fragment;
                    ' empty lines become "\par". The start offset moves by the line length plus
                    ' one for the line break. For lines "ab", "" and "cde" the selections are
                    ' (0,2), none, then (4,3).
                    If RtfCom.TextLength > 0 Then
                        Dim CurStp As Integer = 0
                        For TxtLin = 0 To RtfCom.Lines.Length - 1
                            Dim LinLen As Integer = RtfCom.Lines(TxtLin).Length
                            If LinLen > 0 Then
                                RtfCom.Select(CurStp, LinLen)
                                RtfLst.Add(RtfCom.SelectedRtf.Replace("Normal;", ""))
                            Else
                                RtfLst.Add("\par")
                            End If
                            CurStp += LinLen + 1
                        Next
                    End If
                End Using
            End If
            ' The temp RTF file is left on disk while a debugger is attached.
            If System.Diagnostics.Debugger.IsAttached = False Then File.Delete(RtfTmp)

            If RtfLst.Count > 0 Then
                Dim BlkRec As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)
                ' The block is emptied only once there is something to put in it.
                EmptyContents(BlkRec, Nothing)

                Dim RowIdx As Integer = 0, TabIdx As Integer = 0
                ' The selected range is kept here because reading merged cells below moves the
                ' selection. SelRow is the row where the selection starts when that is inside a
                ' table (Information 13 gives -1 outside a table).
                Dim SelRng = _WrdApp.Selection.Range
                Dim SelRow As Integer = _WrdApp.Selection.Information(13)

                ' Cell lines that follow one another form one table. The n-th such block is read
                ' from SelRng.Tables(n), the n-th table of the selected range.
                While RowIdx < RtfLst.Count
                    ' Each fragment takes one of three paths, chosen in this order: a table row
                    ' (contains \cell), a picture (contains \pict), or text. The table path
                    ' consumes all the consecutive row fragments at once.
                    WrkWrd = RtfLst(RowIdx)
                    If WrkWrd.Contains("\cell") Then
                        ' TabCon gets, for each consecutive row fragment, the \cell count that
                        ' WordOccurs returns. That count decides below whether a row sets column
                        ' widths or is merged across the table.
                        Dim BegIdx As Integer = RowIdx, EndIdx As Integer = -1, TabCon As New List(Of Integer)
                        For ChkIdx = BegIdx To RtfLst.Count - 1
                            If RtfLst(ChkIdx).Contains("\cell") Then
                                TabCon.Add(WordOccurs(RtfLst(ChkIdx), "\cell"))
                            Else
                                EndIdx = ChkIdx - 1
                                Exit For
                            End If
                        Next
                        ' When the row fragments run to the end of the list, no terminating line
                        ' was found and the last fragment ends the table.
                        If EndIdx = -1 Then EndIdx = RtfLst.Count - 1

                        If EndIdx > -1 Then
                            PosVer -= LinSpc
                            TabIdx += 1

                            Dim DtaTbl = SelRng.Tables(TabIdx)
                            ' The cell lines hold only the selected rows: a first table that the
                            ' selection enters part way down starts at Word row RowOfs + 1.
                            Dim RowOfs As Integer = If(TabIdx = 1 AndAlso SelRow > 1, SelRow - 1, 0)
                            Dim RowCnt As Integer = TabCon.Count
                            Dim ColCnt As Integer = DtaTbl.Columns.Count

                            Dim ColWid As New List(Of Double)
                            AddValues(ColWid, ColCnt, 0.0)

                            ' The table's left indent, scaled to drawing units, becomes its
                            ' horizontal offset and is remembered in ExpInd. When Word reports
                            ' 9999999 or more, the previous table's offset is reused.
                            Dim TabCol As Single = ExpInd
                            If DtaTbl.Rows.LeftIndent < 9999999.0F Then
                                TabCol = DtaTbl.Rows.LeftIndent * DefTabFac
                                ExpInd = TabCol
                            End If

                            ' Only rows whose cell count equals the column count give widths, and
                            ' each column keeps its widest cell. Cells that Word cannot address
                            ' because of merging throw, and those exceptions are ignored.
                            For ChkRow = 0 To RowCnt - 1
                                If TabCon(ChkRow) = ColCnt Then
                                    For ChkCol = 0 To DtaTbl.Columns.Count - 1
                                        Try
                                            Dim CelWid As Single = DtaTbl.Cell(RowOfs + ChkRow + 1, ChkCol + 1).Width
                                            ColWid(ChkCol) = Math.Max(ColWid(ChkCol), CelWid)
                                        Catch eX As System.Exception
                                        End Try
                                    Next
                                End If
                            Next

                            Using TabWrk As New Table
                                TabWrk.Position = New Point3d(PosHor + TabCol, PosVer, 0.0)
                                TabWrk.SetDatabaseDefaults()
                                TabWrk.ColorIndex = 0
                                TabWrk.TableStyle = CurSty
                                ' The Table gets one row per row fragment and Word's column count.
                                TabWrk.SetSize(RowCnt, ColCnt)
                                ' The first two rows are given the _DATA cell style so that they
                                ' look like the rest of the table; the catch covers a table too
                                ' small for this.
                                Try
                                    TabWrk.Cells(0, -1).Style = "_DATA"
                                    TabWrk.Cells(1, -1).Style = "_DATA"
                                Catch eX As System.Exception
                                End Try

                                For ChkRow = 0 To RowCnt - 1
                                    ' A row with a single cell in Word is merged across the full
                                    ' width of the table.
                                    If TabCon(ChkRow) = 1 Then
                                        Dim TxtCel As CellRange = CellRange.Create(TabWrk, ChkRow, 0, ChkRow, ColCnt - 1)
                                        TabWrk.MergeCells(TxtCel)
                                    End If
                                Next

                                ' Column widths in drawing units are the widest Word cell times
                                ' ColScl times DefTabFac.
                                For ChkCol = 0 To ColCnt - 1
                                    TabWrk.Columns(ChkCol).Width = ColWid(ChkCol) * ColSca * DefTabFac
                                Next

                                For RowWrk = 1 To RowCnt
                                    Dim LstCel As Integer = 0
                                    For ColWrk = 1 To ColCnt
                                        Dim NxtCel As Integer = ColWrk

                                        Try
                                            ' Word's Cell(row, n) counts the cells actually
                                            ' present in the row, so after a merged cell ColWrk no
                                            ' longer matches the drawing column. LstCel and NxtCel
                                            ' carry that shift.
                                            Dim CelPro = DtaTbl.Cell(RowOfs + RowWrk, ColWrk)
                                            Dim CelTxt As String = CelPro.Range.Text
                                            ' The last two characters of a Word cell's text are
                                            ' its end-of-cell mark and are dropped. A cell shorter
                                            ' than that throws and is skipped by the catch.
                                            ' Remaining paragraph breaks become MText \P codes.
                                            CelTxt = CelTxt.Substring(0, CelTxt.Length - 2)
                                            CelTxt = CelTxt.Replace(Chr(13), "\P")
                                            If SupExtStrings.IsValid(CelTxt) Then
                                                Dim TxtAli As Integer
                                                Dim CelAli As Integer

                                                ' In a table that is not uniform, each cell is
                                                ' selected to read its start and end rows
                                                ' (Information 13 and 14, less RowOfs, with the end
                                                ' capped at RowCnt). Its width is then compared with
                                                ' ColWid to find how many columns it spans.
                                                If DtaTbl.UniForm = False Then
                                                    CelPro.Select()
                                                    DoEvents()
                                                    Dim BegRow As Integer = _WrdApp.Selection.Information(13) - RowOfs
                                                    Dim EndRow As Integer = Math.Min(_WrdApp.Selection.Information(14) - RowOfs, RowCnt)
                                                    Dim WrkCnt As Integer = Math.Max(ColWrk, LstCel)
                                                    Dim MerLst As Integer = Math.Max(ColWrk, LstCel)
                                                    ' The text goes to the first column after an
                                                    ' earlier span in this row.
                                                    NxtCel = WrkCnt
                                                    Dim CelWid As Single = CelPro.Width
                                                    ' Worked example with ColWid 50, 50, 50. A 100-wide
                                                    ' cell at ColWrk 1 with LstCel 0 subtracts 50,
                                                    ' leaving 50, then 50, leaving zero, so MerLst is 2
                                                    ' and columns 1 to 2 are merged. LstCel becomes 3,
                                                    ' so the next Word cell, ColWrk 2, lands in column
                                                    ' 3. If the width overshoots and goes negative, the
                                                    ' span ends at that column and the start moves one
                                                    ' column right.
                                                    If CelWid > ColWid(ColWrk - 1) Then
                                                        For CelIdx = WrkCnt To ColCnt
                                                            CelWid -= ColWid(CelIdx - 1)
                                                            If SupGenDouble.FuzzEqual(CelWid, 0.0, 0.01) Then
                                                                MerLst = CelIdx
                                                                NxtCel = WrkCnt
                                                                Exit For
                                                            ElseIf CelWid < 0.0 Then
                                                                MerLst = CelIdx
                                                                WrkCnt += 1
                                                                NxtCel = WrkCnt
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If
                                                    ' A merge is made only when the cell covers more
                                                    ' than one row or more than one column; CellRange
                                                    ' indexes are zero-based.
                                                    If (EndRow > BegRow) OrElse (MerLst > WrkCnt) Then
                                                        If (EndRow <> BegRow) OrElse (MerLst <> WrkCnt) Then
                                                            Dim TxtCel As CellRange = CellRange.Create(TabWrk, BegRow - 1, WrkCnt - 1, EndRow - 1, MerLst - 1)
                                                            TabWrk.MergeCells(TxtCel)
                                                        End If
                                                    End If
                                                    LstCel = MerLst + 1
                                                    _SelMod = True
                                                End If

                                                ' Without an override style, the cell text is
                                                ' prefixed with an MText font code built from the
                                                ' Word font. For example, Arial bold and not italic
                                                ' gives "\fArial|b1|i0;".
                                                If SupExtStrings.IsInvalid(OvrFnt) Then
                                                    Dim TxtFnt = CelPro.Range.Font
                                                    Dim TxtExp As String = "\f" & TxtFnt.Name & "|b" & IIf(TxtFnt.Bold, 1, 0) & "|i" & IIf(TxtFnt.Italic, 1, 0) & ";"
                                                    TabWrk.Cells(RowWrk - 1, NxtCel - 1).TextString = TxtExp & CelTxt
                                                Else
                                                    TabWrk.Cells(RowWrk - 1, NxtCel - 1).TextString = CelTxt
                                                End If

                                                ' Word paragraph alignment 0, 1 and 2 chooses the
                                                ' left, center and right cell alignments. Vertical
                                                ' alignment 1 chooses middle, 3 chooses bottom, and
                                                ' 0 and 2 choose top.
                                                TxtAli = DtaTbl.Cell(RowOfs + RowWrk, ColWrk).Range.ParagraphFormat.Alignment
                                                CelAli = DtaTbl.Cell(RowOfs + RowWrk, ColWrk).VerticalAlignment
                                                Select Case TxtAli
                                                    Case 0
                                                        Select Case CelAli
                                                            Case 0, 2
                                                                TabWrk.Cells(RowWrk - 1, NxtCel - 1).Alignment = CellAlignment.TopLeft
                                                            Case 1
                                                                TabWrk.Cells(RowWrk - 1, NxtCel - 1).Alignment = CellAlignment.MiddleLeft
                                                            Case 3
                                                                TabWrk.Cells(RowWrk - 1, NxtCel - 1).Alignment = CellAlignment.BottomLeft
                                                        End Select
                                                    Case 1
                                                        Select Case CelAli
                                                            Case 0, 2
                                                                TabWrk.Cells(RowWrk - 1, NxtCel - 1).Alignment = CellAlignment.TopCenter
                                                            Case 1
                                                                TabWrk.Cells(RowWrk - 1, NxtCel - 1).Alignment = CellAlignment.MiddleCenter
                                                            Case 3
                                                                TabWrk.Cells(RowWrk - 1, NxtCel - 1).Alignment = CellAlignment.BottomCenter
                                                        End Select
                                                    Case 2
                                                        Select Case CelAli
                                                            Case 0, 2
                                                                TabWrk.Cells(RowWrk - 1, NxtCel - 1).Alignment = CellAlignment.TopRight
                                                            Case 1
                                                                TabWrk.Cells(RowWrk - 1, NxtCel - 1).Alignment = CellAlignment.MiddleRight
                                                            Case 3
                                                                TabWrk.Cells(RowWrk - 1, NxtCel - 1).Alignment = CellAlignment.BottomRight
                                                        End Select
                                                End Select
                                            End If
                                        Catch eX As System.Exception
                                        End Try
                                    Next
                                Next

                                ' The layout is generated before the table is added so that
                                ' TabWrk.Height is known for the wrap test and the advance below.
                                TabWrk.GenerateLayout()
                                BlkRec.AppendEntity(TabWrk)
                                ActTrn.AddNewlyCreatedDBObject(TabWrk, True)

                                ' When the table would pass WrpHgt below the top, it is moved
                                ' right by PagWid + WrpGap and up to y 0, and a new column starts
                                ' there. Example: PagWid 100, WrpGap 10, PosVer -280, height 30
                                ' and WrpHgt 300 give 310 > 300. The table moves by (110, 280),
                                ' PosHor becomes 110 and PosVer restarts at 0.
                                If WrpAbl AndAlso Math.Abs(PosVer) + TabWrk.Height > WrpHgt Then
                                    Dim NewPos As Point3d = New Point3d(PagWid + WrpGap, -PosVer, 0)
                                    Dim NewMov As Matrix3d = Matrix3d.Displacement(New Vector3d(NewPos.X, NewPos.Y, NewPos.Z))
                                    TabWrk.TransformBy(TabWrk.Ecs.PostMultiplyBy(NewMov))

                                    PosHor += PagWid + WrpGap
                                    PosVer = 0.0
                                End If

                                ' The next item goes below the table with half a line spacing of
                                ' gap.
                                PosVer -= TabWrk.Height
                                PosVer -= LinSpc * 0.5
                            End Using
                        End If
                        RowIdx = EndIdx + 1
                    ElseIf WrkWrd.Contains("\pict") Then
                        ' A picture fragment is loaded into a RichTextBox and copied, so the
                        ' clipboard holds the picture for the metafile read below. The clipboard
                        ' is cleared before and after, and the DoEvents calls pump messages
                        ' between the copy and the read.
                        System.Windows.Forms.Clipboard.Clear()
                        Using RichWrk As New RichTextBox
                            RichWrk.Rtf = WrkWrd
                            RichWrk.Refresh()
                            RichWrk.SelectAll()
                            RichWrk.Copy()
                        End Using

                        DoEvents()
                        DoEvents()

                        Dim TmpPic As System.Drawing.Image = ClipboardMetafileHelper.GetEnhMetafileFromClipboard(IntPtr.Zero)
                        If TmpPic IsNot Nothing Then
                            PosVer -= LinSpc * 0.75
                            ' The metafile is saved as a PNG file named from DwgPath and
                            ' DateTimeKey, loaded as an image definition and placed at the image
                            ' indent with scale ImgScl.
                            Dim PicSav As String = DwgPath(ActEdt) & DateTimeKey(Nothing) & ".png"
                            Dim PicPnt As Point3d = New Point3d(PosHor + ImgInd, PosVer, 0)
                            TmpPic.Save(PicSav, FormatByExt("PNG"))
                            Dim PicDef As RasterImageDef = ImageLoad(ActDbs, PicSav)
                            Dim PicVie As RasterImage = AddImage(BlkRec, PicDef, PicPnt, ImgScl)
                            PositionUpperLeft(PicVie)
                            ' After PositionUpperLeft, the next item goes below the image's bottom
                            ' edge with three quarters of a line spacing of gap.
                            PosVer = PicVie.GeometricExtents.MinPoint.Y
                            PosVer -= LinSpc * 0.75
                            ' The wrap test and move take the image's top, PicPnt; PosVer, already
                            ' below the image, moves up with it.
                            If WrpAbl AndAlso Math.Abs(PicPnt.Y) + PicVie.Height > WrpHgt Then
                                Dim NewPos As Point3d = New Point3d(PagWid + WrpGap, -PicPnt.Y, 0)
                                Dim NewMov As Matrix3d = Matrix3d.Displacement(New Vector3d(NewPos.X, NewPos.Y, NewPos.Z))
                                PicVie.TransformBy(PicVie.Ecs.PostMultiplyBy(NewMov))

                                PosHor += PagWid + WrpGap
                                PosVer += NewPos.Y
                            End If
                            TmpPic.Dispose()
                        End If
                        System.Windows.Forms.Clipboard.Clear()
                        RowIdx += 1
                    Else
                        ' Text fragments become MText with height PagOvr and width PagWid on layer
                        ' 0. An empty fragment ("\par") leaves Contents empty and only moves
                        ' PosVer down by two line spacings.
                        Using MTxt As New MText
                            MTxt.SetDatabaseDefaults()
                            MTxt.TextHeight = PagOvr
                            MTxt.Width = PagWid
                            MTxt.LayerId = ActDbs.LayerZero
                            MTxt.Location = New Point3d(PosHor, PosVer, 0)
                            If WrkWrd <> "\par" Then
                                MTxt.SetContentsRtf(WrkWrd)
                                MTxt.Contents = MTxt.Contents.Trim()
                                If MTxt.Contents.Length > 0 Then
                                    ' Outer braces around the converted contents are stripped.
                                    ' Then ",sm1.0" is inserted before the first semicolon, so
                                    ' "\pi-3,l3;text" becomes "\pi-3,l3,sm1.0;text".
                                    If MTxt.Contents.StartsWith("{") AndAlso MTxt.Contents.EndsWith("}") Then MTxt.Contents = MTxt.Contents.Substring(1, MTxt.Contents.Length - 2)
                                    Dim EndTyp As Integer = MTxt.Contents.IndexOf(";")
                                    MTxt.Contents = MTxt.Contents.Substring(0, EndTyp) & ",sm1.0" & MTxt.Contents.Substring(EndTyp)
                                    ' SupExtStrings.Remove is given the \H and ; delimiters of
                                    ' MText height codes, so that the TextHeight set above
                                    ' governs.
                                    MTxt.Contents = SupExtStrings.Remove(MTxt.Contents, "\H", ";", False)
                                End If
                            End If

                            If MTxt.Contents.Length > 0 Then
                                ' With a loaded override style, the \f font codes are passed to
                                ' Remove and the style is assigned instead.
                                If OvrFnt <> "" AndAlso PagTxt.IsValid Then
                                    MTxt.Contents = SupExtStrings.Remove(MTxt.Contents, "\f", ";", False)
                                    If PagTxt.IsValid Then MTxt.TextStyleId = PagTxt
                                End If

                                MTxt.ColorIndex = 0

                                ' The colour of the whole MText comes from the second entry of the
                                ' RTF colour table. For "{\colortbl ;\red255\green0\blue0;}", the
                                ' text between the first two semicolons is "red255\green0\blue0".
                                ' Split on backslashes, this gives 255, 0 and 0, and LookUpAci
                                ' turns that into the nearest index colour. Inline \C colour codes
                                ' are then passed to Remove.
                                If WrkWrd.Contains("colortbl") Then
                                    Dim ColSta As Integer = WrkWrd.IndexOf("{\colortbl")
                                    Dim ColEnd As Integer = WrkWrd.IndexOf("}", ColSta + 10)
                                    If ColSta > 0 AndAlso ColEnd > 0 Then
                                        Dim TabAci As String = WrkWrd.Substring(ColSta, ColEnd - ColSta + 1)
                                        ColSta = TabAci.IndexOf(";")
                                        ColEnd = TabAci.IndexOf(";", ColSta + 1)
                                        Dim TabCol As String = TabAci.Substring(ColSta + 2, ColEnd - ColSta - 2)
                                        Dim ColCpt As New List(Of String)(TabCol.Split("\"c))
                                        Dim ColRed As Byte = SupExtStrings.Remove(ColCpt(0), "red", "", False)
                                        Dim ColGrn As Byte = SupExtStrings.Remove(ColCpt(1), "green", "", False)
                                        Dim ColBlu As Byte = SupExtStrings.Remove(ColCpt(2), "blue", "", False)
                                        Dim CurCol As Short = Teigha.Colors.EntityColor.LookUpAci(ColRed, ColGrn, ColBlu)
                                        MTxt.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, CurCol)
                                        MTxt.Contents = SupExtStrings.Remove(MTxt.Contents, "\C", ";", False)
                                    End If
                                End If

                                ' With TabScl not 1, the leading indent and tab codes are scaled.
                                ' For "\pi-3,l3;" and TabScl 2, Mid gives "-3,l3", which becomes
                                ' "-6.0,l6.0". Entries starting "tr" are left as they are, and
                                ' only the first occurrence is replaced.
                                If TabSca <> 1 Then
                                    Dim MTxtStr As String = MTxt.Contents
                                    If MTxtStr.StartsWith("\pi-") Or MTxtStr.StartsWith("\pxi-") Then
                                        Dim TabPos As Integer = InStr(MTxtStr, ";")
                                        If TabPos > 0 Then
                                            Dim TabTyp As String = ""
                                            If MTxtStr.StartsWith("\pi-") Then
                                                TabTyp = Mid(MTxtStr, 4, TabPos - 4)
                                            ElseIf MTxtStr.StartsWith("\pxi-") Then
                                                TabTyp = Mid(MTxtStr, 5, TabPos - 5)
                                            End If
                                            Dim TabEle() As String = TabTyp.Split(","c)
                                            For EleIdx = 0 To TabEle.Length - 1
                                                If EleIdx = 0 Then
                                                    TabEle(EleIdx) = Format(CDbl(TabEle(EleIdx)) * TabSca, "0.0")
                                                ElseIf TabEle(EleIdx).StartsWith("l") Or TabEle(EleIdx).StartsWith("t") Then
                                                    If Not TabEle(EleIdx).StartsWith("tr") Then
                                                        Dim TabVal As String = ""
                                                        TabVal = SupExtStrings.Right(TabEle(EleIdx), Len(TabEle(EleIdx)) - 1, "")
                                                        If IsNumeric(TabVal) Then
                                                            TabVal = Format(CDbl(TabVal) * TabSca, "0.0")
                                                            TabEle(EleIdx) = Mid(TabEle(EleIdx), 1, 1) & TabVal
                                                        End If
                                                    End If
                                                End If
                                            Next
                                            Dim NewTab As String = Join(TabEle, ",")
                                            MTxtStr = Replace(MTxtStr, TabTyp, NewTab, 1, 1)
                                        End If
                                    ElseIf MTxtStr.StartsWith("\pl") Then
                                        Dim TabPos As Integer = InStr(MTxtStr, ";")
                                        If TabPos > 0 Then
                                            Dim TabVal As String = ""
                                            Dim TabLst As String = MTxtStr.Substring(2, TabPos - 3)
                                            Dim TabEle As New List(Of String)(TabLst.Split(","c))
                                            For EleIdx = 0 To TabEle.Count - 1
                                                Dim TabEnt As String = TabEle(EleIdx)
                                                Dim TabSiz As String = TabEnt.Substring(1)
                                                If Not TabEnt.StartsWith("sm") AndAlso IsNumeric(TabSiz) Then
                                                    If EleIdx = 0 Then
                                                        TabSiz = Format(CDbl(TabSiz) * TabSca, "0.00000")
                                                    Else
                                                        TabSiz = Format(CDbl(TabSiz) * TabSca * 1.2, "0.00000")
                                                    End If
                                                End If
                                                TabVal &= IIf(TabVal.Length > 0, ",", "")
                                                TabVal &= TabEnt.Substring(0, 1) & TabSiz
                                            Next
                                            MTxtStr = Replace(MTxtStr, TabLst, TabVal, 1, 1)
                                        End If
                                    End If
                                    MTxt.Contents = MTxtStr
                                End If

                                BlkRec.AppendEntity(MTxt)
                                ActTrn.AddNewlyCreatedDBObject(MTxt, True)

                                ' This wraps the same way as tables, measured with ActualHeight,
                                ' so the MText is added to the block before the test.
                                If WrpAbl AndAlso Math.Abs(PosVer) + MTxt.ActualHeight > WrpHgt Then
                                    Dim NewPos As Point3d = New Point3d(PagWid + WrpGap, -PosVer, 0)
                                    Dim NewMov As Matrix3d = Matrix3d.Displacement(New Vector3d(NewPos.X, NewPos.Y, NewPos.Z))
                                    MTxt.TransformBy(MTxt.Ecs.PostMultiplyBy(NewMov))

                                    PosHor += PagWid + WrpGap
                                    PosVer = 0.0
                                End If

                                PosVer -= MTxt.ActualHeight
                                PosVer -= LinSpc * 0.5
                            Else
                                PosVer -= LinSpc * 2.0
                            End If
                        End Using
                        RowIdx += 1
                    End If
                End While

                RetFlg = True
            End If
        End If
        Return RetFlg
    End Function
    ''' <summary>
    ''' Reads the application's visibility through COM each time it is asked.
    ''' </summary>
    Public ReadOnly Property Visible() As Boolean
        Get
            Return _WrdApp.Visible
        End Get
    End Property
    Public Function FileName() As String
        Return _WrdApp.ActiveDocument.FullName
    End Function
    Public ReadOnly Property LastError() As String
        Get
            Return _LstErr
        End Get
    End Property
    Public Function Paragraphs() As Integer
        Return (_WrdApp.Selection.Paragraphs.Count)
    End Function
    ''' <summary>
    ''' Alerts are turned off only for the save, so Word raises no prompts, and turned back on
    ''' afterward.
    ''' </summary>
    Public Sub SaveFile()
        _WrdApp.DisplayAlerts = False
        _WrdApp.ActiveDocument.Save()
        _WrdApp.DisplayAlerts = True
    End Sub
    Public Sub SaveFileAs(ByVal FilNam As String)
        _WrdApp.DisplayAlerts = False
        _WrdApp.ActiveDocument.SaveAs(FilNam)
        _WrdApp.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' When a document with the same full path is already open (compared without regard to case),
    ''' it is activated. Otherwise the file is opened, read-only when SupGenSystem reports it in
    ''' use. Any exception makes the result False.
    ''' </summary>
    Public Function ShowOpen(ByVal FilNam As String) As Boolean
        Dim BegRet As Boolean = True
        Try
            Dim DocOpn As Boolean
            Dim WrdDOC = _WrdApp.Documents
            For DocNdx As Long = 1 To WrdDOC.Count
                If CStr(WrdDOC(DocNdx).FullName).ToUpper = FilNam.ToUpper Then
                    _WrdApp.Documents(DocNdx).Activate()
                    DocOpn = True
                    Exit For
                End If
            Next
            If DocOpn = False Then
                If SupGenSystem.FileInUse(FilNam) = False Then
                    _WrdApp.Documents.Open(FilNam)
                Else
                    _WrdApp.Documents.Open(FilNam, , True)
                End If
            End If
        Catch ex As System.Exception
            BegRet = False
        Finally
        End Try
        Return BegRet
    End Function
    ''' <summary>
    ''' Selects the named bookmark in the active document and returns True. A missing bookmark
    ''' throws, echoes a message and returns False.
    ''' </summary>
    Public Function ShowRange(ByVal RngNam As String) As Boolean
        Dim LstRet As Boolean = False
        Try
            _WrdApp.ActiveDocument.Bookmarks(RngNam).Select()
            LstRet = True
        Catch
            EchoString(ActEdt, "DS> Bookmark (" & RngNam & ") Not Found !!!", True)
        Finally
        End Try
        Return LstRet
    End Function
    Public Property WordOpened() As Boolean
        Get
            Return _WrdOpn
        End Get
        Set(ByVal value As Boolean)
            _WrdOpn = value
        End Set
    End Property
#End Region
''' <summary>
''' Runs its cleanup only once. It collapses a selection moved by merged-cell reading and quits Word
''' only when _WrdOpn says this instance started it. It then releases the COM object and collects
''' twice around waiting for finalizers, so the runtime drops its references to Word.
''' </summary>
Protected Overridable Sub Dispose(ByVal Disposing As Boolean)
  If Not Me._Disposed Then
    If Disposing Then
        If _SelMod = True Then _WrdApp.Selection.Collapse(Direction:=1)
        If _WrdOpn = True Then
            _WrdApp.DisplayAlerts = False
            _WrdApp.Quit()
        End If
        If _WrdApp IsNot Nothing Then Marshal.ReleaseComObject(_WrdApp)
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()
        System.GC.Collect()
        _WrdOpn = False
        _WrdApp = Nothing
    End If
  End If
  Me._Disposed = True
End Sub

#Region " IDisposable Support "
  ' This code added by Visual Basic to correctly implement the disposable pattern.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal Disposing As Boolean) above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
