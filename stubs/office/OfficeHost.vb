' Stand-in for Word and Excel (a plain replacement, not the products): the CAD host stand-in calls
' Start when it starts and hands every typed line to RunLine first.
' Start patches (Lib.Harmony) three calls that Windows answers for every COM client and Mono does not:
' Marshal.GetActiveObject("Word.Application") finds the running stand-in Word, Marshal.ReleaseComObject
' accepts a stand-in object, Interaction.AppActivate finds a stand-in window by its title.
' RunLine takes what a user does in Word and Excel:
' The WORD words act on the Word in front (the last started that still runs), as GetActiveObject does.
'   WORD OPEN <file>            starts Word when none runs, opens the RTF file, makes it active
'   WORD SELECT ALL | <bookmark> | <start> <length>
'   WORD SAVE [<file>]          saves the active document (as RTF)
'   WORD TYPE                   prints the active document: text, tables as tab-separated rows, bookmarks, pictures
'   WORD QUIT
'   EXCEL TYPE                  prints the active sheet's used cells as tab-separated rows
Imports System.Runtime.InteropServices
Imports HarmonyLib

Namespace OfficeStandIn
    Public Module OfficeHost
        Private HostTitle As Func(Of String)

        ''' <summary>Called once by the CAD host at start; hostCaption gives its main window's caption.</summary>
        Public Sub Start(hostCaption As Func(Of String))
            HostTitle = hostCaption
            Dim h As New Harmony("wd2cad.office")
            h.Patch(GetType(Marshal).GetMethod("GetActiveObject", {GetType(String)}), New HarmonyMethod(GetType(OfficeHost), NameOf(PatchGetActiveObject)))
            h.Patch(GetType(Marshal).GetMethod("ReleaseComObject", {GetType(Object)}), New HarmonyMethod(GetType(OfficeHost), NameOf(PatchReleaseComObject)))
            h.Patch(GetType(Interaction).GetMethod("AppActivate", {GetType(String)}), New HarmonyMethod(GetType(OfficeHost), NameOf(PatchAppActivate)))
        End Sub

        ''' <summary>GetActiveObject("Word.Application"): the stand-in Word in front, else the error
        ''' Windows gives when none is (MK_E_UNAVAILABLE). Other ProgIDs go on to Mono's own method.</summary>
        Private Function PatchGetActiveObject(__0 As String, ByRef __result As Object) As Boolean
            If Not String.Equals(__0, "Word.Application", StringComparison.OrdinalIgnoreCase) Then Return True
            __result = Word.Application.Current
            If __result Is Nothing Then Throw New COMException("Operation unavailable (Exception from HRESULT: 0x800401E3 (MK_E_UNAVAILABLE))", &H800401E3)
            Return False
        End Function

        ''' <summary>ReleaseComObject on a stand-in object: nothing to release, no references left.</summary>
        Private Function PatchReleaseComObject(__0 As Object, ByRef __result As Integer) As Boolean
            If __0 Is Nothing OrElse __0.GetType().Assembly IsNot GetType(OfficeHost).Assembly Then Return True
            __result = 0
            Return False
        End Function

        ''' <summary>AppActivate(title): a stand-in window (each running Word's, the host's) whose title equals,
        ''' starts with or ends with title, any case, as on Windows; none throws as on Windows.</summary>
        Private Function PatchAppActivate(__0 As String) As Boolean
            Dim titles = Word.Application.Running.Select(Function(a) a.WindowTitle).Concat({HostTitle()})
            If titles.Any(Function(t) t.Equals(__0, StringComparison.OrdinalIgnoreCase) OrElse
                              t.StartsWith(__0, StringComparison.OrdinalIgnoreCase) OrElse t.EndsWith(__0, StringComparison.OrdinalIgnoreCase)) Then Return False
            Throw New ArgumentException("Process '" & __0 & "' was not found.")
        End Function

        ''' <summary>Runs a host word for Word or Excel (WORD ..., EXCEL ...); False when the line is not one.</summary>
        Public Function RunLine(line As String) As Boolean
            Dim words = line.Trim().Split({" "c}, 3, StringSplitOptions.RemoveEmptyEntries)
            If words.Length = 0 Then Return False
            Dim verb = If(words.Length > 1, words(1).ToUpperInvariant(), "")
            Dim arg = If(words.Length > 2, words(2).Trim().Trim(""""c), "")
            Dim said As String
            Try
                Select Case words(0).ToUpperInvariant()
                    Case "WORD" : said = RunWord(verb, arg)
                    Case "EXCEL" : said = RunExcel(verb)
                    Case Else : Return False
                End Select
            Catch ex As Exception
                said = words(0).ToUpperInvariant() & " " & verb & ": " & ex.Message
            End Try
            Console.Write(vbLf & said)
            Return True
        End Function

        Private Function RunWord(verb As String, arg As String) As String
            Dim app = Word.Application.Current
            If verb = "OPEN" Then
                If app Is Nothing Then app = New Word.Application With {.Visible = True}
                Return "Word: opened " & app.Documents.Open(arg).FullName
            End If
            If app Is Nothing Then Return "Word is not running."
            Select Case verb
                Case "SELECT"
                    Dim doc = app.ActiveDocument, nums = arg.Split({" "c}, StringSplitOptions.RemoveEmptyEntries), start, length As Integer
                    If arg.Equals("ALL", StringComparison.OrdinalIgnoreCase) Then
                        doc.Select()
                    ElseIf nums.Length = 2 AndAlso Integer.TryParse(nums(0), start) AndAlso Integer.TryParse(nums(1), length) Then
                        If start < 0 OrElse length < 0 OrElse start + length > doc.Box.TextLength Then Return "Word: the document has " & doc.Box.TextLength & " characters."
                        doc.SelStart = start
                        doc.SelEnd = start + length
                    Else
                        doc.Bookmarks(arg).Select()
                    End If
                    Return "Word: selected " & doc.SelStart & " " & (doc.SelEnd - doc.SelStart) & " (" & app.Selection.Paragraphs.Count & " paragraphs)"
                Case "SAVE"
                    If arg = "" Then app.ActiveDocument.Save() Else app.ActiveDocument.SaveAs(arg)
                    Return "Word: saved " & app.ActiveDocument.FullName
                Case "TYPE"
                    Return app.ActiveDocument.Listing()
                Case "QUIT"
                    app.Quit()
                    Return "Word: quit."
            End Select
            Return "WORD OPEN <file> | SELECT ALL | SELECT <bookmark> | SELECT <start> <length> | SAVE [<file>] | TYPE | QUIT"
        End Function

        Private Function RunExcel(verb As String) As String
            If verb <> "TYPE" Then Return "EXCEL TYPE"
            Dim app = Excel.Application.Running.LastOrDefault()
            If app Is Nothing Then Return "Excel is not running."
            If app.Workbooks.Count = 0 Then Return "Excel: no workbook."
            Return app.Workbooks.List.Last().ActiveSheet.Listing()
        End Function
    End Module
End Namespace
