' Stand-in for Microsoft Word (a plain replacement, not the product): the part of Word's object model
' that WordComDriver reaches through late binding (CreateObject("Word.Application") finds the class
' below by its ProgId). Positions are character offsets into the document's RichTextBox text, where
' a paragraph ends with a line feed; Word's Chr(13) paragraph marks appear only in Range.Text.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace OfficeStandIn.Word
    ''' <summary>The errors Word raises to a COM client, and values Word uses.</summary>
    Friend Module Errors
        Friend Const Undefined As Integer = 9999999
        Friend ReadOnly Latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)

        Friend Function NoDocument() As Exception
            Return New COMException("This command is not available because no document is open.", &H800A1098)
        End Function
        Friend Function NoMember() As Exception
            Return New COMException("The requested member of the collection does not exist.", &H800A1735)
        End Function
    End Module

    <ComVisible(True), ProgId("Word.Application")>
    Public Class Application
        ''' <summary>Every Word started and not quit, first started first.</summary>
        Friend Shared ReadOnly Running As New List(Of Application)

        ''' <summary>The Word in front: the last one started that still runs. GetActiveObject finds it and the
        ''' host words act on it.</summary>
        Friend Shared ReadOnly Property Current As Application
            Get
                Return Running.LastOrDefault()
            End Get
        End Property
        Friend Active As Document

        Public Property Visible As Boolean
        Public Property Caption As String = "Microsoft Word"
        Public ReadOnly Property Version As String = "16.0"
        Public Property ScreenUpdating As Boolean = True
        Public Property DisplayAlerts As Integer = -1
        Public ReadOnly Property Documents As Documents

        Public Sub New()
            Documents = New Documents(Me)
            Running.Add(Me)
        End Sub

        Public ReadOnly Property ActiveDocument As Document
            Get
                If Active Is Nothing Then Throw NoDocument()
                Return Active
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return New Selection(ActiveDocument)
            End Get
        End Property

        ''' <summary>The title of Word's window, which AppActivate matches.</summary>
        Friend ReadOnly Property WindowTitle As String
            Get
                Return If(Active Is Nothing, Caption, Active.Name & " - " & Caption)
            End Get
        End Property

        ''' <summary>Closes every document (saved only when SaveChanges is -1) and ends this Word.</summary>
        Public Sub Quit(Optional SaveChanges As Object = 0, Optional OriginalFormat As Object = Nothing, Optional RouteDocument As Object = Nothing)
            For Each doc In Documents.List.ToArray()
                doc.Close(SaveChanges)
            Next
            Running.Remove(Me)
        End Sub
    End Class

    Public Class Documents
        Private ReadOnly App As Application
        Friend ReadOnly List As New List(Of Document)
        Private Untitled As Integer

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As Document
            Get
                If Index < 1 OrElse Index > List.Count Then Throw NoMember()
                Return List(Index - 1)
            End Get
        End Property

        ''' <summary>A new blank document, which becomes the active one.</summary>
        Public Function Add(Optional Template As Object = Nothing, Optional NewTemplate As Object = False, Optional DocumentType As Object = 0, Optional Visible As Object = True) As Document
            Untitled += 1
            Dim doc As New Document(App, "Document" & Untitled, False)
            List.Add(doc)
            doc.Activate()
            Return doc
        End Function

        ''' <summary>Opens an RTF (or plain text) file and makes it active; a document already open is only activated.</summary>
        Public Function Open(FileName As String, Optional ConfirmConversions As Object = False, Optional [ReadOnly] As Object = False) As Document
            Dim full = Path.GetFullPath(FileName)
            Dim doc = List.Find(Function(d) String.Equals(d.FullName, full, StringComparison.OrdinalIgnoreCase))
            If doc Is Nothing Then
                doc = New Document(App, full, CBool([ReadOnly]))
                doc.Load()
                List.Add(doc)
            End If
            doc.Activate()
            Return doc
        End Function
    End Class

    Public Class Selection
        Private ReadOnly Doc As Document

        Friend Sub New(doc As Document)
            Me.Doc = doc
        End Sub

        Public ReadOnly Property Start As Integer
            Get
                Return Doc.SelStart
            End Get
        End Property
        Public ReadOnly Property [End] As Integer
            Get
                Return Doc.SelEnd
            End Get
        End Property
        Public ReadOnly Property Range As Range
            Get
                Return New Range(Doc, Doc.SelStart, Doc.SelEnd)
            End Get
        End Property
        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return New Paragraphs(Range)
            End Get
        End Property

        ''' <summary>13: the table row (1-based) where the selection starts; 14: where it ends, taking in the rows
        ''' that a vertically merged cell spans; -1 outside a table.</summary>
        Public ReadOnly Property Information(Type As Integer) As Object
            Get
                Select Case Type
                    Case 13 : Return RowNumber(Doc.SelStart, False)
                    Case 14 : Return RowNumber(Doc.SelEnd, True)
                    Case Else : Throw New NotSupportedException("stand-in: Information(" & Type & ")")
                End Select
            End Get
        End Property

        Private Function RowNumber(pos As Integer, merged As Boolean) As Integer
            Dim hit = Doc.RowAt(pos)
            If hit Is Nothing Then Return -1
            Dim t = hit.Item1, r = hit.Item2
            If merged Then
                Dim line = t.RowLines()(r)
                Dim c = Doc.Box.Text.Substring(line.Start, pos - line.Start).Count(Function(ch) ch = ControlChars.Tab)
                If c < t.RowDefs(r).Cells.Count AndAlso t.RowDefs(r).Cells(c).VMerge <> 0 Then
                    Do While r + 1 < t.RowDefs.Count AndAlso c < t.RowDefs(r + 1).Cells.Count AndAlso t.RowDefs(r + 1).Cells(c).VMerge = 2
                        r += 1
                    Loop
                End If
            End If
            Return r + 1
        End Function

        ''' <summary>1 (wdCollapseStart) keeps the start, 0 (wdCollapseEnd) the end.</summary>
        Public Sub Collapse(Optional Direction As Integer = 1)
            If Direction = 1 Then Doc.SelEnd = Doc.SelStart Else Doc.SelStart = Doc.SelEnd
        End Sub
    End Class

    Public Class Paragraphs
        Private ReadOnly Rng As Range

        Friend Sub New(rng As Range)
            Me.Rng = rng
        End Sub

        ''' <summary>The paragraphs the range touches; a paragraph mark at its end opens no new one.</summary>
        Public ReadOnly Property Count As Integer
            Get
                Dim s = Rng.Start, e = Rng.End
                If e <= s Then Return 1
                Return 1 + Rng.Doc.Box.Text.Substring(s, e - 1 - s).Count(Function(ch) ch = ControlChars.Lf)
            End Get
        End Property
    End Class

    Public Class Range
        Friend ReadOnly Doc As Document
        Private ReadOnly StartAt, EndAt As Integer

        Friend Sub New(doc As Document, start As Integer, [end] As Integer)
            Me.Doc = doc
            StartAt = start
            EndAt = [end]
        End Sub

        Public Overridable ReadOnly Property Start As Integer
            Get
                Return StartAt
            End Get
        End Property
        Public Overridable ReadOnly Property [End] As Integer
            Get
                Return EndAt
            End Get
        End Property

        Public Overridable Property Text As String
            Get
                Return Doc.Box.Text.Substring(Start, [End] - Start).Replace(vbLf, vbCr)
            End Get
            Set(value As String)
                Doc.Replace(Start, [End] - Start, value.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf))
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property
        Public ReadOnly Property ParagraphFormat As ParagraphFormat
            Get
                Return New ParagraphFormat(Me)
            End Get
        End Property
        Public ReadOnly Property Tables As Tables
            Get
                Return New Tables(Doc, Me)
            End Get
        End Property

        ''' <summary>Writes the range as RTF (Format 6, wdFormatRTF) in the form Mono's RichTextBox reads back,
        ''' a table row a paragraph with a "\cell" after each cell (see RtfWriter).</summary>
        Public Sub ExportFragment(FileName As String, Format As Integer)
            If Format <> 6 Then Throw New NotSupportedException("stand-in: ExportFragment writes RTF (format 6) only")
            File.WriteAllText(FileName, New RtfWriter(Doc, True).Write(Start, [End]), Latin1)
        End Sub

        Public Sub Copy()
            Dim data As New DataObject()
            data.SetData(DataFormats.Rtf, New RtfWriter(Doc, False).Write(Start, [End]))
            data.SetData(DataFormats.UnicodeText, Doc.Box.Text.Substring(Start, [End] - Start))
            Clipboard.SetDataObject(data, True)
        End Sub

        Public Sub Paste()
            Dim data = Clipboard.GetDataObject()
            If data IsNot Nothing AndAlso data.GetDataPresent(DataFormats.Rtf) Then
                Doc.PasteRtf(Start, [End] - Start, CStr(data.GetData(DataFormats.Rtf)))
            ElseIf Clipboard.ContainsText() Then
                Doc.Replace(Start, [End] - Start, Clipboard.GetText().Replace(vbCrLf, vbLf))
            End If
        End Sub
    End Class

    ''' <summary>A cell's range: its text ends with Word's end-of-cell mark, and text set into it stays one line.</summary>
    Public Class CellRange
        Inherits Range
        Private ReadOnly Cell As Cell

        Friend Sub New(cell As Cell)
            MyBase.New(cell.Table.Doc, 0, 0)
            Me.Cell = cell
        End Sub

        Public Overrides ReadOnly Property Start As Integer
            Get
                Return Cell.Table.CellSpan(Cell.Row, Cell.Column).Start
            End Get
        End Property
        Public Overrides ReadOnly Property [End] As Integer
            Get
                Return Cell.Table.CellSpan(Cell.Row, Cell.Column).End
            End Get
        End Property

        ''' <summary>Word ends a cell's text with Chr(13) and Chr(7). A row is one line of tab-separated cells
        ''' here, so line breaks and tabs set into a cell become spaces.</summary>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text & vbCr & ChrW(7)
            End Get
            Set(value As String)
                MyBase.Text = value.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbTab, " ")
            End Set
        End Property
    End Class

    ''' <summary>Word's Font of a range: -1 when all of it has the attribute, 0 when none, 9999999 when mixed.</summary>
    Public Class Font
        Private ReadOnly Rng As Range

        Friend Sub New(rng As Range)
            Me.Rng = rng
        End Sub

        ''' <summary>The font family as the document names it; "" when the range mixes families.</summary>
        Public ReadOnly Property Name As String
            Get
                Dim names = Fonts().Select(Function(f) If(f.OriginalFontName, f.Name)).Distinct().ToList()
                Return If(names.Count = 1, names(0), "")
            End Get
        End Property
        Public Property Bold As Integer
            Get
                Return State(FontStyle.Bold)
            End Get
            Set(value As Integer)
                Apply(FontStyle.Bold, value <> 0)
            End Set
        End Property
        Public Property Italic As Integer
            Get
                Return State(FontStyle.Italic)
            End Get
            Set(value As Integer)
                Apply(FontStyle.Italic, value <> 0)
            End Set
        End Property
        ''' <summary>A RichTextBox keeps no all-capitals attribute (\caps is dropped on load), so never.</summary>
        Public ReadOnly Property AllCaps As Integer
            Get
                Return 0
            End Get
        End Property

        Private Function Fonts() As List(Of System.Drawing.Font)
            Dim box = Rng.Doc.Box, list As New List(Of System.Drawing.Font)
            For k = Rng.Start To Math.Max(Rng.Start, Rng.End - 1)
                box.Select(k, If(k < Rng.End, 1, 0))
                list.Add(If(box.SelectionFont, box.Font))
            Next
            Return list
        End Function
        Private Function State(style As FontStyle) As Integer
            Dim fonts = Me.Fonts()
            If fonts.All(Function(f) (f.Style And style) <> 0) Then Return -1
            Return If(fonts.Any(Function(f) (f.Style And style) <> 0), Undefined, 0)
        End Function
        Private Sub Apply(style As FontStyle, [on] As Boolean)
            Dim box = Rng.Doc.Box
            For k = Rng.Start To Rng.End - 1
                box.Select(k, 1)
                Dim f = If(box.SelectionFont, box.Font)
                box.SelectionFont = New System.Drawing.Font(If(f.OriginalFontName, f.Name), f.SizeInPoints, If([on], f.Style Or style, f.Style And Not style))
            Next
        End Sub
    End Class

    Public Class ParagraphFormat
        Private ReadOnly Rng As Range

        Friend Sub New(rng As Range)
            Me.Rng = rng
        End Sub

        ''' <summary>0 left, 1 centre, 2 right (Word's wdAlignParagraph values) of the paragraph where the range starts.</summary>
        Public ReadOnly Property Alignment As Integer
            Get
                Rng.Doc.Box.Select(Rng.Start, 0)
                Select Case Rng.Doc.Box.SelectionAlignment
                    Case HorizontalAlignment.Center : Return 1
                    Case HorizontalAlignment.Right : Return 2
                    Case Else : Return 0
                End Select
            End Get
        End Property
    End Class

    Public Class Bookmarks
        Private ReadOnly Doc As Document

        Friend Sub New(doc As Document)
            Me.Doc = doc
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Doc.MarkList.Count
            End Get
        End Property

        ''' <summary>The bookmark of that name (any case); a missing one throws, as in Word.</summary>
        Default Public ReadOnly Property Item(Index As String) As Bookmark
            Get
                Dim mark = Doc.MarkList.Find(Function(b) String.Equals(b.Name, Index, StringComparison.OrdinalIgnoreCase))
                If mark Is Nothing Then Throw NoMember()
                Return mark
            End Get
        End Property

        ''' <summary>Bookmarks Range (a Range or the Selection), replacing a bookmark of the same name. Word's
        ''' rule for names: a letter, then up to 39 letters, digits or underscores.</summary>
        Public Function Add(Name As String, Optional Range As Object = Nothing) As Bookmark
            If Not Regex.IsMatch(Name, "^[A-Za-z]\w{0,39}$") Then Throw New COMException("Bad bookmark name.", &H800A16C4)
            Doc.MarkList.RemoveAll(Function(b) String.Equals(b.Name, Name, StringComparison.OrdinalIgnoreCase))
            Dim mark As New Bookmark(Doc, Name)
            mark.Start = If(Range Is Nothing, Doc.SelStart, CInt(Range.Start))
            mark.End = If(Range Is Nothing, Doc.SelEnd, CInt(Range.[End]))
            Doc.MarkList.Add(mark)
            Return mark
        End Function
    End Class

    Public Class Bookmark
        Private ReadOnly Doc As Document
        Public ReadOnly Property Name As String
        Friend Start, [End] As Integer

        Friend Sub New(doc As Document, name As String)
            Me.Doc = doc
            Me.Name = name
        End Sub

        Public Sub [Select]()
            Doc.SelStart = Start
            Doc.SelEnd = [End]
        End Sub
    End Class

    Public Class InlineShapes
        Private ReadOnly Doc As Document

        Friend Sub New(doc As Document)
            Me.Doc = doc
        End Sub

        Public Function AddPicture(FileName As String, Optional LinkToFile As Object = False, Optional SaveWithDocument As Object = True, Optional Range As Object = Nothing) As Picture
            Return Doc.AddPicture(FileName, Range, True, Nothing, Nothing)
        End Function
    End Class

    Public Class Shapes
        Private ReadOnly Doc As Document

        Friend Sub New(doc As Document)
            Me.Doc = doc
        End Sub

        Public Function AddPicture(FileName As String, Optional LinkToFile As Object = False, Optional SaveWithDocument As Object = True, Optional Left As Object = Nothing, Optional Top As Object = Nothing, Optional Width As Object = Nothing, Optional Height As Object = Nothing, Optional Anchor As Object = Nothing) As Picture
            Return Doc.AddPicture(FileName, Anchor, False, Width, Height)
        End Function
    End Class

    ''' <summary>A picture: an InlineShape, or a Shape until ConvertToInlineShape. Sizes are in points.</summary>
    Public Class Picture
        Friend FileName As String
        Friend Anchor As Integer
        Friend Inline As Boolean
        Public Property Width As Single
        Public Property Height As Single
        Public Property Rotation As Single
        Public Property AlternativeText As String = ""

        ''' <summary>Makes the floating shape inline; this object stays usable, as the code scales it afterwards.</summary>
        Public Function ConvertToInlineShape() As Picture
            Inline = True
            Return Me
        End Function
    End Class
End Namespace
