' Data grids: filled from a CAD table, and sent as text to the clipboard, a file or the browser,
' or as a table to the drawing, Excel or Word.
#If ACAD Then
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
#ElseIf ICAD Then
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices
#Else
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
#End If

Public Module SupExtDataGrid

    ''' <summary>Makes Grd's columns and rows those of the CAD table Tbl, cell by cell.</summary>
    Public Sub FillFromTable(ByVal Grd As DataGridView, ByVal Tbl As Table)
        Grd.Rows.Clear()
        Grd.ColumnCount = Tbl.Columns.Count
        For RowIdx As Integer = 0 To Tbl.Rows.Count - 1
            Dim RowTxt(Tbl.Columns.Count - 1) As Object
            For ColIdx As Integer = 0 To Tbl.Columns.Count - 1
                RowTxt(ColIdx) = Tbl.Cells(RowIdx, ColIdx).TextString
            Next
            Grd.Rows.Add(RowTxt)
        Next
    End Sub

    ''' <summary>The grid as text, the column headers first, then each row, cells "" when empty.</summary>
    Private Function GridText(ByVal Grd As DataGridView) As List(Of String())
        Dim GrdTxt As New List(Of String())
        GrdTxt.Add(Grd.Columns.Cast(Of DataGridViewColumn).Select(Function(GrdCol) GrdCol.HeaderText).ToArray)
        For Each GrdRow As DataGridViewRow In Grd.Rows
            If Not GrdRow.IsNewRow Then GrdTxt.Add(GrdRow.Cells.Cast(Of DataGridViewCell).Select(Function(GrdCel) Convert.ToString(GrdCel.Value)).ToArray)
        Next
        Return GrdTxt
    End Function

    Private Function TabText(ByVal Grd As DataGridView) As String
        Return String.Join(vbCrLf, GridText(Grd).Select(Function(RowTxt) String.Join(vbTab, RowTxt)))
    End Function

    ''' <summary>Puts the grid on the clipboard as tab-separated text.</summary>
    Public Sub SendToClipboard(ByVal Grd As DataGridView)
        Clipboard.SetText(TabText(Grd))
    End Sub

    ''' <summary>
    ''' Saves the grid in a file the user picks, offered as WD2CAD.txt in the drawing's folder:
    ''' tab-separated text, or CSV for a .csv name.
    ''' </summary>
    Public Sub SendToFile(ByVal Grd As DataGridView)
        Using SavDlg As New SaveFileDialog
            SavDlg.Filter = "Text (tab separated)|*.txt|CSV (comma separated)|*.csv"
            SavDlg.InitialDirectory = SupExtEditor.Prefix(SupExtEditor.ActEdt)
            SavDlg.FileName = "WD2CAD.txt"
            If SavDlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            If IO.Path.GetExtension(SavDlg.FileName).ToLower = ".csv" Then
                IO.File.WriteAllLines(SavDlg.FileName, GridText(Grd).Select(
                    Function(RowTxt) String.Join(",", RowTxt.Select(Function(CelTxt) """" & CelTxt.Replace("""", """""") & """"))))
            Else
                IO.File.WriteAllText(SavDlg.FileName, TabText(Grd) & vbCrLf)
            End If
        End Using
    End Sub

    ''' <summary>Writes the grid as an HTML page in the temporary folder and opens it in the browser.</summary>
    Public Sub SendToBrowser(ByVal Grd As DataGridView)
        Dim GrdTxt As List(Of String()) = GridText(Grd)
        Dim HtmTxt As New System.Text.StringBuilder("<!DOCTYPE html>" & vbCrLf & "<html><head><meta charset=""utf-8""><title>WD2CAD</title></head><body><table border=""1"">" & vbCrLf)
        For RowIdx As Integer = 0 To GrdTxt.Count - 1
            Dim CelTag As String = If(RowIdx = 0, "th", "td")
            HtmTxt.Append("<tr>")
            For Each CelTxt As String In GrdTxt(RowIdx)
                HtmTxt.Append("<" & CelTag & ">" & Net.WebUtility.HtmlEncode(CelTxt) & "</" & CelTag & ">")
            Next
            HtmTxt.Append("</tr>" & vbCrLf)
        Next
        HtmTxt.Append("</table></body></html>" & vbCrLf)
        Dim HtmFil As String = IO.Path.Combine(IO.Path.GetTempPath, "WD2CAD_" & SupExtDateTime.DateTimeKey(Nothing) & ".htm")
        IO.File.WriteAllText(HtmFil, HtmTxt.ToString)
        SupExtEditor.ShellOpen(SupExtEditor.ActEdt, HtmFil)
    End Sub

    ''' <summary>Places the grid as a CAD table, its upper left corner at a point the user picks.</summary>
    Public Sub SendToTable(ByVal Grd As DataGridView)
        Dim GrdTxt As List(Of String()) = GridText(Grd)
        Dim InsRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(New PromptPointOptions(vbLf & "DS> Pick Table Insertion Point:"))
        If InsRes.Status <> PromptStatus.OK Then Exit Sub
        Using TblTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim GrdTbl As New Table
            GrdTbl.SetDatabaseDefaults()
            GrdTbl.Position = InsRes.Value
            GrdTbl.SetSize(GrdTxt.Count, Grd.ColumnCount)
            For RowIdx As Integer = 0 To GrdTxt.Count - 1
                For ColIdx As Integer = 0 To Grd.ColumnCount - 1
                    GrdTbl.Cells(RowIdx, ColIdx).TextString = GrdTxt(RowIdx)(ColIdx)
                Next
            Next
            GrdTbl.GenerateLayout()
            SupExtDatabase.ActSpc.AppendEntity(GrdTbl)
            TblTrn.AddNewlyCreatedDBObject(GrdTbl, True)
            TblTrn.Commit()
        End Using
    End Sub

    ''' <summary>Puts the grid on the sheet of a new Excel workbook. Flag: the parts pass False.</summary>
    Public Sub SendToExcel(ByVal Grd As DataGridView, ByVal Flag As Boolean)
        Dim GrdTxt As List(Of String()) = GridText(Grd)
        Dim XlsApp As Object = CreateObject("Excel.Application")
        XlsApp.Visible = True
        Dim XlsSht As Object = XlsApp.Workbooks.Add().ActiveSheet
        For RowIdx As Integer = 0 To GrdTxt.Count - 1
            For ColIdx As Integer = 0 To GrdTxt(RowIdx).Length - 1
                XlsSht.Cells(RowIdx + 1, ColIdx + 1).Value = GrdTxt(RowIdx)(ColIdx)
            Next
        Next
    End Sub

    ''' <summary>Puts the grid's rows as a table in a new Word document, left open. Flag: the parts pass False.</summary>
    Public Sub SendToWord(ByVal Grd As DataGridView, ByVal Flag As Boolean)
        Using WrdDrv As New WordComDriver(-1, True)
            WrdDrv.AddGrid(Grd)
            WrdDrv.WordOpened = False
        End Using
    End Sub

End Module
