' Stand-in for Microsoft Excel (a plain replacement, not the product): what the grid export to Excel
' reaches through late binding (CreateObject("Excel.Application") finds the class below by its
' ProgId): a workbook with one sheet whose cells keep the values set into them.
Imports System.Runtime.InteropServices

Namespace OfficeStandIn.Excel
    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application
        ''' <summary>Every Excel started and not quit, first started first.</summary>
        Friend Shared ReadOnly Running As New List(Of Application)

        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        Public Sub New()
            Running.Add(Me)
        End Sub

        Public Sub Quit()
            Running.Remove(Me)
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly List As New List(Of Workbook)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function Add(Optional Template As Object = Nothing) As Workbook
            Dim book As New Workbook
            List.Add(book)
            Return book
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As New Worksheets

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return Worksheets(1)
            End Get
        End Property
    End Class

    Public Class Worksheets
        Private ReadOnly List As New List(Of Worksheet) From {New Worksheet With {.Name = "Sheet1"}}

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As Worksheet
            Get
                Return List(Index - 1)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Friend ReadOnly Values As New Dictionary(Of (Row As Integer, Column As Integer), Object)
        Public Property Name As String

        Public ReadOnly Property Cells(RowIndex As Integer, ColumnIndex As Integer) As Range
            Get
                Return New Range(Me, RowIndex, ColumnIndex)
            End Get
        End Property

        ''' <summary>What EXCEL TYPE prints: the used cells from A1 on, a row a line, cells tab-separated.</summary>
        Friend Function Listing() As String
            Dim sb As New Text.StringBuilder("Excel: " & Name)
            If Values.Count = 0 Then Return sb.ToString()
            Dim rows = Values.Keys.Max(Function(k) k.Row), cols = Values.Keys.Max(Function(k) k.Column)
            For r = 1 To rows
                Dim row = r
                sb.Append(vbLf & String.Join(vbTab, Enumerable.Range(1, cols).Select(Function(c) Convert.ToString(Cells(row, c).Value, Globalization.CultureInfo.InvariantCulture))))
            Next
            Return sb.ToString()
        End Function
    End Class

    ''' <summary>One cell; an empty value clears it.</summary>
    Public Class Range
        Private ReadOnly Sheet As Worksheet, Row As Integer, Column As Integer

        Friend Sub New(sheet As Worksheet, row As Integer, column As Integer)
            Me.Sheet = sheet
            Me.Row = row
            Me.Column = column
        End Sub

        Public Property Value As Object
            Get
                Dim v As Object = Nothing
                Sheet.Values.TryGetValue((Row, Column), v)
                Return v
            End Get
            Set(v As Object)
                If v Is Nothing OrElse v.Equals("") Then Sheet.Values.Remove((Row, Column)) Else Sheet.Values((Row, Column)) = v
            End Set
        End Property
    End Class
End Namespace
