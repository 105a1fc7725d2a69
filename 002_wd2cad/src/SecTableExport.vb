' Copies one picked table entity into a DataGridView with SupExtDataGrid.FillFromTable and passes
' that grid to Word. The grid exists only for this export and is disposed afterwards.
Imports System.Windows.Forms
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices

Public Module SecTableExport

    Public Sub TableExportSub()

        Dim EntOpt As New PromptEntityOptions(vbCrLf & "DS> Select Table to Export:")
        EntOpt.SetRejectMessage(vbCrLf & "Select only table objects !!!")
        EntOpt.AddAllowedClass(GetType(Table), True)
        Dim EntRsl As PromptEntityResult = ActEdt.GetEntity(EntOpt)

        If EntRsl.Status = PromptStatus.OK Then

            Using LclGrd As New DataGridView
                ' With the add-row and the row headers turned off, the grid holds only the table's
                ' own rows and columns, with no blank new-row placeholder.
                LclGrd.AllowUserToAddRows = False
                LclGrd.RowHeadersVisible = False

                Using ExtTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                    Dim ValTbl As Table = EntRsl.ObjectId.GetObject(OpenMode.ForRead)
                    SupExtDataGrid.FillFromTable(LclGrd, ValTbl)
                    ExtTrn.Commit()
                End Using

                Using LclWrd As New WordComDriver(0, True)
                    If LclWrd.Connected Then
                        LclWrd.AddGrid(LclGrd)
                    Else
                        EchoString(ActEdt, LclWrd.LastError, True)
                        MsgBox("Word Does Not Appear Ready", MsgBoxStyle.Exclamation, "WD2CAD Error")
                    End If
                End Using
            End Using

        End If

    End Sub

End Module
