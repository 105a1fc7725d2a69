' Stand-in for the CAD host's database (a plain replacement, not the host's library): table entities,
' their cells, rows, columns and merged ranges, and table styles.
#If ACAD Then
Imports Autodesk.AutoCAD.Geometry
Namespace Autodesk.AutoCAD.DatabaseServices
#Else
Imports Teigha.Geometry
Namespace Teigha.DatabaseServices
#End If

    Public Enum CellAlignment
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
    End Enum

    Public Enum RowType
        DataRow = 1
        TitleRow = 2
        HeaderRow = 4
    End Enum

    ''' <summary>A table style, kept in the table-style dictionary: text height per row type and the cell margins.</summary>
    Public Class TableStyle
        Inherits DBObject
        Public Property IsTitleSuppressed As Boolean
        Public Property IsHeaderSuppressed As Boolean
        Public Property HorizontalCellMargin As Double = 0.06
        Public Property VerticalCellMargin As Double = 0.06
        Private DataHeight As Double = 0.18, HeaderHeight As Double = 0.18, TitleHeight As Double = 0.25
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "TABLESTYLE"
            End Get
        End Property
        ''' <summary>Sets the text height of each row type whose flag is in rowTypes.</summary>
        Public Sub SetTextHeight(height As Double, rowTypes As RowType)
            If (rowTypes And RowType.DataRow) <> 0 Then DataHeight = height
            If (rowTypes And RowType.TitleRow) <> 0 Then TitleHeight = height
            If (rowTypes And RowType.HeaderRow) <> 0 Then HeaderHeight = height
        End Sub
        Public Function TextHeight(rowType As RowType) As Double
            Select Case rowType
                Case RowType.TitleRow : Return TitleHeight
                Case RowType.HeaderRow : Return HeaderHeight
                Case Else : Return DataHeight
            End Select
        End Function
        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            If IsTitleSuppressed Then r.Add("notitle", True)
            If IsHeaderSuppressed Then r.Add("noheader", True)
            r.Add("dataheight", DataHeight) : r.Add("headerheight", HeaderHeight) : r.Add("titleheight", TitleHeight)
            r.Add("hmargin", HorizontalCellMargin) : r.Add("vmargin", VerticalCellMargin)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            IsTitleSuppressed = r.GetBool("notitle") : IsHeaderSuppressed = r.GetBool("noheader")
            DataHeight = r.GetDouble("dataheight", 0.18) : HeaderHeight = r.GetDouble("headerheight", 0.18) : TitleHeight = r.GetDouble("titleheight", 0.25)
            HorizontalCellMargin = r.GetDouble("hmargin", 0.06) : VerticalCellMargin = r.GetDouble("vmargin", 0.06)
        End Sub
    End Class

    ''' <summary>A block of cells, 0-based and inclusive; LeftColumn -1 stands for whole rows.
    ''' Its default indexer gives a cell of the table.</summary>
    Public Class CellRange
        Protected ReadOnly Owner As Table
        Public ReadOnly Property TopRow As Integer
        Public ReadOnly Property LeftColumn As Integer
        Public ReadOnly Property BottomRow As Integer
        Public ReadOnly Property RightColumn As Integer
        Friend Sub New(table As Table, topRow As Integer, leftColumn As Integer, bottomRow As Integer, rightColumn As Integer)
            Owner = table : Me.TopRow = topRow : Me.LeftColumn = leftColumn : Me.BottomRow = bottomRow : Me.RightColumn = rightColumn
        End Sub
        Public Shared Function Create(table As Table, topRow As Integer, leftColumn As Integer, bottomRow As Integer, rightColumn As Integer) As CellRange
            table.Check(topRow, leftColumn) : table.Check(bottomRow, rightColumn)
            Return New CellRange(table, topRow, leftColumn, bottomRow, rightColumn)
        End Function
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                Owner.Check(row, column)
                Return New Cell(Owner, row, column)
            End Get
        End Property
        ''' <summary>The cell style name ("_TITLE", "_HEADER", "_DATA") of the range's cells or rows.</summary>
        Public Property Style As String
            Get
                Return Owner.StyleOf(TopRow, LeftColumn)
            End Get
            Set(value As String)
                For r As Integer = TopRow To BottomRow
                    For c As Integer = LeftColumn To RightColumn
                        Owner.Styles(Table.Key(r, c)) = value
                    Next
                Next
            End Set
        End Property
    End Class

    ''' <summary>One cell (or, with column -1, one row); a cell inside a merged range stands for the range's first cell.</summary>
    Public Class Cell
        Inherits CellRange
        Friend Sub New(table As Table, row As Integer, column As Integer)
            MyBase.New(table, row, column, row, column)
        End Sub
        Public Property TextString As String
            Get
                Dim t As String = Nothing
                Return If(Owner.Texts.TryGetValue(Owner.Anchor(TopRow, LeftColumn), t), t, "")
            End Get
            Set(value As String)
                Owner.Texts(Owner.Anchor(TopRow, LeftColumn)) = value
            End Set
        End Property
        Public Property Alignment As CellAlignment
            Get
                Dim a As CellAlignment
                Return If(Owner.Aligns.TryGetValue(Owner.Anchor(TopRow, LeftColumn), a), a, CellAlignment.TopLeft)
            End Get
            Set(value As CellAlignment)
                Owner.Aligns(Owner.Anchor(TopRow, LeftColumn)) = value
            End Set
        End Property
    End Class

    Public Class Column
        Private ReadOnly Owner As Table, Index As Integer
        Friend Sub New(table As Table, index As Integer)
            Owner = table : Me.Index = index
        End Sub
        Public Property Width As Double
            Get
                Return Owner.Widths(Index)
            End Get
            Set(value As Double)
                Owner.Widths(Index) = value
            End Set
        End Property
    End Class

    Public Class Row
        Private ReadOnly Owner As Table, Index As Integer
        Friend Sub New(table As Table, index As Integer)
            Owner = table : Me.Index = index
        End Sub
        Public Property Height As Double
            Get
                Return Owner.Heights(Index)
            End Get
            Set(value As Double)
                Owner.Heights(Index) = value
            End Set
        End Property
    End Class

    ''' <summary>The columns or the rows of a table (Columns(i).Width, Rows(i).Height).</summary>
    Public Class TableLines(Of T)
        Private ReadOnly Sizes As List(Of Double), Make As Func(Of Integer, T)
        Friend Sub New(sizes As List(Of Double), make As Func(Of Integer, T))
            Me.Sizes = sizes : Me.Make = make
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Sizes.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                If index < 0 OrElse index >= Sizes.Count Then Throw New ArgumentOutOfRangeException("eInvalidInput: index " & index)
                Return Make(index)
            End Get
        End Property
    End Class

    ''' <summary>A table placed by its top left corner, its rows running down. Cell texts carry MText codes;
    ''' GenerateLayout sets each row's height from its texts (see MTextLayout), the style's text height for
    ''' the row's type and the cell margins.</summary>
    Public Class Table
        Inherits Entity
        Public Property Position As Point3d
        Friend ReadOnly Widths As New List(Of Double), Heights As New List(Of Double)
        Friend ReadOnly Texts As New Dictionary(Of String, String), Aligns As New Dictionary(Of String, CellAlignment)
        Friend ReadOnly Styles As New Dictionary(Of String, String), Merges As New List(Of Integer())
        Private StyleObject As DBObject, StyleHandle As Long
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "ACAD_TABLE"
            End Get
        End Property
        Friend Shared Function Key(row As Integer, column As Integer) As String
            Return row & "," & column
        End Function
        Friend Sub Check(row As Integer, column As Integer)
            If row < 0 OrElse row >= Heights.Count OrElse column < -1 OrElse column >= Widths.Count Then Throw New ArgumentOutOfRangeException("eInvalidInput: cell " & Key(row, column))
        End Sub
        ''' <summary>The first cell of the merged range holding a cell, else the cell.</summary>
        Friend Function Anchor(row As Integer, column As Integer) As String
            Dim m = MergeOf(row, column)
            Return If(m Is Nothing, Key(row, column), Key(m(0), m(1)))
        End Function
        Private Function MergeOf(row As Integer, column As Integer) As Integer()
            Return Merges.FirstOrDefault(Function(m) row >= m(0) AndAlso row <= m(2) AndAlso column >= m(1) AndAlso column <= m(3))
        End Function

        Public Property TableStyle As ObjectId
            Get
                If StyleObject Is Nothing AndAlso Db IsNot Nothing Then StyleObject = Db.FromHandle(StyleHandle)
                If StyleObject Is Nothing Then
                    Dim dicts = DirectCast(If(Db, HostDatabase()).TableStyleDictionaryId.GetObjectInternal(), DBDictionary)
                    Return dicts("Standard")
                End If
                Return StyleObject.ObjectId
            End Get
            Set(value As ObjectId)
                StyleObject = value.GetObjectInternal()
            End Set
        End Property
        Private ReadOnly Property Style As TableStyle
            Get
                Return DirectCast(TableStyle.GetObjectInternal(), TableStyle)
            End Get
        End Property

        Public Sub SetSize(rows As Integer, columns As Integer)
            Dim st = Style
            While Heights.Count > rows
                Heights.RemoveAt(Heights.Count - 1)
            End While
            While Heights.Count < rows
                Heights.Add(st.TextHeight(RowType.DataRow) + 2 * st.VerticalCellMargin)
            End While
            While Widths.Count > columns
                Widths.RemoveAt(Widths.Count - 1)
            End While
            While Widths.Count < columns
                Widths.Add(2.5)
            End While
        End Sub
        Public ReadOnly Property Cells As CellRange
            Get
                Return New CellRange(Me, 0, 0, Heights.Count - 1, Widths.Count - 1)
            End Get
        End Property
        Public ReadOnly Property Columns As TableLines(Of Column)
            Get
                Return New TableLines(Of Column)(Widths, Function(i) New Column(Me, i))
            End Get
        End Property
        Public ReadOnly Property Rows As TableLines(Of Row)
            Get
                Return New TableLines(Of Row)(Heights, Function(i) New Row(Me, i))
            End Get
        End Property
        Public Sub MergeCells(range As CellRange)
            Merges.RemoveAll(Function(m) m(0) <= range.BottomRow AndAlso m(2) >= range.TopRow AndAlso m(1) <= range.RightColumn AndAlso m(3) >= range.LeftColumn)
            Merges.Add({range.TopRow, range.LeftColumn, range.BottomRow, range.RightColumn})
        End Sub
        Public ReadOnly Property Height As Double
            Get
                Return Heights.Sum()
            End Get
        End Property
        Public ReadOnly Property Width As Double
            Get
                Return Widths.Sum()
            End Get
        End Property

        ''' <summary>The style name of a cell: its own, its row's, else title, header and data rows from the top
        ''' as the table style keeps them.</summary>
        Friend Function StyleOf(row As Integer, column As Integer) As String
            Dim s As String = Nothing
            If Styles.TryGetValue(Key(row, column), s) OrElse Styles.TryGetValue(Key(row, -1), s) Then Return s
            Dim st = Style, first = If(st.IsTitleSuppressed, 0, 1)
            If row < first Then Return "_TITLE"
            If row = first AndAlso Not st.IsHeaderSuppressed Then Return "_HEADER"
            Return "_DATA"
        End Function

        Public Sub GenerateLayout()
            Dim st = Style
            For r As Integer = 0 To Heights.Count - 1
                Heights(r) = st.TextHeight(RowType.DataRow) + 2 * st.VerticalCellMargin
            Next
            For r As Integer = 0 To Heights.Count - 1
                For c As Integer = 0 To Widths.Count - 1
                    Dim m = If(MergeOf(r, c), {r, c, r, c})
                    If m(0) <> r OrElse m(1) <> c Then Continue For
                    Dim kind = RowTypeOf(StyleOf(r, c))
                    Dim text As String = Nothing
                    Texts.TryGetValue(Key(r, c), text)
                    Dim w As Double = 0
                    For k As Integer = m(1) To m(3)
                        w += Widths(k)
                    Next
                    Dim need = MTextLayout.Measure(text, st.TextHeight(kind), Math.Max(w - 2 * st.HorizontalCellMargin, 0.000001)).Height + 2 * st.VerticalCellMargin
                    Dim span = m(2) - m(0) + 1
                    For k As Integer = m(0) To m(2)
                        Heights(k) = Math.Max(Heights(k), need / span)
                    Next
                Next
            Next
        End Sub
        Private Shared Function RowTypeOf(styleName As String) As RowType
            Select Case styleName
                Case "_TITLE" : Return RowType.TitleRow
                Case "_HEADER" : Return RowType.HeaderRow
                Case Else : Return RowType.DataRow
            End Select
        End Function

        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Return BoxExtents(Position, 0, 0, -Height, Width, 0)
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Position = transform.Apply(Position)
            Dim f = transform.ScaleX
            For i As Integer = 0 To Widths.Count - 1
                Widths(i) *= f
            Next
            For i As Integer = 0 To Heights.Count - 1
                Heights(i) *= f
            Next
        End Sub

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            Dim inv = Globalization.CultureInfo.InvariantCulture
            r.Add("position", Position) : r.Add("tablestyle", TableStyle.Handle.ToString())
            r.Add("widths", String.Join(",", Widths.Select(Function(d) d.ToString("R", inv))))
            r.Add("heights", String.Join(",", Heights.Select(Function(d) d.ToString("R", inv))))
            For Each m In Merges
                r.Add("merge", String.Join(",", m))
            Next
            For Each s In Styles
                r.Add("style" & s.Key, s.Value)
            Next
            For Each a In Aligns
                r.Add("align" & a.Key, a.Value.ToString())
            Next
            For Each t In Texts
                r.Add("cell" & t.Key, t.Value)
            Next
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Position = r.GetPoint("position")
            StyleObject = Nothing : StyleHandle = Convert.ToInt64(r.Get("tablestyle", "0"), 16)
            Widths.Clear() : Heights.Clear() : Merges.Clear() : Styles.Clear() : Aligns.Clear() : Texts.Clear()
            Widths.AddRange(r.Get("widths", "").Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(t) Double.Parse(t, inv)))
            Heights.AddRange(r.Get("heights", "").Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(t) Double.Parse(t, inv)))
            For Each m In r.GetAll("merge")
                Merges.Add(m.Split(","c).Select(Function(t) Integer.Parse(t)).ToArray())
            Next
            For Each f In r.Fields
                If f.Key.StartsWith("style") AndAlso f.Key.Contains(",") Then Styles(f.Key.Substring(5)) = f.Value
                If f.Key.StartsWith("align") Then Aligns(f.Key.Substring(5)) = CType([Enum].Parse(GetType(CellAlignment), f.Value), CellAlignment)
                If f.Key.StartsWith("cell") Then Texts(f.Key.Substring(4)) = f.Value
            Next
        End Sub
    End Class

End Namespace
