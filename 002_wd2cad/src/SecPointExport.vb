' Lists the points of every selected object in a Word table. Each object's points come from
' SupExtEntity.Points and are written as rows holding a vertex number, X, Y, Z and the object's
' handle. The handle column ties each row back to its object.
Imports System.Windows.Forms
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Friend Module SecPointExport

    Public Sub PointExportSub()

        EchoString(ActEdt, "DS> Select Objects to Export ...", True)
        Dim LisTyp As New List(Of TypedValue)
        ' The wildcard start value admits every entity type.
        LisTyp.Add(New TypedValue(DxfCode.Start, "*"))
        Dim SlcFlt As New SelectionFilter(LisTyp.ToArray)
        Dim SlcRsl As PromptSelectionResult = ActEdt.GetSelection(SlcFlt)

        If SlcRsl.Status = PromptStatus.OK Then

            Dim LclTbl As New DataTable
            LclTbl.TableName = "Points"
            LclTbl.Columns.Add("Vertex", GetType(Integer))
            LclTbl.Columns.Add("XCoord", GetType(Double))
            LclTbl.Columns.Add("YCoord", GetType(Double))
            LclTbl.Columns.Add("ZCoord", GetType(Double))
            LclTbl.Columns.Add("ObjectId", GetType(String))

            Using LclTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                For Each SrcOid As ObjectId In SlcRsl.Value.GetObjectIds
                    ' Numbering restarts at 1 for each object, so a row is identified by its
                    ' handle together with its vertex number.
                    Dim IndVrt As Integer = 1
                    Dim SrcEnt As Entity = SrcOid.GetObject(OpenMode.ForRead)
                    Dim PntLst As List(Of Point3d) = SupExtEntity.Points(SrcEnt, 0)

                    For Each SrcPnt As Point3d In PntLst
                        Dim LclRow As DataRow = LclTbl.Rows.Add()
                        LclRow(0) = IndVrt
                        LclRow(1) = SrcPnt.X
                        LclRow(2) = SrcPnt.Y
                        LclRow(3) = SrcPnt.Z
                        ' Handle.Value is a 64-bit integer, and it is written here in decimal.
                        LclRow(4) = SrcEnt.ObjectId.Handle.Value.ToString
                        IndVrt += 1
                    Next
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
        End If
    End Sub

End Module
