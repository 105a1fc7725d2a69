' Turns a rectangular arrangement of drawing text into a grid and sends it to Word. The user picks
' a method: either text and mtext laid out as a grid, or lines framing the text. The choice is
' stored in the registry under WD2CADTAE and becomes the next default. The chosen objects are
' handed to Array2Table inside a transaction, and any resulting DataGridView is pushed to Word
' through WordComDriver.AddGrid.
Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices

Public Module SecAnnoExport
    Public Sub AnnoExportSub()
        Dim PrmOpts As PromptKeywordOptions
        Dim PrmRslt As Bricscad.EditorInput.PromptResult, LclCmd As String
        Dim SelFlt1 As SelectionFilter, SelFlt2 As SelectionFilter, SelPrm As PromptSelectionResult

        ActEdt.SetCommandHelp("")
        LclCmd = "WD2CADTAE"
        PrmOpts = New PromptKeywordOptions(vbCrLf & "DS> Method:")
        PrmOpts.Keywords.Add("Linework") : PrmOpts.Keywords.Add("Freetext")
        ' The last stored method becomes the default, with Freetext used when nothing has been
        ' stored yet.
        PrmOpts.Keywords.Default = regGetValue("WD2CAD", LclCmd, "ScnMth", "Freetext") : PrmOpts.AllowNone = True
        PrmRslt = ActEdt.GetKeywords(PrmOpts)
        If (PrmRslt.Status = PromptStatus.OK) Then
            Dim WrkTab As DataGridView = Nothing
            ' The answer is saved before any selection, so the default changes even if the
            ' selection is then cancelled.
            Call regPutValue("WD2CAD", LclCmd, "ScnMth", PrmRslt.StringResult)
            Select Case PrmRslt.StringResult
                Case "Freetext"
                    Dim NxtFlt As New List(Of TypedValue)
                    NxtFlt.Add(New TypedValue(0, "TEXT,MTEXT"))
                    EchoString(ActEdt, "DS> Select a Rectangular Array of Text/Mtext ...", True)
                    SelFlt1 = New SelectionFilter(NxtFlt.ToArray) : SelPrm = ActEdt.GetSelection(SelFlt1)
                    If (SelPrm.Status = PromptStatus.OK) Then
                        Using CadTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                            ' The second argument tells Array2Table whether the ids are the text
                            ' itself (False) or framing lines (True); the third is True in both
                            ' branches.
                            WrkTab = Array2Table(New List(Of ObjectId)(SelPrm.Value.GetObjectIds), False, True)
                        End Using ' Using CadTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                    End If ' (SelPrm.Status = PromptStatus.OK)
                Case "Linework"
                    Dim NxtFlt As New List(Of TypedValue)
                    NxtFlt.Add(New TypedValue(0, "LINE"))
                    EchoString(ActEdt, "DS> Select Line Objects Surrounding Text/Mtext ...", True)
                    SelFlt2 = New SelectionFilter(NxtFlt.ToArray) : SelPrm = ActEdt.GetSelection(SelFlt2)
                    If (SelPrm.Status = PromptStatus.OK) Then
                        Using CadTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                            WrkTab = Array2Table(New List(Of ObjectId)(SelPrm.Value.GetObjectIds), True, True)
                        End Using ' Using CadTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                    End If ' (SelPrm.Status = PromptStatus.OK) 
            End Select
            ' WrkTab stays Nothing when the selection is cancelled, so Word is contacted only
            ' after a table has been built.
            If (WrkTab IsNot Nothing) Then
                Using MSWApp As New WordComDriver(-1, True)
                    Call MSWApp.AddGrid(WrkTab) : MSWApp.WordOpened = False
                End Using ' Using MSWApp As New WordComDriver()
            End If ' (WrkTab IsNot Nothing)
        End If ' (PrmRslt.Status = PromptStatus.OK)
    End Sub

End Module
