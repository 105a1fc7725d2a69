' Copies a grid of drawing text into a Word table. The user picks Linework or Freetext, and the
' choice is remembered in the registry as the next default. Freetext selects TEXT and MTEXT
' arranged in rows and columns. Linework selects LINE objects surrounding the text. Either
' selection goes to SupExtText.Array2Table, with its first flag telling it whether lines were
' given. A resulting grid is added to a Word document through an activated driver.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Module SecAnnoExport

Public Sub AnnoExportSub()

    Dim PrmOpts As PromptKeywordOptions
    Dim PrmRslt As PromptResult
    Dim SlcRsl As PromptSelectionResult
    Dim LclTrn As Transaction
    Dim DocTab As DataGridView
    Dim EntFlt As SelectionFilter
    Dim DatTyp As List(Of TypedValue)

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")                            ' NEW (18Oct2011)
    Dim SubKey As String = "WD2CADTAE"
    PrmOpts = New PromptKeywordOptions(vbCrLf & "DS> Method:")
    PrmOpts.Keywords.Add("Linework")
    PrmOpts.Keywords.Add("Freetext")
    ' The stored method, or "Freetext" when none is stored, is offered as the default, and
    ' AllowNone lets Enter accept it.
    PrmOpts.Keywords.Default = SupExtRegistry.RegGetValue("WD2CAD", SubKey, "ScnMth", "Freetext")
    PrmOpts.AllowNone = True
    PrmRslt = SupExtEditor.ActEdt.GetKeywords(PrmOpts)
    If PrmRslt.Status = PromptStatus.OK Then
        DocTab = Nothing
        ' The choice is saved before any selection, so it is remembered even if the selection is
        ' then cancelled.
        SupExtRegistry.RegPutValue("WD2CAD", SubKey, "ScnMth", PrmRslt.StringResult)
        Select Case PrmRslt.StringResult
            Case "Freetext"
                DatTyp = New List(Of TypedValue)
                DatTyp.Add(New TypedValue(0, "TEXT,MTEXT"))
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select a Rectangular Array of Text/Mtext ...", True)
                EntFlt = New SelectionFilter(DatTyp.ToArray)
                SlcRsl = SupExtEditor.ActEdt.GetSelection(EntFlt)
                If SlcRsl.Status = PromptStatus.OK Then
                    ' This transaction only lets Array2Table open objects. It is disposed without
                    ' Commit, so nothing done during the conversion stays in the drawing.
                    LclTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Try
                        DocTab = SupExtText.Array2Table(New List(Of ObjectId)(SlcRsl.Value.GetObjectIds), False, True)
                    Finally
                        If LclTrn IsNot Nothing Then
                            LclTrn.Dispose()
                        End If
                    End Try
                End If
            Case "Linework"
                DatTyp = New List(Of TypedValue)
                DatTyp.Add(New TypedValue(0, "LINE"))
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Line Objects Surrounding Text/Mtext ...", True)
                EntFlt = New SelectionFilter(DatTyp.ToArray)
                SlcRsl = SupExtEditor.ActEdt.GetSelection(EntFlt)
                If SlcRsl.Status = PromptStatus.OK Then
                    LclTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Try
                        DocTab = SupExtText.Array2Table(New List(Of ObjectId)(SlcRsl.Value.GetObjectIds), True, True)
                    Finally
                        If LclTrn IsNot Nothing Then
                            LclTrn.Dispose()
                        End If
                    End Try
                End If
        End Select
        ' DocTab is still Nothing when the selection was cancelled, so Word is not started.
        If DocTab Is Nothing = False Then
            Using WrdClt As New WordComDriver(-1, True)                 ' create activated instance of word
                WrdClt.AddGrid(DocTab)                                  ' add cart as grid to word doc
                WrdClt.WordOpened = False                               ' release activation of word
            End Using                                                   ' release instance of word
        End If
    End If

End Sub

End Module
