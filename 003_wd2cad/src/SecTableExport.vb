' Copies the contents of one picked AutoCAD table into Word. The picked entity is loaded into an
' off-screen DataGridView through SupExtDataGrid.FillFromTable inside a transaction. The grid is
' then handed to the Word driver, which must finish before the grid is disposed.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Public Module SecTableExport

    Public Sub TableExportSub()
        Dim PromptEntOptions As New PromptEntityOptions(vbCrLf & "DS> Select Table to Export:")
        Dim PromptEntResult As PromptEntityResult

        ' The reject message is set before AddAllowedClass, which the API requires; the True
        ' argument accepts Table itself only, not derived classes.
        PromptEntOptions.SetRejectMessage(vbCrLf & "Select only table objects !!!")
        PromptEntOptions.AddAllowedClass(GetType(Table), True)

        'Select the table to write in CAD
        PromptEntResult = ActEdt.GetEntity(PromptEntOptions)

        If PromptEntResult.Status = PromptStatus.OK Then
            Using dataGrid As New System.Windows.Forms.DataGridView
                ' Turning off the blank new-row keeps an empty trailing row out of the grid passed
                ' to Word.
                dataGrid.AllowUserToAddRows = False
                dataGrid.RowHeadersVisible = False
                'Load dataGrid from table
                Using ActiveTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim Tbl As Table = CType(PromptEntResult.ObjectId.GetObject(OpenMode.ForRead), Table)
                    SupExtDataGrid.FillFromTable(dataGrid, Tbl)
                    ActiveTrans.Commit()
                End Using

                'Open the active Word Session
                Using MyWordCom As New WordComDriver(0, True)
                    If MyWordCom.Connected() Then
                        MyWordCom.AddGrid(dataGrid)
                    Else
                        EchoString(ActEdt, MyWordCom.LastError, True)
                        MsgBox("Word Does Not Appear Ready", MsgBoxStyle.Exclamation, "WD2CAD Error")
                    End If
                End Using
            End Using
        End If

    End Sub

End Module
