' Builds a table with one row per layer of the drawing, sorted by name, and sends it to Word.
' Layers are first gathered into a SortedDictionary keyed by name. They are then read again in
' that order to fill thirteen columns, with each linetype name taken from the layer's linetype
' record. When the Word driver is not connected, its last error is echoed and a message box is
' shown instead.
Imports System.Windows.Forms
Imports IntelliCAD.ApplicationServices
Imports Teigha.DatabaseServices

Public Module SecLayerReport

    Public Sub LayerExportSub()

        Dim LclTbl As New DataTable
        LclTbl.TableName = "Layers"
        ' The row code below fills columns by index, 0 to 12, so adding or reordering a column
        ' here means changing those indices too.
        LclTbl.Columns.Add("Status", GetType(Boolean))
        LclTbl.Columns.Add("Name", GetType(String))
        LclTbl.Columns.Add("On", GetType(Boolean))
        LclTbl.Columns.Add("Freeze", GetType(Boolean))
        LclTbl.Columns.Add("Lock", GetType(Boolean))
        LclTbl.Columns.Add("Color", GetType(String))
        LclTbl.Columns.Add("Linetype", GetType(String))
        LclTbl.Columns.Add("Lineweight", GetType(String))
        LclTbl.Columns.Add("Transparency", GetType(Integer))
        LclTbl.Columns.Add("PlotStyle", GetType(String))
        LclTbl.Columns.Add("Plot", GetType(Boolean))
        LclTbl.Columns.Add("NewVP", GetType(String))
        LclTbl.Columns.Add("Description", GetType(String))

        Using LclTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LyTrTb As LayerTable = CType(ActDbs.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
            Dim LnTrTb As LinetypeTable = CType(ActDbs.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)
            ' Keys are the layer names, so rows come out in the default string order of the names.
            Dim SrtDct As New SortedDictionary(Of String, ObjectId)
            For Each RecObj As ObjectId In LyTrTb
                Dim LyrTbl As LayerTableRecord = CType(RecObj.GetObject(OpenMode.ForRead), LayerTableRecord)
                SrtDct.Add(LyrTbl.Name, LyrTbl.ObjectId)
            Next

            For Each AddDct As KeyValuePair(Of String, ObjectId) In SrtDct
                Dim AddObj As ObjectId = AddDct.Value
                Dim LyrTbl As LayerTableRecord = CType(AddObj.GetObject(OpenMode.ForRead), LayerTableRecord)
                Dim LntTbl As LinetypeTableRecord = CType(LyrTbl.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord)
                Dim LclRow As DataRow = LclTbl.Rows.Add()
                LclRow(0) = LyrTbl.IsUsed
                LclRow(1) = LyrTbl.Name
                ' On is stored as the inverse of IsOff, so True means the layer is on.
                LclRow(2) = Not LyrTbl.IsOff
                LclRow(3) = LyrTbl.IsFrozen
                LclRow(4) = LyrTbl.IsLocked
                LclRow(5) = LyrTbl.Color.ToString
                LclRow(6) = LntTbl.Name
                LclRow(7) = SupGenWeights.WeightToString(CInt(LyrTbl.LineWeight), -1, True)
                ' Transparency is shown as a percentage, with 0 meaning opaque: Alpha 255 gives 0,
                ' and Alpha 51 gives 100 - 20 = 80. When the transparency is not set by alpha, the
                ' cell stays DBNull.
                If LyrTbl.Transparency.IsByAlpha Then LclRow(8) = (100 - (LyrTbl.Transparency.Alpha / 255 * 100))
                LclRow(9) = LyrTbl.PlotStyleName
                LclRow(10) = LyrTbl.IsPlottable
                LclRow(11) = LyrTbl.ViewportVisibilityDefault
                LclRow(12) = LyrTbl.Description
            Next
        End Using

        Using LclWrd As New WordComDriver(0, True)
            If LclWrd.Connected Then
                LclWrd.AddTable(LclTbl)
            Else
                EchoString(ActEdt, LclWrd.LastError, True)
                MsgBox("Word Does Not Appear Ready", MsgBoxStyle.Exclamation, "WD2CAD Error")
            End If
        End Using

    End Sub

End Module
