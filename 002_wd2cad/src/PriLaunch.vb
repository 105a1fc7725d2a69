' Lets the user pick a linked table block in the drawing and open its source Word document at the
' linked range. The block's DSTP_WD2CAD xdata is decoded by LinkDataEval into the resolved file
' path and range name.
Imports Microsoft.Win32
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices

Module PriLaunch

    Public Sub LaunchAppDoc()
        ' Start MS-Word document (to source table) ...
        Dim UseOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object To Launch:")
        UseOpt.SetRejectMessage(vbCrLf & "Select only insert objects !!!")
        UseOpt.AddAllowedClass(GetType(Teigha.DatabaseServices.BlockReference), True)
        Dim Res As PromptEntityResult = ActEdt().GetEntity(UseOpt)
        ' Cancelling or failing the pick skips everything without opening a transaction.
        If Res.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
            Using UseTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim UseObj As BlockReference = Res.ObjectId.GetObject(OpenMode.ForRead)

                Dim UseNam As String = UseObj.Name.ToUpper
                ' Only block references whose names begin with WD2CAD are used; any other pick is
                ' ignored without a message.
                If UseNam.StartsWith("WD2CAD") Then
                    ' Get Object Link Info ...
                    Dim UseCod() As Short = Nothing
                    Dim UseVal() As Object = Nothing
                    If XdataGet(UseObj, "DSTP_WD2CAD", UseCod, UseVal) Then
                        Dim LnkDat As LinkDataType = LinkDataEval(UseVal)
                        ' Opens the resolved file, selects the linked range, then brings Word to
                        ' the front for the user.
                        Using UseWord As New WordComDriver(-2, True)
                            UseWord.ShowOpen(LnkDat.FilAct)
                            UseWord.ShowRange(LnkDat.LnkNam)
                            UseWord.WordOpened = False
                            UseWord.Activate()
                        End Using
                    End If
                End If
                ' The transaction only read the object, so committing changes nothing in the
                ' drawing.
                UseTrans.Commit()
            End Using
        End If
    End Sub

End Module
