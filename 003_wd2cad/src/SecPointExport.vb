' Exports the points of user-selected entities to Word as a table of coordinates. The selection
' accepts any entity type, and each entity's points come from SupExtEntity.Points inside a read
' transaction. Every point becomes one DataTable row tagged with its owning entity's handle. The
' table is sent to Word only after the transaction ends, and a cancelled selection exports
' nothing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Module SecPointExport

    Public Sub PointExportSub()
        EchoString(SupExtEditor.ActEdt, "DS> Select Objects to Export ...", True)

        Dim TypValues As New List(Of TypedValue)
        With TypValues
            ' DXF group code 0 is the entity type, and the wildcard lets every type through.
            .Add(New TypedValue(0, "*"))
        End With
        Dim SelFilter = New SelectionFilter(TypValues.ToArray)

        Dim SelectionResult = ActEdt.GetSelection(SelFilter)
        If SelectionResult.Status = PromptStatus.OK Then
            'Define Point array
            Dim Points_Table As DataTable = New DataTable
            Points_Table.TableName = "Points"
            Points_Table.Columns.Add("Vertex", GetType(Int32))
            Points_Table.Columns.Add("XCoord", GetType(Double))
            Points_Table.Columns.Add("YCoord", GetType(Double))
            Points_Table.Columns.Add("ZCoord", GetType(Double))
            Points_Table.Columns.Add("ObjectId", GetType(String))
            Dim DataRow As DataRow

            Using ActiveTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each ObjectIdElem As ObjectId In SelectionResult.Value.GetObjectIds
                    ' Numbering restarts at 1 for each entity, so an entity yielding three points
                    ' gives vertices 1, 2, 3, and the handle column tells entities apart.
                    Dim VertexNumber As Int32 = 1
                    Dim ent As Entity
                    ent = CType(ObjectIdElem.GetObject(OpenMode.ForRead), Entity)
                    Dim Points3d As List(Of Point3d) = SupExtEntity.Points(ent, 0)
                    For Each P3dElem In Points3d
                        DataRow = Points_Table.Rows.Add()
                        DataRow(0) = VertexNumber
                        DataRow(1) = P3dElem.X
                        DataRow(2) = P3dElem.Y
                        DataRow(3) = P3dElem.Z
                        ' Handle.Value is a Long, so this stores the handle in decimal rather than
                        ' the usual hexadecimal form.
                        DataRow(4) = ent.ObjectId.Handle.Value.ToString
                        VertexNumber += 1
                    Next
                Next
            End Using

            'Open the active Word Session
            Using MyWordCom As New WordComDriver(0, True)
                If MyWordCom.Connected() Then
                    MyWordCom.AddTable(Points_Table)
                Else
                    EchoString(ActEdt, MyWordCom.LastError, True)
                    MsgBox("Word Does Not Appear Ready", MsgBoxStyle.Exclamation, "WD2CAD Error")
                End If
            End Using
        End If
    End Sub
End Module
