' Stand-in for Microsoft Word's tables (a plain replacement, not the product): a table is a run of
' consecutive lines of its document's text, one line a row and its cells separated by tabs, with a
' definition for each row (left indent) and cell (width in points, vertical alignment, vertical merge).
Namespace OfficeStandIn.Word
    Friend Class RowDef
        Friend LeftIndent As Single
        Friend Bordered As Boolean
        Friend Cells As New List(Of CellDef)

        Friend Function Copy() As RowDef
            Return New RowDef With {.LeftIndent = LeftIndent, .Bordered = Bordered, .Cells = Cells.Select(Function(c) New CellDef With {.Width = c.Width, .VAlign = c.VAlign, .VMerge = c.VMerge}).ToList()}
        End Function
    End Class

    ''' <summary>VAlign: 0 top, 1 centre, 3 bottom (wdCellAlignVertical). VMerge: 0 none, 1 first, 2 merged into the cell above.</summary>
    Friend Class CellDef
        Friend Width As Single
        Friend VAlign As Integer
        Friend VMerge As Integer
    End Class

    ''' <summary>A document's tables, or a range's: those it takes in, wholly or in part (a collapsed range, the
    ''' table it lies in).</summary>
    Public Class Tables
        Private ReadOnly Doc As Document, Rng As Range

        Friend Sub New(doc As Document, Optional rng As Range = Nothing)
            Me.Doc = doc
            Me.Rng = rng
        End Sub

        Private Function List() As List(Of Table)
            Return Doc.TableList.OrderBy(Function(t) t.Start).Where(Function(t) Rng Is Nothing OrElse
                (t.Start < Math.Max(Rng.[End], Rng.Start + 1) AndAlso t.RowLines().Last().End >= Rng.Start)).ToList()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        ''' <summary>The Index-th table from the start (1-based).</summary>
        Default Public ReadOnly Property Item(Index As Integer) As Table
            Get
                Dim all = List()
                If Index < 1 OrElse Index > all.Count Then Throw NoMember()
                Return all(Index - 1)
            End Get
        End Property

        ''' <summary>Puts an empty table with equal columns across a 468 pt page in place of Range, in a paragraph
        ''' of its own, and moves the selection into its first cell, as Word does. Word would nest a table in the
        ''' cell that holds Range; the stand-in holds no table inside a table, so it puts the new one after the table
        ''' that holds Range, an empty paragraph between them (as after a user's earlier export into the same Word).</summary>
        Public Function Add(Range As Object, NumRows As Integer, NumColumns As Integer, Optional DefaultTableBehavior As Object = 1, Optional AutoFitBehavior As Object = 0) As Table
            Dim s As Integer = Range.Start, e As Integer = Range.[End], lead = ""
            Dim holder = Doc.RowAt(s)
            If holder IsNot Nothing Then
                Dim tableEnd = holder.Item1.RowLines().Last().End
                s = Math.Min(tableEnd + 1, Doc.Box.TextLength)
                e = s
                lead = If(tableEnd = Doc.Box.TextLength, vbLf, "") & vbLf
            ElseIf s > 0 AndAlso Doc.Box.Text(s - 1) <> ControlChars.Lf Then
                lead = vbLf
            End If
            If e > s Then Doc.Replace(s, e - s, "")
            Doc.Replace(s, 0, lead & String.Join(vbLf, Enumerable.Repeat(New String(ControlChars.Tab, NumColumns - 1), NumRows)) & vbLf)
            Dim t As New Table(Doc, s + lead.Length)
            For r = 1 To NumRows
                t.RowDefs.Add(New RowDef With {.Cells = Enumerable.Range(0, NumColumns).Select(Function(c) New CellDef With {.Width = 468.0F / NumColumns}).ToList()})
            Next
            Doc.TableList.Add(t)
            Doc.SelStart = t.Start
            Doc.SelEnd = t.Start
            Return t
        End Function
    End Class

    Public Class Table
        Friend ReadOnly Doc As Document
        Friend Start As Integer
        Friend ReadOnly RowDefs As New List(Of RowDef)
        Public ReadOnly Property Borders As New Borders
        Public ReadOnly Property Rows As Rows
        Public ReadOnly Property Columns As Columns

        Friend Sub New(doc As Document, start As Integer)
            Me.Doc = doc
            Me.Start = start
            Rows = New Rows(Me)
            Columns = New Columns(Me)
        End Sub

        ''' <summary>False when rows have different cell counts or cells are merged vertically.</summary>
        Public ReadOnly Property UniForm As Boolean
            Get
                Return RowDefs.All(Function(d) d.Cells.Count = RowDefs(0).Cells.Count AndAlso d.Cells.All(Function(c) c.VMerge = 0))
            End Get
        End Property

        Public Function Cell(Row As Integer, Column As Integer) As Cell
            CellSpan(Row - 1, Column - 1)
            Return New Cell(Me, Row - 1, Column - 1)
        End Function

        ''' <summary>Where each row's line starts and ends (before its line feed).</summary>
        Friend Function RowLines() As List(Of (Start As Integer, [End] As Integer))
            Dim text = Doc.Box.Text, lines As New List(Of (Start As Integer, [End] As Integer)), s = Start
            For r = 0 To RowDefs.Count - 1
                Dim e = text.IndexOf(ControlChars.Lf, s)
                If e < 0 Then e = text.Length
                lines.Add((s, e))
                s = e + 1
            Next
            Return lines
        End Function

        ''' <summary>Where the text of cell (r, c), both 0-based, starts and ends; a cell the row lacks throws, as in Word.</summary>
        Friend Function CellSpan(r As Integer, c As Integer) As (Start As Integer, [End] As Integer)
            If r < 0 OrElse r >= RowDefs.Count OrElse c < 0 OrElse c >= RowDefs(r).Cells.Count Then Throw NoMember()
            Dim line = RowLines()(r), text = Doc.Box.Text, s = line.Start
            For k = 1 To c
                s = text.IndexOf(ControlChars.Tab, s, line.End - s) + 1
            Next
            Dim e = text.IndexOf(ControlChars.Tab, s, line.End - s)
            Return (s, If(e < 0, line.End, e))
        End Function
    End Class

    Public Class Borders
        Public Property InsideLineStyle As Integer
        Public Property OutsideLineStyle As Integer
    End Class

    Public Class Rows
        Private ReadOnly Table As Table

        Friend Sub New(table As Table)
            Me.Table = table
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Table.RowDefs.Count
            End Get
        End Property

        ''' <summary>The rows' left indent in points; 9999999 when they differ.</summary>
        Public ReadOnly Property LeftIndent As Single
            Get
                Dim indents = Table.RowDefs.Select(Function(d) d.LeftIndent).Distinct().ToList()
                Return If(indents.Count = 1, indents(0), Undefined)
            End Get
        End Property
    End Class

    Public Class Columns
        Private ReadOnly Table As Table

        Friend Sub New(table As Table)
            Me.Table = table
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Table.RowDefs.Max(Function(d) d.Cells.Count)
            End Get
        End Property

        ''' <summary>Makes each column as wide as its widest text, plus Word's default cell margins (2 x 5.4 pt).</summary>
        Public Sub AutoFit()
            Dim box = Table.Doc.Box
            For c = 0 To Count - 1
                Dim width = 0.0F
                For r = 0 To Table.RowDefs.Count - 1
                    If c >= Table.RowDefs(r).Cells.Count Then Continue For
                    Dim span = Table.CellSpan(r, c)
                    box.Select(span.Start, If(span.End > span.Start, 1, 0))
                    Dim px = TextRenderer.MeasureText(box.Text.Substring(span.Start, span.End - span.Start), If(box.SelectionFont, box.Font)).Width
                    width = Math.Max(width, px * 0.75F)
                Next
                For Each d In Table.RowDefs
                    If c < d.Cells.Count Then d.Cells(c).Width = width + 10.8F
                Next
            Next
        End Sub
    End Class

    Public Class Cell
        Friend ReadOnly Table As Table, Row As Integer, Column As Integer

        Friend Sub New(table As Table, row As Integer, column As Integer)
            Me.Table = table
            Me.Row = row
            Me.Column = column
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New CellRange(Me)
            End Get
        End Property
        Public Property Width As Single
            Get
                Return Table.RowDefs(Row).Cells(Column).Width
            End Get
            Set(value As Single)
                Table.RowDefs(Row).Cells(Column).Width = value
            End Set
        End Property
        Public ReadOnly Property VerticalAlignment As Integer
            Get
                Return Table.RowDefs(Row).Cells(Column).VAlign
            End Get
        End Property

        ''' <summary>The selection becomes the cell's text.</summary>
        Public Sub [Select]()
            Dim span = Table.CellSpan(Row, Column)
            Table.Doc.SelStart = span.Start
            Table.Doc.SelEnd = span.End
        End Sub
    End Class
End Namespace
