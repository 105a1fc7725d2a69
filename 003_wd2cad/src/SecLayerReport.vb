' Builds a report of every layer in the active drawing and sends it to Word as a table. Layer
' records are read inside one transaction, ordered by name through a sorted dictionary, and turned
' into one DataTable row each, with column positions fixed by the order the columns are added.
' After the transaction closes, the finished table goes to a Word driver. If no Word session is
' reachable, the driver's last error is echoed to the editor and a message box is shown.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Module SecLayerReport

    Public Sub LayerExportSub()
        ' Create the data table.
        Dim Layers_Table As New DataTable
        Layers_Table.TableName = "Layers"
        Dim DataRow As DataRow
        ' Row cells below are filled by index, so this column order is the contract: inserting or
        ' reordering a column here shifts the meaning of every later DataRow(n) assignment.
        Layers_Table.Columns.Add("Status", GetType(Boolean))
        Layers_Table.Columns.Add("Name", GetType(String))
        Layers_Table.Columns.Add("On", GetType(Boolean))
        Layers_Table.Columns.Add("Freeze", GetType(Boolean))
        Layers_Table.Columns.Add("Lock", GetType(Boolean))
        Layers_Table.Columns.Add("Color", GetType(String))
        Layers_Table.Columns.Add("Linetype", GetType(String))
        Layers_Table.Columns.Add("Lineweight", GetType(String))
        Layers_Table.Columns.Add("Transparency", GetType(Int32))
        Layers_Table.Columns.Add("PlotStyle", GetType(String))
        Layers_Table.Columns.Add("Plot", GetType(Boolean))
        Layers_Table.Columns.Add("NewVP", GetType(String))
        Layers_Table.Columns.Add("Description", GetType(String))

        Using ActiveTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            'Load sorted list
            Dim LayerDictionary As New SortedDictionary(Of String, ObjectId)
            Dim LayerTbl = CType(ActDbs.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
            Dim LinetypeTbl = CType(ActDbs.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)

            ' The layer table enumerates in database order; copying name-to-id pairs into the
            ' SortedDictionary makes the next loop emit rows alphabetically by the default string
            ' comparer.
            For Each LayerTblrecId As ObjectId In LayerTbl
                Dim LayerTblRec = CType(LayerTblrecId.GetObject(OpenMode.ForRead), LayerTableRecord)
                LayerDictionary.Add(LayerTblRec.Name, LayerTblRec.ObjectId)
            Next

            For Each KvpObjectId In LayerDictionary
                Dim LayerTblRec = CType(KvpObjectId.Value.GetObject(OpenMode.ForRead), LayerTableRecord)
                Dim LinetypeTblRec = CType(LayerTblRec.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord)

                DataRow = Layers_Table.Rows.Add()
                DataRow(0) = LayerTblRec.IsUsed
                DataRow(1) = LayerTblRec.Name
                ' The On column is the inverse of IsOff, so True means the layer is displayed.
                DataRow(2) = Not LayerTblRec.IsOff
                DataRow(3) = LayerTblRec.IsFrozen
                DataRow(4) = LayerTblRec.IsLocked
                DataRow(5) = LayerTblRec.Color.ToString
                DataRow(6) = LinetypeTblRec.Name
                DataRow(7) = WeightToString(CInt(LayerTblRec.LineWeight), -1, True)
                ' Alpha runs from 0 to 255 with 255 opaque, so opacity is turned into a
                ' transparency percentage, e.g. alpha 127 gives 100 - 49.8 = 50.2. Other
                ' transparency methods leave the cell DBNull.
                If LayerTblRec.Transparency.IsByAlpha Then
                    DataRow(8) = 100 - (LayerTblRec.Transparency.Alpha / 255 * 100)
                End If
                DataRow(9) = LayerTblRec.PlotStyleName
                DataRow(10) = LayerTblRec.IsPlottable
                DataRow(11) = LayerTblRec.ViewportVisibilityDefault
                DataRow(12) = LayerTblRec.Description
            Next

        End Using

        'Open the active Word Session
        Using MyWordCom As New WordComDriver(0, True)
            If MyWordCom.Connected() Then
                MyWordCom.AddTable(Layers_Table)
            Else
                EchoString(ActEdt, MyWordCom.LastError, True)
                MsgBox("Word Does Not Appear Ready", MsgBoxStyle.Exclamation, "WD2CAD Error")
            End If

        End Using

    End Sub

End Module
