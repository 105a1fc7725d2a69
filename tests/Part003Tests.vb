Imports System.IO
Imports Xunit

''' <summary>Part 003's jobs, run in the AutoCAD stand-in with the Word stand-in as a user runs them.</summary>
Public Class Part003Tests

    ''' <summary>
    ''' Shared by the document's bookmark, the link's block name and the insert's xdata, so all
    ''' three must agree for an update to find the linked text.
    ''' </summary>
    Private Const Bookmark As String = "WD2CAD_20200101000000"

    ''' <summary>
    ''' Starts the "acad" host with part 003's plug-in and opens dwg; tests pass Nothing for no
    ''' drawing. Each line is fed in order as a command or an answer to a prompt, and the host's
    ''' console output is returned for the assertions to search.
    ''' </summary>
    Private Shared Function Acad(ses As HostSession, dwg As String, ParamArray lines As String()) As String
        Return ses.Run("acad", HostSession.Plugin("003"), dwg, lines)
    End Function

    ''' <summary>job/doc.rtf: a title, then two paragraphs under the link's bookmark.</summary>
    Private Shared Function Document(ses As HostSession) As String
        Dim rtf = ses.PathOf("job/doc.rtf")
        Directory.CreateDirectory(Path.GetDirectoryName(rtf))
        ' The bookmark starts after "Title" and its paragraph mark, and it ends after "More text".
        ' Its text is therefore "New text", a paragraph mark and "More text", which is 8 + 1 + 9 =
        ' 18 characters starting at character 6.
        File.WriteAllText(rtf, "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0 Title\par{\*\bkmkstart " & Bookmark & "}New text\par More text{\*\bkmkend " & Bookmark & "}\par}")
        Return rtf
    End Function

    ''' <summary>A drawing in a folder other than the working one (job/), of the given objects (fields split by "|").</summary>
    Private Shared Function Drawing(ses As HostSession, ParamArray objects As String()) As String
        Dim dwg = ses.PathOf("job/link.dwg")
        Directory.CreateDirectory(Path.GetDirectoryName(dwg))
        ' The host's text drawing format is a version line followed by one object per line with
        ' tab-separated fields. The "|" written in the tests becomes a tab here.
        File.WriteAllLines(dwg, {"AC1032"}.Concat(objects.Select(Function(o) o.Replace("|", vbTab))))
        Return dwg
    End Function

    ''' <summary>A drawing holding insert 2F of a link to the file stored as path, last updated in 2020.</summary>
    Private Shared Function Linked(ses As HostSession, path As String) As String
        ' Block 2A owns the MText 2B, whose "Old text" an update must replace. Insert 2F carries
        ' the link's xdata in version 2.0 order: version, stored path, bookmark, last-update
        ' stamp, style and scale.
        Return Drawing(ses, "BLOCK|handle=2A|name=" & Bookmark, "MTEXT|handle=2B|owner=2A|location=0,0,0|height=8|contents=Old text",
                       "INSERT|handle=2F|block=" & Bookmark & "|position=10,20,0|x1001=DSTP_WD2CAD|x1000=2.0|x1000=" & path &
                       "|x1000=" & Bookmark & "|x1000=01/01/2020 00:00:00|x1000=!Defaults|x1000=1.0")
    End Function

    ''' <summary>
    ''' Matching on the type plus a tab keeps a type from matching a longer type name that begins
    ''' with it. The lines keep their file order, which is why tests can index the results.
    ''' </summary>
    Private Shared Function Lines(dwg As String, type As String) As String()
        Return File.ReadAllLines(dwg).Where(Function(l) l.StartsWith(type & vbTab)).ToArray()
    End Function

    ''' <summary>The texts of the MTexts of a drawing, without their format codes.</summary>
    Private Shared Function Texts(dwg As String) As String()
        ' Format codes end with ";", so the text after the last ";" is kept. A line with no ";"
        ' gives LastIndexOf -1 and a start of 0, so the whole line is returned. Text that itself
        ' holds ";" keeps only its last part.
        Return Lines(dwg, "MTEXT").Select(Function(l) l.Substring(l.LastIndexOf(";"c) + 1)).ToArray()
    End Function

    Private Shared Function Count(text As String, part As String) As Integer
        ' Counts non-overlapping occurrences, because splitting on part yields one more piece than
        ' there are matches. For example, "abab" split on "ab" gives 3 pieces, so the count is 2,
        ' and an empty text gives 0.
        Return text.Split({part}, StringSplitOptions.None).Length - 1
    End Function

    ''' <summary>What each WORD TYPE printed after its heading line.</summary>
    Private Shared Function Typed(out As String) As String()
        ' The output is cut at each WORD TYPE command and the part before the first one is
        ' dropped. Each piece is then moved to its "Word: " heading line, and the lines after that
        ' heading are kept up to the next "Command:". A WORD TYPE with no later command would make
        ' the length negative, so every run ends with QUIT.
        Return out.Split({"Command: WORD TYPE"}, StringSplitOptions.None).Skip(1).Select(Function(s) s.Substring(s.IndexOf(vbLf & "Word: ") + 1)).
            Select(Function(s) s.Substring(s.IndexOf(vbLf) + 1, s.IndexOf(vbLf & "Command:") - s.IndexOf(vbLf) - 1)).ToArray()
    End Function

    <Fact>
    Public Sub LoadRegistersAutoloadingLoadsTheMenuAndUpdatesTheOpenDrawing()
        ' The document and the drawing are made in one session, so the stored path points into the
        ' same folder the host sees.
        Dim ses As New HostSession(), doc = Document(ses), dwg = Linked(ses, doc)
        ' Only opening the drawing is needed to trigger the update, because update on open is on
        ' by default. SAVE writes the result back so that Texts reads the new MTexts.
        Dim out = Acad(ses, dwg, "SAVE", "QUIT")
        Assert.Contains("*** WD2CAD Registered for Autoloading ***", out)
        Assert.Matches("Menu group WD2CAD loaded from .*WD2CAD\.cuix: Word2CAD", out)
        Assert.Contains("DS> AlreMex WD2CAD 1.0 (", out)
        Assert.Contains("DS> Processing (" & Bookmark & ") of (" & doc & ") ... Done.", out)
        Assert.Equal({"New text", "More text"}, Texts(dwg))
        ' The autoload registration sits in the host's .mono registry store. Single fails unless
        ' exactly one values.xml exists under applications/wd2cad.
        Dim entry = Directory.GetFiles(ses.PathOf(".mono"), "values.xml", SearchOption.AllDirectories).Single(Function(f) f.Contains("/applications/wd2cad/"))
        ' The registered loader path joins the plug-in's folder and the file name with a
        ' backslash.
        Assert.Contains(">" & Path.GetDirectoryName(HostSession.Plugin("003")) & "\WD2CAD.dll<", File.ReadAllText(entry))
    End Sub

    <Fact>
    Public Sub MenuGroupIsLoadedOnceByNameAndWdcuiReloadsIt()
        ' With no drawing, the menu group is loaded once at startup and reloaded by each WDCUI.
        ' That gives 1 + 2 = 3 loads and 2 unloads.
        Dim out = Acad(New HostSession(), Nothing, "WDCUI", "WDCUI", "QUIT")
        Assert.Equal(3, Count(out, "Menu group WD2CAD loaded from "))
        Assert.Equal(2, Count(out, "Menu group WD2CAD unloaded."))
        Assert.DoesNotContain("already loaded", out)
        Assert.Contains("Menu Word2CAD on the menu bar: Create Link... (WD2CADCN)", out)
    End Sub

    <Fact>
    Public Sub AboutBoxNamesTheProductAndItsFile()
        ' DIALOG prints the open dialog's controls with their texts, and CLICK Accept then closes
        ' it.
        Dim out = Acad(New HostSession(), Nothing, "WD2CADVER", "DIALOG", "CLICK Accept", "QUIT")
        Assert.Contains("Dialog: About WD2CAD (AppAbout)", out)
        Assert.Contains("AsmNam Label ""WD2CAD.dll""", out)
        Assert.Contains("PrdVer Label ""Version 1.0.0.0""", out)
    End Sub

    <Fact>
    Public Sub DefaultsAreStoredAndWithUpdateOnOpenOffAnOpenedDrawingIsLeft()
        Dim ses As New HostSession(), dwg = Linked(ses, Document(ses))
        ' The defaults are stored before OPEN, so the drawing opens with update on open already
        ' off. The second WD2CADDE shows the stored values, and ESC leaves them unchanged.
        Dim out = Acad(ses, Nothing, "WD2CADDE", "SET UpdOpn 0", "SET DelTim 5", "CLICK Accept", "OPEN " & dwg, "WD2CADDE", "DIALOG", "ESC", "QUIT")
        Assert.DoesNotContain("DS> Processing", out)
        Assert.Contains("DelTim TextBox ""5""", out)
        Assert.Contains("UpdOpn CheckBox ""Update Objects on Drawing Open"" checked=0", out)
    End Sub

    <Fact>
    Public Sub HelpOpensItsPageInTheBrowser()
        Dim ses As New HostSession(), help = Path.Combine(Path.GetDirectoryName(HostSession.Plugin("003")), "Help")
        ' The plug-in's path has no "\" here, so its Help folder is looked for where the host starts.
        Directory.CreateDirectory(ses.PathOf("Help"))
        File.Copy(Path.Combine(help, "WD2CAD.htm"), ses.PathOf("Help/WD2CAD.htm"))
        ' With "echo" as the browser, opening the help page prints its path into the output
        ' instead of starting a browser. The Finally clears the variable again so that other tests
        ' are not affected.
        Environment.SetEnvironmentVariable("BROWSER", "echo")
        Try
            Assert.Contains(ses.PathOf("Help/WD2CAD.htm"), Acad(ses, Nothing, "WD2CADHLP", "QUIT"))
        Finally
            Environment.SetEnvironmentVariable("BROWSER", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub StyleManagerSavesAStyleThatReadsBackAndDeletesIt()
        ' An eight-character random name keeps this run's style file in the plug-in's shared Data
        ' folder apart from any other style.
        Dim name = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim wss = Path.Combine(Path.GetDirectoryName(HostSession.Plugin("003")), "Data", name & ".WSS")
        Try
            Dim out = Acad(New HostSession(), Nothing, "WD2CADSM", "SET OvrSiz 3", "CLICK PagPik", "250", "CLICK LaySel", "PICK ItmLst 0", "CLICK Accept",
                           "SET OvrFnt Standard", "CLICK StySaveExt", "SET InpTxt " & name, "CLICK Accept", "PICK StyLst !Defaults", "DIALOG",
                           "PICK StyLst " & name, "DIALOG",
                           "CLICK StyKillExt", "DIALOG", "ESC", "QUIT")
            ' The echoed command lines split the output into three stretches: after picking
            ' !Defaults, after picking the saved style, and after deleting it.
            Dim defaults = out.IndexOf("PICK StyLst !Defaults"), picked = out.IndexOf("PICK StyLst " & name), killed = out.IndexOf("CLICK StyKillExt")
            Dim saved = out.Substring(picked, killed - picked), deleted = out.Substring(killed)
            ' Each style picked loads its override font.
            Assert.Contains("OvrFnt ComboBox """" ", out.Substring(defaults, picked - defaults))
            Assert.Contains("OvrFnt ComboBox ""Standard""", saved)
            Assert.Contains("* " & name, saved)
            Assert.Contains("OvrSiz TextBox ""3""", saved)
            ' The page width picked as 250 reads back with four decimals.
            Assert.Contains("PagWid TextBox ""250.0000""", saved)
            Assert.Contains("InsLay TextBox ""0""", saved)
            Assert.DoesNotContain(name, deleted)
            Assert.False(File.Exists(wss))
        Finally
            ' Clears the style file if an assertion failed before the deletion. File.Delete does
            ' nothing when the file is already gone.
            File.Delete(wss)
        End Try
    End Sub

    <Fact>
    Public Sub ManagerListsTheLinkThatCreateNewMade()
        Dim ses As New HostSession(), doc = Document(ses), dwg = ses.PathOf("new.dwg")
        ' Word selects the whole document and a link is created at 10,20. The manager then picks
        ' the link, shows help, exports to Excel and saves the drawing before deleting the link.
        ' Because the save comes first, the saved drawing still holds the link.
        Dim out = Acad(ses, Nothing, "WORD OPEN " & doc, "WORD SELECT ALL", "WD2CADCN", "SET HorPos 10", "SET VerPos 20", "CLICK Accept", "DIALOG", "CLICK OK", "ESC",
                       "WD2CADMG", "PICK LnkGrd 0", "DIALOG", "CLICK ShoHlp", "CLICK TbrExl", "SAVE " & dwg, "CLICK OptDel", "CLICK Yes", "CLICK OptDel", "ESC",
                       "EXCEL TYPE", "WORD TYPE", "QUIT")
        ' Reads the link's generated name from the manager's label. If nothing matches, Value is
        ' empty and the following assertions fail.
        Dim link = Text.RegularExpressions.Regex.Match(out, "LinkName Label ""Name: (WD2CAD_\d{14})""").Groups(1).Value
        Assert.Contains("LnkFrm GroupBox ""Drawing Links (1)""", out)
        Assert.Contains("* " & link, out)
        Assert.Contains("Stored File:" & vbTab & doc, out)
        ' Searching only after "Excel: " makes the match come from the exported sheet rather than
        ' from the dialog.
        Assert.Contains(vbLf & "Link Name:" & vbTab & link & vbLf, out.Substring(out.IndexOf("Excel: ")))
        ' The selection covered the whole document, so Word's bookmark for the new link starts at
        ' character 0.
        Assert.Contains("Bookmark " & link & ": 0 ", out)
        ' Help leaves the manager open; with its only link deleted, Delete is turned off.
        Assert.Contains("OptDel is disabled", out)
        Dim ins = Assert.Single(Lines(dwg, "INSERT"))
        Assert.Contains("block=" & link & vbTab & "position=10,20,0", ins)
        ' The stored file is the absolute path the document was opened from.
        Assert.Contains("x1001=DSTP_WD2CAD" & vbTab & "x1000=2.0" & vbTab & "x1000=" & doc & vbTab & "x1000=" & link, ins)
        ' A selection from the second row of the document's second table, whose last row has a cell across two columns.
        Dim tables = ses.PathOf("tables.rtf"), abc = "\trowd\cellx1000\cellx2000\cellx3000 \pard\intbl "
        File.WriteAllText(tables, "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\pard\f0 Intro\par\trowd\cellx1000\cellx2000 \pard\intbl A1\cell A2\cell\row\pard Middle\par" &
                          abc & "a\cell b\cell c\cell\row" & abc & "d\cell e\cell f\cell\row\trowd\cellx2000\cellx3000 \pard\intbl wide\cell z\cell\row\pard End\par}")
        ' The selection runs from the row "d e f" to the end of the second table, so the grid has
        ' two rows.
        Acad(ses, Nothing, "WORD OPEN " & tables, "WORD SELECT 25 16", "WD2CADCN", "CLICK Accept", "CLICK OK", "ESC", "SAVE " & dwg, "QUIT")
        Dim grid = Assert.Single(Lines(dwg, "ACAD_TABLE"))
        ' In the last row, the first cell's edge at 2000 covers both the 1000 and 2000 columns. As
        ' a result, "wide" sits at row 1, column 0 and is merged across to column 1, and "z" falls
        ' in column 2.
        For Each cell In {"merge=1,0,1,1", "cell0,0=\fArial|b0|i0;d", "cell0,2=\fArial|b0|i0;f", "cell1,0=\fArial|b0|i0;wide", "cell1,2=\fArial|b0|i0;z"}
            Assert.Contains(cell, grid)
        Next
    End Sub

    <Fact>
    Public Sub UpdateRebuildsAChangedLinkStoredRelative()
        ' The link stores "./doc.rtf", which the plug-in must resolve against the drawing's folder
        ' job/ and not the working folder.
        Dim ses As New HostSession(), doc = Document(ses), dwg = Linked(ses, "./doc.rtf")
        ' A second link, to a bookmark that the document lacks.
        File.AppendAllText(dwg, ("BLOCK|handle=3A|name=WD2CAD_20200101000001" & vbLf & "INSERT|handle=3F|block=WD2CAD_20200101000001|position=0,0,0|x1001=DSTP_WD2CAD" &
                                 "|x1000=2.0|x1000=./doc.rtf|x1000=WD2CAD_20200101000001|x1000=01/01/2020 00:00:00|x1000=!Defaults|x1000=1.0").Replace("|", vbTab) & vbLf)
        ' Update on open is turned off first, so that WD2CADUS does the update.
        Dim out = Acad(ses, Nothing, "WD2CADDE", "SET UpdOpn 0", "CLICK Accept", "OPEN " & dwg, "WD2CADUS", "2F 3F", "SAVE", "QUIT")
        Assert.Contains("DS> Processing (" & Bookmark & ") of (./doc.rtf) ... Done.", out)
        Assert.Contains("DS> Processing (WD2CAD_20200101000001) of (./doc.rtf) ... Error!", out)
        Assert.Equal({"New text", "More text"}, Texts(dwg))
        ' A successful update rewrites the stamp as the document's last write time in the default
        ' date format.
        Assert.Contains("x1000=./doc.rtf" & vbTab & "x1000=" & Bookmark & vbTab & "x1000=" & File.GetLastWriteTime(doc).ToString & vbTab, Lines(dwg, "INSERT")(0))
        ' The failed link keeps its stamp, so the next run tries it again.
        Assert.Contains(vbTab & "x1000=01/01/2020 00:00:00" & vbTab, Lines(dwg, "INSERT")(1))
    End Sub

    <Fact>
    Public Sub PropertiesRefuseAMissingFileThenStoreTheScaleAndRelativePath()
        Dim ses As New HostSession(), doc = Document(ses), dwg = Linked(ses, doc)
        ' The first Accept names a missing file and is refused with a message box, which DIALOG
        ' shows and OK closes. The dialog is then filled with the real document, a scale of 2 and
        ' a relative path.
        Dim out = Acad(ses, dwg, "WD2CADEP", "2F", "SET PrcFil " & ses.PathOf("none.rtf"), "CLICK Accept", "DIALOG", "CLICK OK",
                       "SET PrcFil " & doc, "SET SclFac 2", "CLICK PthRel", "CLICK Accept", "SAVE", "QUIT")
        Assert.Contains("message: Designated File Does Not Exist!", out)
        Assert.DoesNotContain("Dialog word failed", out)
        Dim ins = Lines(dwg, "INSERT").Single()
        ' One scale factor is applied to all three axes.
        Assert.Contains("scale=2,2,2", ins)
        ' The document and the drawing share the folder job/, so the relative path becomes
        ' "./doc.rtf".
        Assert.Contains("x1000=./doc.rtf" & vbTab, ins)
    End Sub

    <Fact>
    Public Sub LaunchOpensTheLinkedDocumentAtItsBookmark()
        Dim ses As New HostSession(), doc = Document(ses)
        Dim out = Acad(ses, Linked(ses, doc), "WD2CADLE", "2F", "WORD TYPE", "QUIT")
        ' Word opens at the bookmark, starting at character 6, which is after "Title" and its
        ' paragraph mark, and covering its 18 characters.
        Assert.Contains("Word: " & doc & " (selection 6 18)", out)
        Assert.Contains("Bookmark " & Bookmark & ": 6 18", out)
    End Sub

    <Fact>
    Public Sub DrawingUpdateFindsTheOutdatedLinkAndUpdatesItInASecondInstance()
        Dim ses As New HostSession(), doc = Document(ses), dwg = Linked(ses, "./doc.rtf"), lst = ses.PathOf("list.txt")
        ' A listed drawing that is gone is reported and the search goes on; copy.dwg is found outdated, then overwritten (by Word) so it no longer opens.
        Dim cpy = ses.PathOf("job/copy.dwg"), old = ses.PathOf("job/old.txt")
        ' The copy starts identical to link.dwg, so the search also finds it outdated.
        File.Copy(dwg, cpy)
        ' This list names a drawing that does not exist, and the search must report it and go on.
        File.WriteAllText(old, "gone.dwg")
        ' The two drawings are added and saved as a list, the list is cleared, and it is loaded
        ' back together with old.txt before the search starts. Word then overwrites copy.dwg
        ' before the results are updated, so that drawing can no longer be read.
        Dim out = Acad(ses, Nothing, "WD2CADUD", "CLICK AddFil", "SET fileNameComboBox """ & dwg & """ """ & cpy & """", "CLICK openSaveButton",
                       "CLICK AddSav", "SET fileNameComboBox " & lst, "CLICK openSaveButton", "CLICK AddClr",
                       "CLICK AddLst", "SET fileNameComboBox " & lst, "CLICK openSaveButton", "CLICK AddLst", "SET fileNameComboBox " & old, "CLICK openSaveButton",
                       "CLICK StaStp", "DIALOG", "WORD OPEN " & doc, "WORD SAVE " & cpy, "CLICK UpdRes", "ESC", "QUIT")
        Assert.Contains("[gone.dwg] Error Reading Drawing!", out)
        ' Once the search is over, the button reads "Start Search" again.
        Assert.Contains("StaStp Button ""Start Search""", out)
        Assert.Contains("[x] " & cpy, out)
        Assert.Contains("[copy.dwg] Error Updating Drawing!", out)
        Assert.DoesNotContain("Dialog word failed", out)
        Assert.Contains("[x] " & dwg, out)
        ' Only link.dwg is updated and saved; copy.dwg fails.
        Assert.Contains("Saved " & dwg, out)
        Assert.Equal({"New text", "More text"}, Texts(dwg))
    End Sub

    Private Shared ReadOnly Exported As String() = {
        "TEXT|handle=A1|position=10,0,0|height=2|text=4", "TEXT|handle=A2|position=0,5,0|height=2|text=Part",
        "MTEXT|handle=A3|location=10,7,0|height=2|contents=Qty", "TEXT|handle=A4|position=0,0,0|height=2|text=Bolt",
        "BLOCK|handle=10|name=TAG", "ATTDEF|handle=11|owner=10|height=1|tag=NUM", "ATTDEF|handle=12|owner=10|height=1|tag=DESC",
        "ATTDEF|handle=13|owner=10|height=1|tag=NOTE", "INSERT|handle=30|block=TAG|position=0,0,0", "ATTRIB|handle=31|owner=30|height=1|tag=NUM|text=2", "ATTRIB|handle=32|owner=30|height=1|tag=DESC|text=low",
        "INSERT|handle=40|block=TAG|position=0,9,0", "ATTRIB|handle=41|owner=40|height=1|tag=NUM|text=1", "ATTRIB|handle=42|owner=40|height=1|tag=DESC|text=high",
        "LTYPE|handle=90|name=DASHED", "LAYER|handle=91|name=Walls|color=1|linetype=DASHED|off=1|description=Outer walls",
        "LINE|handle=94|layer=Walls|start=0,0,0|end=10,0,0", "ACAD_TABLE|handle=97|widths=10,10|heights=3,3|cell0,0=a|cell0,1=b|cell1,0=c|cell1,1=d"}

    <Fact>
    Public Sub TextGridAndAttributesGoToNewWordTables()
        Dim ses As New HostSession()
        ' The empty line accepts the first prompt's default. The rows come out top to bottom: Part
        ' and Qty at y 5 and 7 before Bolt and 4 at y 0. Likewise insert 40 at y 9 comes before
        ' insert 30 at y 0, and the missing NOTE leaves an empty last cell.
        Dim out = Acad(ses, Drawing(ses, Exported), "WD2CADTAE", "", "A1 A2 A3 A4", "WORD TYPE", "WD2CADTBE", "30 40", "WORD TYPE", "QUIT")
        Assert.Equal({"Part" & vbTab & "Qty" & vbLf & "Bolt" & vbTab & "4", "NUM" & vbTab & "DESC" & vbTab & "NOTE" & vbLf & "1" & vbTab & "high" & vbTab & vbLf & "2" & vbTab & "low" & vbTab}, Typed(out))
    End Sub

    <Fact>
    Public Sub VerticesLayersAndTableGoToTheRunningWord()
        Dim ses As New HostSession(), doc = Document(ses)
        Dim out = Acad(ses, Drawing(ses, Exported), "WORD OPEN " & doc, "WD2CADTPE", "94", "WD2CADTRP", "WD2CADTTE", "97", "WORD TYPE", "QUIT")
        ' The single WORD TYPE prints the whole document once.
        Dim words = Typed(out).Single()
        ' Each export lands in the same document, the next one after the table the last one left the cursor in.
        Assert.StartsWith("Vertex" & vbTab & "XCoord" & vbTab & "YCoord" & vbTab & "ZCoord" & vbTab & "ObjectId" & vbLf & "1" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "148" & vbLf &
                          "2" & vbTab & "10" & vbTab & "0" & vbTab & "0" & vbTab & "148" & vbLf & vbLf & "Status" & vbTab & "Name" & vbTab, words)
        Assert.Contains(vbLf & "True" & vbTab & "0" & vbTab & "True" & vbTab, words)
        ' The document's own "Title" follows the last table, so the exports went in ahead of the
        ' existing text.
        Assert.Contains(vbLf & "True" & vbTab & "Walls" & vbTab & "False" & vbTab & "False" & vbTab & "False" & vbTab & "1" & vbTab & "DASHED" & vbTab & "Default" & vbTab & "0" & vbTab & "Normal" & vbTab & "True" & vbTab & "False" & vbTab & "Outer walls" & vbLf & vbLf &
                        "a" & vbTab & "b" & vbLf & "c" & vbTab & "d" & vbLf & "Title" & vbLf, words)
    End Sub

    <Fact>
    Public Sub TextPictureGoesToWordRotatedWithTheDrawingsName()
        Dim ses As New HostSession(), dwg = Drawing(ses, Exported)
        ' The first picture is rotated 30 degrees. The second, with no rotation given, is shown at
        ' 0, and its horizontal scale box holds "x".
        Dim out = Acad(ses, dwg, "WORD OPEN " & Document(ses), "WD2CADTED", "SET RotAng 30", "CLICK Accept", "A1 A2",
                       "WD2CADTED", "SET HorScl x", "CLICK Accept", "A1", "WORD TYPE", "QUIT")
        ' The picture's alternative text is the drawing's full path.
        Assert.Matches("Picture .*\.wmf: [\d.]+ x [\d.]+ pt, rotation 30, inline at \d+, alternative text " & Text.RegularExpressions.Regex.Escape(dwg) & vbLf, out)
        ' A scale box that holds no number scales by 0.
        Assert.Matches("Picture .*\.wmf: 0\.0 x [\d.]+ pt, rotation 0,", out)
    End Sub

    <Fact>
    Public Sub DemoMessageShowsItsNotice()
        ' Nothing in part 003 calls the public AppBuildStat.DemoMessage (IsDemo is False): a caller of the plug-in does it here.
        Dim demo = Reflection.Assembly.LoadFrom(HostSession.Plugin("003")).GetType("wd2cad.AppBuildStat").GetMethod("DemoMessage")
        Dim shown As String = Nothing
        ' Invoke blocks while the modal message box runs its own loop. This timer fires inside
        ' that loop every 100 ms, reads the box's title and private text field, and closes the box
        ' so that Invoke returns.
        Using tick As New Timer With {.Interval = 100}
            AddHandler tick.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms
                        If f.GetType().Name <> "MessageBoxForm" Then Continue For
                        shown = f.Text & ": " & CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                        f.Close()
                        Exit For
                    Next
                End Sub
            tick.Start()
            ' The argument 10 becomes the object limit quoted in the notice. If no box appears,
            ' shown stays Nothing and StartsWith fails.
            demo.Invoke(Nothing, {10})
        End Using
        Assert.StartsWith("WD2CAD Demo: Welcome to the WD2CAD Demo", shown)
        Assert.Contains("that contain less than 10 objects.", shown)
    End Sub

End Class
