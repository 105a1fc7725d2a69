' Stand-in for a Microsoft Word document (a plain replacement, not the product): an RTF file held in a
' RichTextBox. Mono's RichTextBox keeps text, fonts (OriginalFontName), sizes, bold, italic, underline,
' strike-out, colour and paragraph alignment, but drops table cells, bookmarks and pictures; so the
' document keeps those itself: tables as rows of tab-separated cells (one line a row) with their
' row and cell definitions, bookmarks and pictures as positions in the text. Opening an RTF file
' reads Word's \trowd ... \cell ... \row tables and \bkmkstart/\bkmkend bookmarks; saving writes
' them back the same way (pictures are kept in memory only).
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace OfficeStandIn.Word
    Public Class Document
        Friend ReadOnly App As Application
        Friend ReadOnly Box As New RichTextBox With {.Font = New System.Drawing.Font("Calibri", 11)}
        Friend ReadOnly TableList As New List(Of Table)
        Friend ReadOnly MarkList As New List(Of Bookmark)
        Friend ReadOnly Pictures As New List(Of Picture)
        Friend SelStart, SelEnd As Integer
        Private ReadOnlyFile As Boolean
        Private Path As String

        Public ReadOnly Property Tables As Tables
        Public ReadOnly Property Bookmarks As Bookmarks
        Public ReadOnly Property InlineShapes As InlineShapes
        Public ReadOnly Property Shapes As Shapes

        Friend Sub New(app As Application, fullName As String, [readOnly] As Boolean)
            Me.App = app
            Path = fullName
            ReadOnlyFile = [readOnly]
            Tables = New Tables(Me)
            Bookmarks = New Bookmarks(Me)
            InlineShapes = New InlineShapes(Me)
            Shapes = New Shapes(Me)
        End Sub

        ''' <summary>The file's full path, or "DocumentN" before the first save.</summary>
        Public ReadOnly Property FullName As String
            Get
                Return Path
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(Path)
            End Get
        End Property
        Public ReadOnly Property Content As Range
            Get
                Return New Range(Me, 0, Box.TextLength)
            End Get
        End Property
        Public ReadOnly Property Characters(Index As Integer) As Range
            Get
                If Index < 1 OrElse Index > Box.TextLength Then Throw NoMember()
                Return New Range(Me, Index - 1, Index)
            End Get
        End Property

        Public Sub Activate()
            App.Active = Me
        End Sub

        Public Sub [Select]()
            SelStart = 0
            SelEnd = Box.TextLength
        End Sub

        Public Sub Save()
            If Not IO.Path.IsPathRooted(Path) Then Throw New InvalidOperationException("stand-in: a new document is saved with SaveAs")
            If ReadOnlyFile Then Throw New Runtime.InteropServices.COMException("This file is read-only.", &H800A11FD)
            File.WriteAllText(Path, New RtfWriter(Me, False).Write(0, Box.TextLength), Latin1)
        End Sub

        ''' <summary>Saves as RTF under another name (FileFormat 6, wdFormatRTF, or left out).</summary>
        Public Sub SaveAs(FileName As String, Optional FileFormat As Object = Nothing)
            If FileFormat IsNot Nothing AndAlso CInt(FileFormat) <> 6 Then Throw New NotSupportedException("stand-in: documents are saved as RTF (format 6) only")
            Path = IO.Path.GetFullPath(FileName)
            ReadOnlyFile = False
            Save()
        End Sub

        ''' <summary>Closes the document, saving it first when SaveChanges is -1 (True).</summary>
        Public Sub Close(Optional SaveChanges As Object = 0, Optional OriginalFormat As Object = Nothing, Optional RouteDocument As Object = Nothing)
            If CInt(SaveChanges) = -1 Then Save()
            App.Documents.List.Remove(Me)
            If App.Active Is Me Then App.Active = App.Documents.List.LastOrDefault()
            Box.Dispose()
        End Sub

        ''' <summary>Replaces length characters at start with text, moving every position kept on the document.</summary>
        Friend Sub Replace(start As Integer, length As Integer, text As String)
            Box.Select(start, length)
            Box.SelectedText = text
            Shift(start, length, text.Length)
        End Sub

        Friend Sub PasteRtf(start As Integer, length As Integer, rtf As String)
            Dim before = Box.TextLength
            Box.Select(start, length)
            Box.SelectedRtf = rtf
            Shift(start, length, Box.TextLength - before + length)
        End Sub

        ''' <summary>A position before or at the edit stays; one after it moves with the text; one inside the
        ''' replaced stretch is pulled to the end of the new text.</summary>
        Private Sub Shift(start As Integer, length As Integer, newLength As Integer)
            Dim move = Function(p As Integer) If(p <= start, p, If(p >= start + length, p + newLength - length, Math.Min(p, start + newLength)))
            SelStart = move(SelStart)
            SelEnd = move(SelEnd)
            For Each t In TableList
                t.Start = move(t.Start)
            Next
            For Each b In MarkList
                b.Start = move(b.Start)
                b.End = move(b.End)
            Next
            For Each p In Pictures
                p.Anchor = move(p.Anchor)
            Next
        End Sub

        ''' <summary>The table and 0-based row whose line holds pos (its end included), or Nothing.</summary>
        Friend Function RowAt(pos As Integer) As Tuple(Of Table, Integer)
            For Each t In TableList
                If pos < t.Start Then Continue For
                Dim lines = t.RowLines()
                For r = 0 To lines.Count - 1
                    If pos >= lines(r).Start AndAlso pos <= lines(r).End Then Return Tuple.Create(t, r)
                Next
            Next
            Return Nothing
        End Function

        Friend Function AddPicture(file As String, anchor As Object, inline As Boolean, width As Object, height As Object) As Picture
            Dim pic As New Picture With {.FileName = IO.Path.GetFullPath(file), .Inline = inline,
                .Anchor = If(anchor Is Nothing, SelStart, CInt(anchor.Start))}
            Using img = Image.FromFile(pic.FileName)
                pic.Width = If(width, img.Width * 72.0F / img.HorizontalResolution)
                pic.Height = If(height, img.Height * 72.0F / img.VerticalResolution)
            End Using
            Pictures.Add(pic)
            Return pic
        End Function

        ''' <summary>Reads the file: RTF through the RichTextBox, with Word's tables and bookmarks taken out
        ''' first and put back as tab-separated rows and positions; any other file as plain text.</summary>
        Friend Sub Load()
            Dim raw = File.ReadAllText(Path, Latin1)
            If Not raw.StartsWith("{\rtf") Then
                Box.Text = raw.Replace(vbCrLf, vbLf)
                Return
            End If
            ' Each \cell becomes the character CellMark and each bookmark end the character MarkBase + its
            ' number in names; row and cell definitions (\trowd, \trleft, \clvertal*, \clvmgf/\clvmrg,
            ' \clbrdr*, \cellx) are collected a row at each \row. Paragraph breaks and tabs inside a cell become spaces.
            Dim rows As New List(Of RowDef), cur As New RowDef, cel As New CellDef, lastX = 0, inCell = False
            Dim names As New List(Of String)
            Dim text = Regex.Replace(raw, "\{\\\*\\bkmk(start|end) ([^}]*)\}|\\([a-z]+)(-?\d+)? ?|\\[^a-z]",
                Function(m)
                    If m.Groups(1).Success Then
                        names.Add(If(m.Groups(1).Value = "start", "+", "-") & m.Groups(2).Value.Trim())
                        Return "\u" & (MarkBase + names.Count - 1) & "?"
                    End If
                    Dim p = If(m.Groups(4).Success, CInt(m.Groups(4).Value), 0)
                    Select Case m.Groups(3).Value
                        Case "trowd" : cur = New RowDef : lastX = 0
                        Case "trleft" : cur.LeftIndent = p / 20.0F : lastX = p
                        Case "clvertalc" : cel.VAlign = 1
                        Case "clvertalb" : cel.VAlign = 3
                        Case "clvmgf" : cel.VMerge = 1
                        Case "clvmrg" : cel.VMerge = 2
                        Case "clbrdrt", "clbrdrl", "clbrdrb", "clbrdrr" : cur.Bordered = True
                        Case "cellx" : cel.Width = (p - lastX) / 20.0F : lastX = p : cur.Cells.Add(cel) : cel = New CellDef
                        Case "intbl" : inCell = True
                        Case "pard" : inCell = False
                        Case "par", "line", "tab" : If inCell Then Return " "
                        Case "cell" : Return "\u" & AscW(CellMark) & "?"
                        Case "row" : rows.Add(cur.Copy())
                    End Select
                    Return m.Value
                End Function)
            Box.Rtf = text
            text = Box.Text

            ' Take the marks out again: a row's last CellMark goes, the others become tabs.
            Dim edits As New List(Of KeyValuePair(Of Integer, String)), rowStarts As New List(Of Integer)
            Dim removed = 0, pos = 0
            Do While pos <= text.Length
                Dim lineEnd = text.IndexOf(ControlChars.Lf, pos)
                If lineEnd < 0 Then lineEnd = text.Length
                Dim lastCell = text.LastIndexOf(CellMark, Math.Max(lineEnd - 1, 0))
                If lastCell >= pos Then rowStarts.Add(pos - removed)
                For i = pos To lineEnd - 1
                    Dim k = AscW(text(i)) - MarkBase
                    If text(i) = CellMark Then
                        edits.Add(New KeyValuePair(Of Integer, String)(i, If(i = lastCell, "", vbTab)))
                        If i = lastCell Then removed += 1
                    ElseIf k >= 0 AndAlso k < names.Count Then
                        Dim name = names(k).Substring(1)
                        If names(k)(0) = "+"c Then
                            MarkList.Add(New Bookmark(Me, name) With {.Start = i - removed, .End = i - removed})
                        Else
                            Dim mark = MarkList.Find(Function(b) b.Name = name)
                            If mark IsNot Nothing Then mark.End = i - removed
                        End If
                        edits.Add(New KeyValuePair(Of Integer, String)(i, ""))
                        removed += 1
                    End If
                Next
                pos = lineEnd + 1
            Loop
            For k = edits.Count - 1 To 0 Step -1
                Box.Select(edits(k).Key, 1)
                Box.SelectedText = edits(k).Value
            Next

            ' Rows on consecutive lines make one table; each row gets one cell definition a cell.
            text = Box.Text
            Dim table As Table = Nothing, prevEnd = -2
            For k = 0 To rowStarts.Count - 1
                Dim s = rowStarts(k), e = text.IndexOf(ControlChars.Lf, s)
                If e < 0 Then e = text.Length
                If table Is Nothing OrElse s <> prevEnd + 1 Then
                    table = New Table(Me, s)
                    TableList.Add(table)
                End If
                Dim def = If(k < rows.Count, rows(k), New RowDef)
                Dim count = text.Substring(s, e - s).Split(ControlChars.Tab).Length
                Do While def.Cells.Count < count
                    def.Cells.Add(New CellDef With {.Width = 72})
                Loop
                def.Cells.RemoveRange(count, def.Cells.Count - count)
                table.RowDefs.Add(def)
                If def.Bordered Then table.Borders.InsideLineStyle = 1 : table.Borders.OutsideLineStyle = 1
                prevEnd = e
            Next
        End Sub

        Private Const MarkBase As Integer = &HF000
        Private Const CellMark As Char = ChrW(&HF8FF)

        ''' <summary>What WORD TYPE prints: the text (table rows as tab-separated cells), bookmarks, pictures.</summary>
        Friend Function Listing() As String
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim sb As New StringBuilder("Word: " & Path & " (selection " & SelStart & " " & (SelEnd - SelStart) & ")")
            Dim text = Box.Text
            If text.EndsWith(vbLf) Then text = text.Substring(0, text.Length - 1)
            If text <> "" Then sb.Append(vbLf & text)
            For Each b In MarkList
                sb.Append(vbLf & "Bookmark " & b.Name & ": " & b.Start & " " & (b.End - b.Start))
            Next
            For Each p In Pictures
                sb.Append(vbLf & "Picture " & p.FileName & ": " & p.Width.ToString("0.0", inv) & " x " & p.Height.ToString("0.0", inv) &
                          " pt, rotation " & p.Rotation.ToString(inv) & If(p.Inline, ", inline", ", floating") & " at " & p.Anchor &
                          If(p.AlternativeText <> "", ", alternative text " & p.AlternativeText, ""))
            Next
            Return sb.ToString()
        End Function
    End Class

    ''' <summary>Writes a stretch of a document as RTF: paragraphs with their alignment, runs with their font,
    ''' size, style and colour, table rows, bookmarks. For ExportFragment (export = True) a table row is
    ''' written as one paragraph with the text "\cell" after each cell, because that is all of a table that
    ''' survives Mono's RichTextBox, which SelectionToBlock reads the fragment with: it counts the "\cell"
    ''' in each line's SelectedRtf and takes the cells themselves from the selected range's Tables(n).</summary>
    Friend Class RtfWriter
        Private ReadOnly Doc As Document, Box As RichTextBox, Text As String, Export As Boolean
        Private ReadOnly Fonts As New List(Of String), Colors As New List(Of Integer), Body As New StringBuilder
        Private Format As String = ""

        Friend Sub New(doc As Document, export As Boolean)
            Me.Doc = doc
            Box = doc.Box
            Text = Box.Text
            Me.Export = export
        End Sub

        Friend Function Write(a As Integer, b As Integer) As String
            Dim pos = a
            Do While pos < b
                Dim lineEnd = Text.IndexOf(ControlChars.Lf, pos)
                If lineEnd < 0 Then lineEnd = Text.Length
                Dim hit = Doc.RowAt(pos)
                If hit IsNot Nothing Then
                    Row(hit.Item1, hit.Item2)
                Else
                    Para(pos, False)
                    Runs(pos, Math.Min(lineEnd, b))
                    If lineEnd < b Then
                        Marks(lineEnd)
                        Body.Append("\par" & vbCrLf)
                    End If
                End If
                pos = lineEnd + 1
            Loop
            If b = Text.Length AndAlso (b = a OrElse Text.EndsWith(vbLf)) Then Marks(b)
            Dim head As New StringBuilder("{\rtf1\ansi\ansicpg1252\deff0\uc1{\fonttbl")
            If Fonts.Count = 0 Then Fonts.Add(Box.Font.OriginalFontName)
            For i = 0 To Fonts.Count - 1
                head.Append("{\f" & i & "\fnil " & Fonts(i) & ";}")
            Next
            head.Append("}{\colortbl ;")
            For Each c In Colors
                head.Append("\red" & (c >> 16 And 255) & "\green" & (c >> 8 And 255) & "\blue" & (c And 255) & ";")
            Next
            Return head.Append("}" & vbCrLf).Append(Body).Append("}" & vbCrLf).ToString()
        End Function

        Private Sub Row(t As Table, r As Integer)
            Dim def = t.RowDefs(r), line = t.RowLines()(r)
            If Export Then
                Para(line.Start, False)
            Else
                Dim x = CInt(def.LeftIndent * 20)
                Body.Append("\trowd\trgaph108\trleft" & x)
                For Each cel In def.Cells
                    If cel.VMerge > 0 Then Body.Append(If(cel.VMerge = 1, "\clvmgf", "\clvmrg"))
                    If cel.VAlign > 0 Then Body.Append(If(cel.VAlign = 1, "\clvertalc", "\clvertalb"))
                    If t.Borders.InsideLineStyle <> 0 OrElse t.Borders.OutsideLineStyle <> 0 Then Body.Append("\clbrdrt\brdrs\clbrdrl\brdrs\clbrdrb\brdrs\clbrdrr\brdrs")
                    x += CInt(cel.Width * 20)
                    Body.Append("\cellx" & x)
                Next
                Body.Append(vbCrLf)
            End If
            For c = 0 To def.Cells.Count - 1
                Dim span = t.CellSpan(r, c)
                If Not Export Then Para(span.Start, True)
                Runs(span.Start, span.End)
                Marks(span.End)
                Body.Append(If(Export, "\\cell ", "\cell "))
            Next
            Body.Append(If(Export, "\par", "\row") & vbCrLf)
        End Sub

        Private Sub Para(pos As Integer, inTable As Boolean)
            Box.Select(pos, 0)
            Body.Append("\pard" & If(inTable, "\intbl", ""))
            Select Case Box.SelectionAlignment
                Case HorizontalAlignment.Center : Body.Append("\qc")
                Case HorizontalAlignment.Right : Body.Append("\qr")
            End Select
            Format = ""
        End Sub

        Private Sub Runs(i As Integer, j As Integer)
            For k = i To j - 1
                Marks(k)
                Box.Select(k, 1)
                Dim f = If(Box.SelectionFont, Box.Font), color = Box.SelectionColor.ToArgb()
                Dim fmt = "\plain\f" & Index(Fonts, If(f.OriginalFontName, f.Name)) & "\fs" & CInt(f.SizeInPoints * 2) &
                    If(f.Bold, "\b", "") & If(f.Italic, "\i", "") & If(f.Underline, "\ul", "") & If(f.Strikeout, "\strike", "") &
                    If(color = Box.ForeColor.ToArgb(), "", "\cf" & (Index(Colors, color And &HFFFFFF) + 1))
                If fmt <> Format Then Body.Append(fmt & " ")
                Format = fmt
                Dim ch = Text(k), code = AscW(ch)
                Select Case True
                    Case ch = "\"c OrElse ch = "{"c OrElse ch = "}"c : Body.Append("\" & ch)
                    Case ch = ControlChars.Tab : Body.Append("\tab ")
                    Case code < 128 : Body.Append(ch)
                    Case code < 256 : Body.Append("\'" & Hex(code).ToLowerInvariant())
                    Case Else : Body.Append("\u" & If(code > 32767, code - 65536, code) & "?")
                End Select
            Next
        End Sub

        ''' <summary>The bookmarks that start or end at pos (saved files only).</summary>
        Private Sub Marks(pos As Integer)
            If Export Then Return
            For Each b In Doc.MarkList
                If b.Start = pos Then Body.Append("{\*\bkmkstart " & b.Name & "}")
            Next
            For Each b In Doc.MarkList
                If b.End = pos Then Body.Append("{\*\bkmkend " & b.Name & "}")
            Next
        End Sub

        Private Shared Function Index(Of T)(list As List(Of T), item As T) As Integer
            If Not list.Contains(item) Then list.Add(item)
            Return list.IndexOf(item)
        End Function
    End Class
End Namespace
