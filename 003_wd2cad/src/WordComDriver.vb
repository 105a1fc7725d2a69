Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Word COM driver
'''
''' EXAMPLE
''' Dim O As New WordComDriver
''' O.BookmarkName="Area1"
''' O.AddTable(Tbl)
''' </summary>
''' <remarks></remarks>
Public Class WordComDriver
    Implements IDisposable
    Private InvLst As New List(Of String)(New String() {"and", "are", "as", "for", "not", "in", "is", "it", "of", "on", "so", "or", "the", "to"})
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _LstErr As String = ""
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _SelMod As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _WrdApp As Object = Nothing
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _WrdVis As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _WrdOpn As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _Disposed As Boolean = False
    ''' <summary>
    ''' Activate Word window
    ''' </summary>
    ''' <remarks>Useful on selections to reactivate Word window</remarks>
    Public Sub Activate()
        If _WrdApp Is Nothing = False Then
            ' The Word window is found by its caption.
            AppActivate(_WrdApp.Caption)
        End If
    End Sub
    ''' <param name="WrkGrd">Data grid view</param>
    ''' <remarks></remarks>
    Public Sub AddGrid(ByVal WrkGrd As DataGridView)
        Try
            '
            ' Get current selection
            '
            Dim CurAnc As Object = _WrdApp.Selection.Range
            '
            ' Insert table
            '
            Dim CurTbl As Object = _WrdApp.ActiveDocument.Tables.Add(CurAnc, WrkGrd.RowCount, WrkGrd.ColumnCount, , 1)
            ' Line style 1 is a single line, used for inside and outside borders.
            CurTbl.Borders.InsideLineStyle = 1
            CurTbl.Borders.OutsideLineStyle = 1
            ' 
            ' Populate each cell
            ' Recall that Word table indices are 1-based
            '
            For RowCnt As Integer = 0 To WrkGrd.RowCount - 1
                For ColCnt As Integer = 0 To WrkGrd.ColumnCount - 1
                    ' A cell whose Value is Nothing, such as an empty one, gives an empty Word cell.
                    CurTbl.Cell(RowCnt + 1, ColCnt + 1).Range.Text = Convert.ToString(WrkGrd(ColCnt, RowCnt).Value)
                Next
            Next
            CurTbl.Columns.AutoFit()
        Catch ExcSav As Exception
            EchoString(ActEdt, ExcSav.ToString, True)
        End Try
    End Sub
    Public Sub AddMetafile(ByVal FilNam As String, ByVal VerScl As Double, ByVal HorScl As Double, ByVal RotAng As Double)
        Dim CurAnc As Object = _WrdApp.Selection.Range
        Dim ImgOid As Object
        _WrdApp.ScreenUpdating = False
        Try
            ' An angle of 0 inserts an inline picture. Otherwise a floating shape is used so Rotation
            ' can be set, then it is converted to inline.
            If RotAng = 0 Then
                ImgOid = _WrdApp.ActiveDocument.InlineShapes.AddPicture(FilNam, False, True, CurAnc)
                With ImgOid
                    ' The alternative text records the drawing's path.
                    .AlternativeText = FullName(ActEdt)
                    .Width *= HorScl
                    .Height *= VerScl
                End With
            Else
                ImgOid = _WrdApp.ActiveDocument.Shapes.AddPicture(FilNam, False, True, , , , , CurAnc)
                With ImgOid
                    .AlternativeText = FullName(ActEdt)
                    .Rotation = RotAng
                    .ConvertToInlineShape 'Fix the height as well
                    ' Scaling is applied after the conversion so it acts on the inline size.
                    .Width *= HorScl
                    .Height *= VerScl
                End With
            End If
        Finally
            ' Screen updating is turned back on even when the insert fails.
            _WrdApp.ScreenUpdating = True
        End Try
    End Sub
    ''' <param name="WrkTbl">A .Net Table</param>
    ''' <remarks></remarks>
    Public Sub AddTable(ByVal WrkTbl As DataTable)
        Try
            '
            ' Get current selection
            '
            Dim CurAnc As Object = _WrdApp.Selection.Range
            '
            ' Insert table
            '
            Dim CurTbl As Object = _WrdApp.ActiveDocument.Tables.Add(CurAnc, WrkTbl.Rows.Count + 1, WrkTbl.Columns.Count, , 1)
            CurTbl.Borders.InsideLineStyle = 1
            CurTbl.Borders.OutsideLineStyle = 1
            ' 
            ' Populate each cell
            ' Recall that Word table indices are 1-based
            '
            For ColCnt As Integer = 0 To WrkTbl.Columns.Count - 1
                CurTbl.Cell(1, ColCnt + 1).Range.Text = WrkTbl.Columns(ColCnt).ColumnName.ToString
                '
                ' Add bolding for headers
                '
                CurTbl.Cell(1, ColCnt + 1).Range.Font.Bold = True
            Next
            For RowCnt As Integer = 0 To WrkTbl.Rows.Count - 1
                For ColCnt As Integer = 0 To WrkTbl.Columns.Count - 1
                    CurTbl.Cell(RowCnt + 2, ColCnt + 1).Range.Text = WrkTbl.Rows(RowCnt).Item(ColCnt).ToString
                Next
            Next
            CurTbl.Columns.AutoFit()
        Catch ExcSav As Exception
            EchoString(ActEdt, ExcSav.ToString, True)
        End Try
    End Sub
    ''' <value>Bookmark name</value>
    ''' <remarks></remarks>
    Public WriteOnly Property BookmarkName As String
        Set(ByVal RngNam As String)
            Try
                ' The bookmark covers the current selection. Any failure is ignored.
                _WrdApp.ActiveDocument.Bookmarks.Add(RngNam, _WrdApp.Selection)
            Catch Exc As Exception
            End Try
        End Set
    End Property
    ''' <remarks></remarks>
    Public Function CheckSelection() As Boolean
        ' When exactly one paragraph is selected, the whole document is selected and True is
        ' returned. Otherwise the selection is unchanged and the result is False.
        CheckSelection = False
        '
        ' Ensure only one paragraph is selected
        '
        If _WrdApp.Selection.Paragraphs.Count = 1 Then
            _WrdApp.ActiveDocument.Select()
            CheckSelection = True
        End If
    End Function
    ''' <remarks></remarks>
    Public Function Connected() As Boolean
        ' False when the constructor could not attach to or start an application.
        Return Not (_WrdApp Is Nothing)
    End Function
    ''' <param name="BlkOid">Destination block</param>
    ''' <remarks>
    ''' There is no substitute for manually adjusting the cell formats for string precision
    ''' Given the small differences in font distributions for Word and AutoCAD we simply 
    ''' control for this through empirical adjustments prior to instance.
    ''' The wrap column feature was added in December 2016.  However, the scaling
    ''' is set by the first paragraph -- i.e. NOT by every paragraph.  This was lifted directly
    ''' from the corresponding Excel wrap column feature without modifications.  Accordingly, it is 
    ''' likely to apply lower scaling to n-p or final columns as these generally have higher concentrations 
    ''' of narrative text.  For now this is acceptable and also the wrap cells are to be examined carefully
    ''' by analyst for corrective action.
    ''' The key variables -- scale, wrap column, and pad ratio -- may be easily modified per each view
    ''' special region (VSR) dictionary. I have not enabled this feature in a UI. All that is necessary
    ''' would be one or more entries in the UI dialog.
    ''' </remarks>
    Public Function SelectionToBlock(ByVal BlkOid As ObjectId) As Boolean
        ' If StySet is empty, nothing is read or created and the result stays False.
        SelectionToBlock = False
        If StySet.Count > 0 Then
            Dim WrdSze As Single = ToSingle(StySet("OvrSiz"))
            Dim WrdWid As Single = ToSingle(StySet("PagWid"))
            Dim LinSpc As Single = ToSingle(StySet("LinSpc"))
            Dim TabScl As Single = ToSingle(StySet("TabScl"))
            Dim ImgInd As Single = ToSingle(StySet("ImgInd"))
            Dim ImgScl As Single = ToSingle(StySet("ImgScl"))
            Dim WrpCol As Boolean = ToBoolean(StySet("WrpCol"))
            Dim WrpHgt As Single = ToSingle(StySet("WrpHgt"))
            Dim WrpGap As Single = ToSingle(StySet("WrpGap"))
            '
            ' Wrd style specs
            '
            Dim WrdStyNam As String = StySet("OvrFnt")
            Dim WrdScl As Single = ToSingle(StySet("ColScl"))
            Dim WrdFnt As Single = ToSingle(StySet("WrdFnt"))
            ' ColFac converts Word points to drawing units, for example OvrSiz 2.5 and WrdFnt 10
            ' give 0.25. It is fixed here, so a text size taken from a designated style below does
            ' not change it.
            Dim ColFac As Single = WrdSze / WrdFnt
            Dim TblLft As Single = 0.0
            Dim CurSty As ObjectId = ObjectId.Null
            Dim OrdLft As Double
            Dim Ofs As Double
            '-----------------------------------------------------------------------------------------------
            ' Create table style with top 0.0 line color
            ' This is mandatory in AutoCAD when one object
            ' (table) has more than one color segment
            ' Otherwise one is forced to add as many (rows+1)
            ' x (cols + 1) new table style objects to the
            ' manager as uncommon intersecting lines exist
            '-----------------------------------------------------------------------------------------------
            Dim TblStyId As ObjectId = ActDbs.TableStyleDictionaryId
            Dim TblStyDct As DBDictionary = TblStyId.GetObject(OpenMode.ForWrite)
            ' The table style is created only once per drawing. Later runs reuse it with its
            ' original text height and margins, even if OvrSiz has changed.
            If Not TblStyDct.Contains("Word2CAD") Then
                Dim ClrStySet As New TableStyle
                With ClrStySet
                    .IsTitleSuppressed = True
                    .IsHeaderSuppressed = True
                    .SetTextHeight(WrdSze, 1)
                    .HorizontalCellMargin = WrdSze * 0.5 'As before
                    '
                    ' Offset top line at table top so only 2 style keys are required
                    ' This then permits unions of headers to be inserted
                    '
                    .VerticalCellMargin = WrdSze * 0.5
                End With
                TblStyDct.SetAt("Word2CAD", ClrStySet)
                ActTrn.AddNewlyCreatedDBObject(ClrStySet, True)
            End If
            CurSty = TblStyDct("Word2CAD")
            Dim DsrFnt As ObjectId = ActDbs.Textstyle
            Dim StyDct As Dictionary(Of String, ObjectId) = StyleDictionary(ActDbs, False)
            '-----------------------------------------------------------------------------------------------
            ' Hardwire the text style ID and height
            ' Then set the base text style for the table
            '-----------------------------------------------------------------------------------------------
            If IsValid(WrdStyNam) Then
                ' If the named style is not loaded, WrdStyNam is cleared. Cells and paragraphs
                ' then keep their own font codes.
                If StyleList(ActDbs, False).Contains(WrdStyNam) Then
                    Dim CadTxt As TextStyleTable = ActDbs.TextStyleTableId.GetObject(OpenMode.ForRead)
                    Dim AcdTxt As TextStyleTableRecord = CadTxt(WrdStyNam).GetObject(OpenMode.ForRead)
                    If AcdTxt.TextSize > 0.0 Then
                        WrdSze = AcdTxt.TextSize
                    End If
                    DsrFnt = AcdTxt.ObjectId
                Else
                    EchoString(ActEdt, "DS> Designated Text Style Not Loaded !!!", True)
                    WrdStyNam = ""
                End If
            End If
            Dim RtfFnm As String = String.Concat(System.IO.Path.GetTempPath, "Word2CAD.rtf")
            Dim RawLst As New List(Of String)
            ' Any old export is removed first, so the Exists test below reflects only this run.
            ' File.Delete does not fail when the file is absent.
            System.IO.File.Delete(RtfFnm)
            ' The TogApp registry default controls focus switching. Word is brought forward only
            ' if this driver was created visible.
            If RegGetValue("WD2CAD", "Defaults", "TogApp", False) = True AndAlso _WrdVis = True Then AppActivate(_WrdApp.Caption)
            ' Word 12 and later export the selection directly as RTF (6). Older versions paste it
            ' into a hidden temporary document and save that instead.
            If _WrdApp.Version >= 12 Then
                _WrdApp.Selection.Range.ExportFragment(RtfFnm, 6)       'wdFormatRTF
            Else
                Dim NewDoc As Object = Nothing
                _WrdApp.Selection.Range.Copy()
                NewDoc = _WrdApp.Documents.Add(, , , False)
                NewDoc.Content.Paste()
                NewDoc.SaveAs(RtfFnm, 6)    'wdFormatRTF
                ' This leaves only one character on the clipboard before the temporary document
                ' closes unsaved.
                NewDoc.Characters(1).Copy()
                NewDoc.Close(False, False)
                NewDoc = Nothing
            End If
            If RegGetValue("WD2CAD", "Defaults", "TogApp", False) = True Then AppActivate(ActEdt.Caption)
            '
            ' Read RTF into rich text box control
            ' Checking for all caps format in source
            '
            If System.IO.File.Exists(RtfFnm) = True Then
                Dim RtfCtl As New RichTextBox
                Try
                    RtfCtl.LoadFile(RtfFnm)
                    ' All caps is a display format that is not stored in the text, so the text is
                    ' upper-cased here to match what Word shows, a letter at a time: the capital is
                    ' put in just after the letter, whose formatting it takes, and the letter is
                    ' removed, so that the formatting, tables and pictures stay.
                    If _WrdApp.Selection.Range.Font.AllCaps = True Then
                        Dim CapTxt As String = RtfCtl.Text
                        For ChrIdx As Integer = 0 To CapTxt.Length - 1
                            If Char.IsLower(CapTxt(ChrIdx)) Then
                                RtfCtl.Select(ChrIdx + 1, 0)
                                RtfCtl.SelectedText = Char.ToUpper(CapTxt(ChrIdx))
                                RtfCtl.Select(ChrIdx, 1)
                                RtfCtl.SelectedText = ""
                            End If
                        Next
                    End If
                    If RtfCtl.TextLength > 0 Then
                        '
                        ' The RTF control does not allow assignment of Rtf to each line
                        ' via .Lines property. Accordingly, one must resort to the older-style
                        ' iterate through each line in control to acquire the SelectedRtf property
                        ' (whose length is offset by null-terminated string \par).
                        '
                        Dim CurStp As Integer = 0
                        Dim LinTxt As String
                        Dim LinLen As Integer
                        ' CurStp is the character offset of each line. The control separates lines
                        ' with one character, hence +1: lines "ab", "" and "cde" start at 0, 3 and
                        ' 4. Empty lines become a "\par" marker.
                        For LinCnt As Integer = 0 To (RtfCtl.Lines.Length - 1)
                            LinTxt = RtfCtl.Lines(LinCnt)
                            LinLen = LinTxt.Length
                            If LinLen > 0 Then
                                RtfCtl.Select(CurStp, LinLen)
                                ' The "Normal;" style name is removed from each fragment's RTF
                                ' before it is passed to MText.
                                RawLst.Add(RtfCtl.SelectedRtf.Replace("Normal;", ""))
                            Else
                                RawLst.Add("\par")
                            End If
                            CurStp += (LinLen + 1)
                        Next
                    End If
                Finally
                    If RtfCtl Is Nothing = False Then RtfCtl.Dispose()
                End Try
            End If
            '
            ' Remove raw tempfile
            '
            If Debugger.IsAttached = False Then System.IO.File.Delete(RtfFnm)
            '
            ' Extract fragments to process
            '
            If RawLst.Count > 0 Then
                Dim BlkRec As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)
                ' The block is emptied first, so each run replaces the earlier contents.
                EmptyContents(BlkRec, Nothing)
                Dim LinCnt As Integer = 0
                Dim TblCnt As Integer = 0
                ' Tables are read from the selected range, kept here because reading merged cells
                ' below moves the selection. SelRow is the row where the selection starts when that
                ' is inside a table (Information 13 gives -1 outside a table).
                Dim SelRng As Object = _WrdApp.Selection.Range
                Dim SelRow As Integer = _WrdApp.Selection.Information(13)    'wdStartOfRangeRowNumber
                While (LinCnt < RawLst.Count)
                    Dim LinTxt As String = RawLst(LinCnt)
                    ' Consecutive RTF lines that contain \cell form one table. TblLen holds the
                    ' \cell count of each line, one entry per Word row, and later steps index it
                    ' by row number.
                    If LinTxt.Contains("\cell") Then
                        Dim TblSrc As Integer = LinCnt
                        Dim TblEnd As Integer = -1
                        Dim TblLen As New List(Of Integer)
                        For CelCnt As Integer = TblSrc To RawLst.Count - 1
                            If RawLst(CelCnt).Contains("\cell") Then
                                TblLen.Add(WordOccurs(RawLst(CelCnt), "\cell"))
                            Else
                                TblEnd = CelCnt - 1
                                Exit For
                            End If
                        Next
                        ' A table that runs to the last line ends at the end of the list.
                        If TblEnd = -1 Then TblEnd = RawLst.Count - 1
                        If TblEnd > -1 Then
                            ' A line space is left above each table.
                            Ofs -= LinSpc
                            TblCnt += 1
                            ' The Nth table found in the fragment is the Nth table of the selected
                            ' range. The fragment holds only the selected rows: a first table that the
                            ' selection enters part way down starts at Word row RowOfs + 1.
                            Dim WrdTbl As Object = SelRng.Tables(TblCnt)
                            Dim RowOfs As Integer = If(TblCnt = 1 AndAlso SelRow > 1, SelRow - 1, 0)
                            Dim TblRws As Integer = TblLen.Count
                            Dim TblCls As Integer = WrdTbl.Columns.Count
                            Dim ColWid As New List(Of Double)
                            AddValues(ColWid, TblCls, 0.0)
                            Dim TblWid As Single = TblLft
                            ' 9999999 is Word's undefined value, returned when rows have different
                            ' indents. In that case the indent of the previous table, kept in
                            ' TblLft, is reused.
                            If WrdTbl.Rows.LeftIndent < 9999999.0 Then
                                TblWid = WrdTbl.Rows.LeftIndent * ColFac
                                TblLft = TblWid
                            End If
                            For RowCnt As Integer = 0 To TblRws - 1
                                ' Only rows with one \cell per column add to the column widths, so
                                ' merged or spanning rows do not widen single columns.
                                If TblLen(RowCnt) = TblCls Then
                                    For ColCnt As Integer = 0 To WrdTbl.Columns.Count - 1
                                        Try
                                            Dim ColAtr As Single = WrdTbl.Cell(RowOfs + RowCnt + 1, ColCnt + 1).Width
                                            ColWid(ColCnt) = Math.Max(ColWid(ColCnt), ColAtr)
                                        Catch Exc As Exception

                                        End Try
                                    Next
                                End If
                            Next
                            Dim TblGrd As New Table
                            Try
                                With TblGrd
                                    .Position = New Point3d(OrdLft + TblWid, Ofs, 0.0)
                                    .SetDatabaseDefaults()
                                    ' Colour index 0 is ByBlock, so the table follows the colour
                                    ' of the block reference.
                                    .ColorIndex = 0
                                    .TableStyle = CurSty
                                    .SetSize(TblRws, TblCls)
                                    '
                                    ' We must specify two for the style between:
                                    ' Header rows (nonrandom data) and
                                    ' Begin-end data rows
                                    '
                                    Try
                                        ' The first two rows get the "_DATA" cell style. A failure
                                        ' here is ignored.
                                        .Cells(0, -1).Style = "_DATA"
                                        .Cells(1, -1).Style = "_DATA"
                                    Catch ExcPrp As Exception

                                    End Try
                                    '
                                    ' Merge header columns
                                    '
                                    For RowCnt As Integer = 0 To TblRws - 1 'As before 0 based
                                        ' A row with a single \cell is one merged header spanning
                                        ' every column.
                                        If TblLen(RowCnt) = 1 Then
                                            Dim CelRng As CellRange = CellRange.Create(TblGrd, RowCnt, 0, RowCnt, TblCls - 1)
                                            TblGrd.MergeCells(CelRng)
                                        End If
                                    Next
                                    '
                                    ' Adjust column widths recursively by sweeping across all rows
                                    ' in the table and selecting the max column width accumulated 
                                    ' related to the active table
                                    '
                                    For ColCnt As Integer = 0 To TblCls - 1
                                        ' Drawing width is the Word width times ColScl times
                                        ' ColFac. For example, 72 pt with ColScl 1.1 and ColFac
                                        ' 0.25 gives 19.8.
                                        TblGrd.Columns(ColCnt).Width = ColWid(ColCnt) * WrdScl * ColFac
                                    Next
                                    '
                                    ' Assignment of a string to a single grid cell implies that
                                    ' all other cells have an empty string.  Normally, this
                                    ' does not effect rendering of the corresponding table.  But,
                                    ' when the wrap column capability is enabled, the routine 
                                    ' subsequently splits tables into two nodes when the cumulative
                                    ' table height exceeds the prescribed maximum table height. When
                                    ' a single table is in fact two functioning tables (which is 
                                    ' true for Word as regards a wrap table), Microsoft Word presents
                                    ' two new anomalies that would be inconsistent with the source.
                                    '
                                    '       (1) Table autofit no longer applies to the second table portion
                                    '       (2) Instead, the column widths are then frozen internally
                                    '           by that portion.  Accordingly, an empty column composed
                                    '           of an empty string field(s).  Attempts to reassert
                                    '           the autofit state programmably are met with leaving
                                    '           behind a visible empty column.  While Microsoft is 
                                    '           aware of this anomaly, no proper resolution has so far been 
                                    '           accomplished.
                                    For RowCnt As Integer = 1 To TblRws
                                        Dim ColCnt As Integer = 0
                                        For CelCnt As Integer = 1 To TblCls
                                            Dim CelIdx As Integer = CelCnt
                                            Try
                                                Dim CelRng As Object = WrdTbl.Cell(RowOfs + RowCnt, CelCnt)
                                                Dim CelTxt As String = CelRng.Range.Text
                                                ' Word cell text ends with a paragraph mark plus an
                                                ' end-of-cell character, so the last two characters
                                                ' are dropped. The paragraph marks that remain
                                                ' become MText \P breaks.
                                                CelTxt = CelTxt.Substring(0, CelTxt.Length - 2)
                                                CelTxt = CelTxt.Replace(vbCr, "\P")
                                                '
                                                ' Replace the paragraph breaks
                                                ' with a newline per AutoCAD .SCR format \P 
                                                '
                                                If IsValid(CelTxt) Then
                                                    ' UniForm is False when rows differ in column count.
                                                    ' Only then is each cell selected so its start and
                                                    ' end row can be read through Information.
                                                    If WrdTbl.UniForm = False Then
                                                        CelRng.Select()
                                                        DoEvents()
                                                        Dim BegRow As Integer = _WrdApp.Selection.Information(13) - RowOfs    'wdStartOfRangeRowNumber
                                                        Dim EndRow As Integer = Math.Min(_WrdApp.Selection.Information(14) - RowOfs, TblRws)    'wdEndOfRangeRowNumber
                                                        ' ColCnt is one past the last column covered by the
                                                        ' previous merge in this row, so a later cell cannot
                                                        ' start inside an earlier span; its text goes there.
                                                        Dim WrkCnt As Integer = Math.Max(CelCnt, ColCnt)
                                                        Dim MerLst As Integer = Math.Max(CelCnt, ColCnt)
                                                        CelIdx = WrkCnt
                                                        '-------------------------------------------------------------------
                                                        ' Add a test for unmerged cells that are wider than normal
                                                        ' as inferred by the average column width
                                                        ' This occurs when Word just squeezes the values into adjacent
                                                        ' columns to avoid possible clipping. We want to present the 
                                                        ' likely adjacent columnar range so the user may
                                                        ' decide how to handle this anomaly.
                                                        '-------------------------------------------------------------------
                                                        Dim CelWid As Single = CelRng.Width
                                                        ' A cell wider than its column is treated as
                                                        ' spanning. Column widths are subtracted from the
                                                        ' start column onward. An exact fit ends the span
                                                        ' there; an overshoot ends it there and moves the
                                                        ' start one column right.
                                                        If CelWid > ColWid(CelCnt - 1) Then
                                                            For SrhCnt As Integer = WrkCnt To TblCls
                                                                CelWid -= ColWid(SrhCnt - 1)
                                                                If FuzzEqual(CelWid, 0.0, 0.01) Then
                                                                    MerLst = SrhCnt
                                                                    CelIdx = WrkCnt
                                                                    Exit For
                                                                ElseIf CelWid < 0.0 Then
                                                                    MerLst = SrhCnt
                                                                    WrkCnt += 1
                                                                    CelIdx = WrkCnt
                                                                    Exit For
                                                                End If
                                                            Next
                                                        End If
                                                        ' A merge happens only when the cell covers more
                                                        ' than one row or more than one column.
                                                        If (EndRow > BegRow) OrElse (MerLst > WrkCnt) Then
                                                            If (EndRow <> BegRow) OrElse (MerLst <> WrkCnt) Then
                                                                ' AutoCAD cell indices are 0-based and Word's are
                                                                ' 1-based, hence the -1 on every bound.
                                                                Dim CelRan As CellRange = CellRange.Create(TblGrd, BegRow - 1, WrkCnt - 1, EndRow - 1, MerLst - 1)
                                                                TblGrd.MergeCells(CelRan)
                                                            End If
                                                        End If
                                                        '-------------------------------------------------------------------------
                                                        ' Propagate selection change to calling routine
                                                        ' This allows a single return value from Function indicator but also 
                                                        ' retains change feedback to calling procedure
                                                        '-------------------------------------------------------------------------
                                                        ColCnt = MerLst + 1
                                                        ' Selecting cells moved the user's Word selection.
                                                        ' This flag makes Dispose collapse it again.
                                                        _SelMod = True
                                                    End If
                                                    If IsInvalid(WrdStyNam) Then
                                                        Dim CelFnt As Object = CelRng.Range.Font
                                                        ' With no designated text style, each cell carries
                                                        ' its own font code, for example "\fArial|b1|i0;".
                                                        Dim FntDsc As String =
                                                            "\f" & CelFnt.Name &
                                                            "|b" & IIf(CelFnt.Bold, 1, 0) &
                                                            "|i" & IIf(CelFnt.Italic, 1, 0) & ";"
                                                        TblGrd.Cells(RowCnt - 1, CelIdx - 1).TextString = FntDsc & CelTxt
                                                    Else
                                                        TblGrd.Cells(RowCnt - 1, CelIdx - 1).TextString = CelTxt
                                                    End If
                                                    Dim WrdAln As Integer = WrdTbl.Cell(RowOfs + RowCnt, CelCnt).Range.ParagraphFormat.Alignment
                                                    Dim VerAln As Integer = WrdTbl.Cell(RowOfs + RowCnt, CelCnt).VerticalAlignment
                                                    Select Case WrdAln
                                                        ' Justified paragraphs (3) and any other value fall
                                                        ' through and keep the alignment from the table
                                                        ' style.
                                                        Case 0      'wdAlignParagraphLeft
                                                            Select Case VerAln
                                                                Case 0, 2       'wdCellAlignVerticalTop
                                                                    TblGrd.Cells(RowCnt - 1, CelIdx - 1).Alignment = CellAlignment.TopLeft
                                                                Case 1          'wdCellAlignVerticalCenter
                                                                    TblGrd.Cells(RowCnt - 1, CelIdx - 1).Alignment = CellAlignment.MiddleLeft
                                                                Case 3          'wdCellAlignVerticalBottom
                                                                    TblGrd.Cells(RowCnt - 1, CelIdx - 1).Alignment = CellAlignment.BottomLeft
                                                            End Select
                                                        Case 1      'wdAlignParagraphCenter
                                                            Select Case VerAln
                                                                Case 0, 2       'wdCellAlignVerticalTop
                                                                    TblGrd.Cells(RowCnt - 1, CelIdx - 1).Alignment = CellAlignment.TopCenter
                                                                Case 1          'wdCellAlignVerticalCenter
                                                                    TblGrd.Cells(RowCnt - 1, CelIdx - 1).Alignment = CellAlignment.MiddleCenter
                                                                Case 3          'wdCellAlignVerticalBottom
                                                                    TblGrd.Cells(RowCnt - 1, CelIdx - 1).Alignment = CellAlignment.BottomCenter
                                                            End Select
                                                        Case 2 'wdAlignParagraphRight
                                                            Select Case VerAln
                                                                Case 0, 2       'wdCellAlignVerticalTop
                                                                    TblGrd.Cells(RowCnt - 1, CelIdx - 1).Alignment = CellAlignment.TopRight
                                                                Case 1          'wdCellAlignVerticalCenter
                                                                    TblGrd.Cells(RowCnt - 1, CelIdx - 1).Alignment = CellAlignment.MiddleRight
                                                                Case 3          'wdCellAlignVerticalBottom
                                                                    TblGrd.Cells(RowCnt - 1, CelIdx - 1).Alignment = CellAlignment.BottomRight
                                                            End Select
                                                    End Select
                                                End If
                                            Catch Exc As Exception

                                            End Try
                                        Next
                                    Next
                                End With
                                ' The layout must be generated before Height is read in the wrap
                                ' test below.
                                TblGrd.GenerateLayout()
                                BlkRec.AppendEntity(TblGrd)
                                ActTrn.AddNewlyCreatedDBObject(TblGrd, True)
                                '
                                ' Determine if tabular formats requires new page
                                '
                                If (WrpCol AndAlso (Math.Abs(Ofs) + TblGrd.Height > WrpHgt)) Then
                                    Dim MvePnt As New Point3d(WrdWid + WrpGap, 0.0 - Ofs, 0.0)
                                    Dim MveVec As New Vector3d(MvePnt.X, MvePnt.Y, MvePnt.Z)
                                    Dim MveMtx As Matrix3d = Matrix3d.Displacement(MveVec)
                                    TblGrd.TransformBy(TblGrd.Ecs.PostMultiplyBy(MveMtx))
                                    OrdLft += (WrdWid + WrpGap)
                                    Ofs = 0.0               ' Reset below with table offset
                                End If
                                ' Ofs always holds the Y of the next object's top. It is lowered
                                ' by the table height and then by half a line space.
                                Ofs -= TblGrd.Height
                                '
                                ' Add linespace after table
                                '
                                Ofs -= (LinSpc * 0.5)
                            Finally
                                ' Dispose only releases this managed wrapper; once
                                ' AddNewlyCreatedDBObject has run, the table already belongs to
                                ' the open transaction.
                                If Not TblGrd Is Nothing Then TblGrd.Dispose()
                            End Try
                        End If
                        LinCnt = TblEnd + 1
                    ElseIf LinTxt.Contains("\pict") Then
                        '
                        ' We need to reconstruct the metafile as a raster for AutoCAD and
                        ' add along word wrap column boundaries -- possibly split
                        '
                        Clipboard.Clear()
                        '
                        ' Reconstruct the raster from source
                        '
                        Dim RtfCtl As New RichTextBox
                        Try
                            RtfCtl.Rtf = LinTxt
                            RtfCtl.Refresh()
                            RtfCtl.SelectAll()
                            RtfCtl.Copy()
                        Finally
                            If RtfCtl Is Nothing = False Then RtfCtl.Dispose()
                        End Try
                        ' DoEvents lets pending messages run before the clipboard is read.
                        DoEvents()
                        DoEvents()
                        ' If no metafile is on the clipboard, the picture is skipped and Ofs is
                        ' left unchanged.
                        Dim BmpImg As System.Drawing.Image = ClipboardMetafileHelper.GetEnhMetafileFromClipboard(IntPtr.Zero)
                        If BmpImg Is Nothing = False Then
                            Ofs -= (LinSpc * 0.75)
                            Dim SrcDir As String = DwgPath(ActEdt)
                            Dim FilNam As String = DateTimeKey(Nothing)
                            ' The PNG is written next to the drawing under a name built from
                            ' DateTimeKey.
                            Dim PicSav As String = String.Concat(SrcDir, FilNam, ".png")
                            Dim InsPnt As New Point3d(OrdLft + ImgInd, Ofs, 0.0)
                            BmpImg.Save(PicSav, FormatByExt("PNG"))
                            Dim RasDef As RasterImageDef = ImageLoad(ActDbs, PicSav)
                            Dim RasRef As RasterImage = AddImage(BlkRec, RasDef, InsPnt, ImgScl)
                            PositionUpperLeft(RasRef)
                            ' After the upper-left placement, the next object starts below the
                            ' bottom of the image.
                            Ofs = RasRef.GeometricExtents.MinPoint.Y
                            Ofs -= (LinSpc * 0.75)
                            ' The wrap test and move take the image's top, InsPnt; Ofs, already
                            ' below the image, moves up with it.
                            If (WrpCol AndAlso (Math.Abs(InsPnt.Y) + RasRef.Height > WrpHgt)) Then
                                Dim MvePnt As New Point3d(WrdWid + WrpGap, 0.0 - InsPnt.Y, 0.0)
                                Dim MveVec As New Vector3d(MvePnt.X, MvePnt.Y, MvePnt.Z)
                                Dim MveMtx As Matrix3d = Matrix3d.Displacement(MveVec)
                                RasRef.TransformBy(RasRef.Ecs.PostMultiplyBy(MveMtx))
                                OrdLft += (WrdWid + WrpGap)
                                Ofs += MvePnt.Y
                            End If
                            BmpImg.Dispose()
                        End If
                        Clipboard.Clear()
                        LinCnt += 1
                    Else
                        '
                        ' Add each line as multiline text
                        '
                        Dim MTxObj As New MText
                        Try
                            With MTxObj
                                .SetDatabaseDefaults()
                                .TextHeight = WrdSze
                                .Width = WrdWid
                                .LayerId = ActDbs.LayerZero
                                .Location = New Point3d(OrdLft, Ofs, 0.0)
                                ' A "\par" marker produces no contents and takes the branch below,
                                ' which leaves a gap of two line spaces.
                                If LinTxt <> "\par" Then
                                    .SetContentsRtf(LinTxt)
                                    .Contents = .Contents.Trim
                                    If .Contents.Length > 0 Then
                                        ' A single enclosing pair of braces left by the RTF
                                        ' conversion is stripped.
                                        If .Contents.StartsWith("{") AndAlso .Contents.EndsWith("}") Then
                                            .Contents = .Contents.Substring(1, .Contents.Length - 2)
                                        End If
                                        ' ",sm1.0" is inserted before the first ";" of the
                                        ' contents.
                                        Dim EndTyp As Integer = .Contents.IndexOf(";")
                                        .Contents = String.Concat(.Contents.Substring(0, EndTyp), ",sm1.0", .Contents.Substring(EndTyp))
                                        ' \H height codes are removed so that TextHeight applies
                                        ' to the whole paragraph.
                                        .Contents = Remove(.Contents, "\H", ";", False)
                                    End If
                                End If
                                If .Contents.Length > 0 Then
                                    If WrdStyNam <> "" AndAlso DsrFnt.IsValid = True Then
                                        ' When a designated style is loaded, the inline \f font
                                        ' codes are removed so the style's font governs.
                                        .Contents = Remove(.Contents, "\f", ";", False)
                                        If DsrFnt.IsValid = True Then .TextStyleId = DsrFnt
                                    End If
                                    .ColorIndex = 0
                                    If LinTxt.Contains("colortbl") Then
                                        '
                                        ' Alter color in content text
                                        '
                                        Dim ColBeg As Integer = LinTxt.IndexOf("{\colortbl")
                                        Dim ColEnd As Integer = LinTxt.IndexOf("}", ColBeg + 10)
                                        If (ColBeg > 0) AndAlso (ColEnd > 0) Then
                                            Dim ColSpc As String = LinTxt.Substring(ColBeg, ColEnd - ColBeg + 1)
                                            ColBeg = ColSpc.IndexOf(";")
                                            ColEnd = ColSpc.IndexOf(";", ColBeg + 1)
                                            ' The +2 skips the ";" and the leading backslash.
                                            ' Splitting on "\" then yields "red255", "green0" and
                                            ' "blue0", and removing the names leaves the byte
                                            ' values.
                                            Dim ColStr As String = ColSpc.Substring(ColBeg + 2, ColEnd - ColBeg - 2)
                                            Dim ColLst As New List(Of String)(ColStr.Split("\"))
                                            Dim RedVal As Byte = Remove(ColLst(0), "red", "", False)
                                            Dim GrnVal As Byte = Remove(ColLst(1), "green", "", False)
                                            Dim BluVal As Byte = Remove(ColLst(2), "blue", "", False)
                                            ' The RGB value is mapped to the nearest ACI index.
                                            ' The \C codes are then removed so the entity colour
                                            ' governs the whole paragraph.
                                            Dim AciVal As Short = Autodesk.AutoCAD.Colors.EntityColor.LookUpAci(RedVal, GrnVal, BluVal)
                                            .Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, AciVal)
                                            .Contents = Remove(.Contents, "\C", ";", False)
                                        End If
                                    End If
                                    '
                                    ' Reapply tab stop scaling
                                    '
                                    If TabScl <> 1 Then
                                        Dim CelStr As String = .Contents
                                        ' Tab scaling for "\pi-" and "\pxi-" codes. The first
                                        ' value and the l/t tab stops are scaled, and "tr" entries
                                        ' are kept. With TabScl 1.5, "\pi-2,l4,t8;" becomes
                                        ' "\pi-3.0,l6.0,t12.0;".
                                        If CelStr.StartsWith("\pi-") Or CelStr.StartsWith("\pxi-") Then
                                            Dim TabPos As Integer = InStr(CelStr, ";")
                                            If TabPos > 0 Then
                                                Dim TabPre As String = ""
                                                If CelStr.StartsWith("\pi-") Then
                                                    TabPre = Mid(CelStr, 4, TabPos - 4)
                                                ElseIf CelStr.StartsWith("\pxi-") Then
                                                    TabPre = Mid(CelStr, 5, TabPos - 5)
                                                End If
                                                Dim CelArr As String() = TabPre.Split(",")
                                                For TabCnt As Integer = 0 To CelArr.Length - 1
                                                    Select Case TabCnt
                                                        Case 0
                                                            CelArr(TabCnt) = Format(CType(CelArr(TabCnt), Double) * TabScl, "0.0")
                                                        Case Else
                                                            If (CelArr(TabCnt).StartsWith("l") Or CelArr(TabCnt).StartsWith("t")) AndAlso Not CelArr(TabCnt).StartsWith("tr") Then

                                                                Dim TabNum As String = ""
                                                                TabNum = Right(CelArr(TabCnt), Len(CelArr(TabCnt)) - 1, "")
                                                                If IsNumeric(TabNum) = True Then
                                                                    TabNum = Format(CType(TabNum, Double) * TabScl, "0.0")
                                                                    CelArr(TabCnt) = Mid(CelArr(TabCnt), 1, 1) & TabNum
                                                                End If
                                                            End If
                                                    End Select
                                                Next
                                                Dim TabNew As String = Join(CelArr, ",")
                                                ' Only the first occurrence is replaced, so matching
                                                ' text later in the contents is left alone.
                                                CelStr = Replace(CelStr, TabPre, TabNew, 1, 1)
                                            End If
                                        ElseIf CelStr.StartsWith("\pl") Then
                                            Dim TabPos As Integer = InStr(CelStr, ";")
                                            If TabPos > 0 Then
                                                Dim TabNew As String = ""
                                                Dim TabPre As String = CelStr.Substring(2, TabPos - 3)
                                                Dim TabLst As New List(Of String)(TabPre.Split(","))
                                                For TabCnt As Integer = 0 To TabLst.Count - 1
                                                    Dim TabVal As String = TabLst(TabCnt)
                                                    Dim TabNum As String = TabVal.Substring(1)
                                                    If Not TabVal.StartsWith("sm") AndAlso IsNumeric(TabNum) = True Then
                                                        If TabCnt = 0 Then
                                                            TabNum = Format(CType(TabNum, Double) * TabScl, "0.00000")
                                                        Else
                                                            TabNum = Format(CType(TabNum, Double) * TabScl * 1.2, "0.00000")
                                                        End If
                                                    End If
                                                    TabNew &= IIf(TabNew.Length > 0, ",", "")
                                                    TabNew &= TabVal.Substring(0, 1) & TabNum
                                                Next
                                                CelStr = Replace(CelStr, TabPre, TabNew, 1, 1)
                                            End If
                                        End If
                                        .Contents = CelStr
                                    End If
                                    BlkRec.AppendEntity(MTxObj)
                                    ActTrn.AddNewlyCreatedDBObject(MTxObj, True)
                                    '
                                    ' Determine if tabular formats requires new page
                                    '
                                    If (WrpCol AndAlso (Math.Abs(Ofs) + .ActualHeight > WrpHgt)) Then
                                        Dim MvePnt As New Point3d(WrdWid + WrpGap, 0.0 - Ofs, 0.0)
                                        Dim MveVec As New Vector3d(MvePnt.X, MvePnt.Y, MvePnt.Z)
                                        Dim MveMtx As Matrix3d = Matrix3d.Displacement(MveVec)
                                        MTxObj.TransformBy(MTxObj.Ecs.PostMultiplyBy(MveMtx))
                                        OrdLft += (WrdWid + WrpGap)
                                        Ofs = 0.0               ' Reset below with table offset
                                    End If
                                    Ofs -= .ActualHeight
                                    '
                                    ' Add linespace after paragraph
                                    '
                                    Ofs -= (LinSpc * 0.5)
                                Else
                                    ' An empty paragraph adds a gap of twice LinSpc instead of
                                    ' creating an entity.
                                    Ofs -= (LinSpc * 2.0)
                                End If
                            End With
                        Finally
                            If Not MTxObj Is Nothing Then MTxObj.Dispose()
                        End Try
                        LinCnt += 1
                    End If
                End While
                ' True means at least one fragment was read from the selection, even if every
                ' fragment added nothing.
                SelectionToBlock = True
            End If
        End If
    End Function
    ''' <remarks></remarks>
    Public ReadOnly Property Visible As Boolean
        Get
            Return Me._WrdApp.Visible
        End Get
    End Property
    Public Function FileName() As String
        Return Me._WrdApp.ActiveDocument.FullName
    End Function
    Public ReadOnly Property LastError As String
        Get
            Return Me._LstErr
        End Get
    End Property
    ''' <param name="NewSes">Instance type</param>
    ''' <param name="ShoVis">Show visible state</param>
    ''' <remarks>
    ''' 0 attaches to the running Word, -1 starts Word with a new document,
    ''' -2 starts Word without a document, 1 attaches to Excel
    ''' </remarks>
    Public Sub New(Optional ByVal NewSes As Integer = 0, Optional ByVal ShoVis As Boolean = True)
        If NewSes = 1 Then
            Try
                ' NewSes 1 stores an Excel application in the same field, used later through late
                ' binding.
                _WrdApp = GetObject(Class:="Excel.Application")
            Catch ExcObj As Exception
                _WrdApp = CreateObject("Excel.Application", "")
                _WrdApp.Visible = ShoVis
            End Try
        Else
            Try
                ' False compares as 0, so this branch handles the default request to attach to a
                ' running Word.
                If NewSes = False Then
                    _WrdApp = Marshal.GetActiveObject("Word.Application")
                    _WrdOpn = False
                    _LstErr = ""
                ElseIf NewSes = -1 Then   ' User instance request
                    _WrdApp = CreateObject("Word.Application", "")
                    _WrdApp.Visible = ShoVis
                    _WrdApp.Documents.Add()
                    _WrdOpn = True
                    _LstErr = ""
                ElseIf NewSes = -2 Then   ' User instance request
                    _WrdApp = CreateObject("Word.Application", "")
                    _WrdApp.Visible = ShoVis
                    _WrdOpn = True
                    _LstErr = ""
                End If
            Catch ExcSav As Exception
                '
                ' Create a new Word process as a failsafe
                '
                If NewSes <> 0 Then
                    _WrdApp = CreateObject("Word.Application", "")
                    _WrdApp.Documents.Add()
                    _WrdApp.Visible = ShoVis
                    _WrdOpn = True
                    _LstErr = ""
                End If
                If _WrdApp Is Nothing = True Then _LstErr = ExcSav.ToString
            Finally
                ' _WrdVis records the requested visibility even when the start failed.
                _WrdVis = ShoVis
            End Try
        End If
    End Sub
    Public Function Paragraphs() As Integer
        Return _WrdApp.Selection.Paragraphs.Count
    End Function
    ''' <remarks></remarks>
    Public Sub SaveFile()
        '
        ' Save current file without dialog
        '
        _WrdApp.DisplayAlerts = False
        _WrdApp.ActiveDocument.Save()
        _WrdApp.DisplayAlerts = True
    End Sub
    ''' <remarks></remarks>
    Public Sub SaveFileAs(ByVal FilNam As String)
        '
        ' Save current file under a new name without dialog
        '
        _WrdApp.DisplayAlerts = False
        _WrdApp.ActiveDocument.SaveAs(FilNam)
        _WrdApp.DisplayAlerts = True
    End Sub
    Public Function ShowOpen(ByVal FilNam As String) As Boolean
        ShowOpen = True
        Try
            Dim WrdDoc As Object = _WrdApp.Documents
            Dim DocOpn As Boolean
            Dim CntDoc As Long
            For CntDoc = 1 To CLng(WrdDoc.Count)
                Dim WrkNam As String = WrdDoc(CntDoc).FullName
                ' Document names are compared case-insensitively. A document already open is
                ' activated, not reopened.
                If WrkNam.ToUpper = FilNam.ToUpper Then
                    _WrdApp.Documents(CntDoc).Activate()
                    DocOpn = True
                    Exit For
                End If
            Next
            If DocOpn = False Then
                ' A file in use by another process is opened read-only. The result is False only
                ' when an exception occurs.
                If FileInUse(FilNam) = False Then
                    _WrdApp.Documents.Open(FilNam)
                Else
                    _WrdApp.Documents.Open(FilNam, , True)
                End If
            End If
        Catch ExcSav As Exception
            ShowOpen = False
        End Try
    End Function
    ''' <param name="RngNam">Bookmark name</param>
    ''' <remarks></remarks>
    Public Function ShowRange(ByVal RngNam As String) As Boolean
        ShowRange = False
        Try
            ' A missing bookmark is reported to the editor and the result is False.
            _WrdApp.ActiveDocument.Bookmarks(RngNam).Select()
            ShowRange = True
        Catch Exc As Exception
            EchoString(ActEdt, "DS> Bookmark (" & RngNam & ") Not Found !!!", True)
        End Try
    End Function
    ''' <remarks></remarks>
    Public Property WordOpened() As Boolean
        Get
            WordOpened = _WrdOpn
        End Get
        Set(ByVal OptVal As Boolean)
            _WrdOpn = OptVal
        End Set
    End Property
    Protected Overridable Sub Dispose(ByVal Disposing As Boolean)
        If Me._Disposed = False Then
            If Disposing = True Then
                ' Direction 1 collapses to the start, restoring an insertion point after cell
                ' selections.
                If _SelMod = True Then _WrdApp.Selection.Collapse(Direction:=1)
                ' Word is quit only when this driver started it. Alerts are switched off so Quit
                ' does not stop on a prompt.
                If _WrdOpn = True Then
                    _WrdApp.DisplayAlerts = False
                    _WrdApp.Quit()
                End If
                If Not _WrdApp Is Nothing Then
                    Marshal.ReleaseComObject(_WrdApp)
                End If
                ' The repeated collect and wait lets COM wrappers release their references to
                ' Word.
                GC.Collect()
                GC.WaitForPendingFinalizers()
                GC.Collect()
                _WrdOpn = False
                _WrdApp = Nothing
            End If
        End If
        ' This flag is set even when Disposing is False, so a second Dispose does nothing.
        Me._Disposed = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
