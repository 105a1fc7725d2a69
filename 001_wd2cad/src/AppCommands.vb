Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Class AppCommands

    ''' <summary>
    ''' Prompts for a centre, drags the radius through CircleJig, then appends the circle to the
    ''' current space in one transaction.
    ''' </summary>
    <CommandMethod("WD2CADCJ")>
    Public Shared Sub WD2CADCJ()
        Dim ActDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim PntRsl As PromptPointResult = ActDoc.Editor.GetPoint(vbCrLf & "DS> Circle Center:")
        If PntRsl.Status = PromptStatus.OK Then
            ' The circle starts with radius 1 and is added only when the drag ends OK.
            Dim JigCir As New Circle(PntRsl.Value, Vector3d.ZAxis, 1.0)
            If ActDoc.Editor.Drag(New CircleJig(JigCir)).Status = PromptStatus.OK Then
                Using ActTrn As Transaction = ActDoc.Database.TransactionManager.StartTransaction()
                    ' Opened for write because appending an entity changes the space's record.
                    Dim CurSpc As BlockTableRecord = ActTrn.GetObject(ActDoc.Database.CurrentSpaceId, OpenMode.ForWrite)
                    ' Takes the current layer and colour, with linetype ByLayer, before the circle
                    ' joins the drawing.
                    JigCir.SetDatabaseDefaults()
                    CurSpc.AppendEntity(JigCir)
                    ActTrn.AddNewlyCreatedDBObject(JigCir, True)
                    ' Without Commit, disposing the transaction at End Using discards the new
                    ' circle.
                    ActTrn.Commit()
                End Using
            End If
        End If
    End Sub

End Class
