' Exports an arrangement of text from the drawing to Word as a grid. The user picks a method,
' Linework or Freetext. The choice is stored under the WD2CAD key for this command and is offered
' as the default next time. Each method limits the selection to its own entity types and passes
' the IDs to SupExtText.Array2Table, with True or False as the second flag. A grid is sent to
' WordComDriver only when one was built.
Imports System.Windows.Forms
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices

Public Module SecAnnoExport

    Public Sub AnnoExportSub()

        SetCommandHelp(ActEdt, "")

        Dim LclCmd As String = "WD2CADTAE"

        Dim PrmOpts As New PromptKeywordOptions(vbCrLf & "DS> Method:")
        PrmOpts.Keywords.Add("Linework")
        PrmOpts.Keywords.Add("Freetext")
        ' The default is read with RegGetValue, with Freetext passed as the fallback argument.
        PrmOpts.Keywords.Default = RegGetValue("WD2CAD", LclCmd, "ScnMth", "Freetext")
        PrmOpts.AllowNone = True
        Dim PrmRslt As PromptResult = ActEdt.GetKeywords(PrmOpts)

        If PrmRslt.Status = PromptStatus.OK Then

            Dim LclGrd As DataGridView = Nothing

            RegPutValue("WD2CAD", LclCmd, "ScnMth", PrmRslt.StringResult)
            Select Case PrmRslt.StringResult
                Case "Linework"
                    Dim LisTyp As New List(Of TypedValue)
                    ' The filter admits only LINE entities, matching the prompt that asks for the
                    ' lines around the text.
                    LisTyp.Add(New TypedValue(DxfCode.Start, "LINE"))
                    EchoString(ActEdt, "DS> Select Line Objects Surrounding Text/Mtext ...", True)
                    Dim SlcFlt As New SelectionFilter(LisTyp.ToArray)
                    Dim SlcRsl As PromptSelectionResult = ActEdt.GetSelection(SlcFlt)
                    If SlcRsl.Status = PromptStatus.OK Then
                        ' The transaction is disposed without Commit, so it is aborted once
                        ' Array2Table returns. LclGrd stays Nothing if the selection is cancelled.
                        Using LclTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                            LclGrd = SupExtText.Array2Table(New List(Of ObjectId)(SlcRsl.Value.GetObjectIds), True, True)
                        End Using
                    End If

                Case "Freetext"
                    Dim LisTyp As New List(Of TypedValue)
                    ' A comma-separated start value lets both TEXT and MTEXT through the filter.
                    LisTyp.Add(New TypedValue(DxfCode.Start, "TEXT,MTEXT"))
                    EchoString(ActEdt, "DS> Select a Rectangular Array of Text/Mtext ...", True)
                    Dim SlcFlt As New SelectionFilter(LisTyp.ToArray)
                    Dim SlcRsl As PromptSelectionResult = ActEdt.GetSelection(SlcFlt)
                    If SlcRsl.Status = PromptStatus.OK Then
                        Using LclTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                            LclGrd = SupExtText.Array2Table(New List(Of ObjectId)(SlcRsl.Value.GetObjectIds), False, True)
                        End Using
                    End If

            End Select

            If LclGrd IsNot Nothing Then
                Using LclWrd As New WordComDriver(-1, True)
                    LclWrd.AddGrid(LclGrd)
                    LclWrd.WordOpened = False
                End Using
            End If

        End If

    End Sub

End Module
