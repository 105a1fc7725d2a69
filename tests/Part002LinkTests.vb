Imports System.IO
Imports Xunit

''' <summary>Part 002's Word links (create, update, properties, launch, manager, drawing update), run in the
''' IntelliCAD stand-in with the Word stand-in as a user runs them.</summary>
Public Class Part002LinkTests

    ''' <summary>
    ''' Shared by the single-link tests as both block name and bookmark name, so the bookmark that
    ''' Doc writes matches the name the link data looks for.
    ''' </summary>
    Private Const Name As String = "WD2CAD_20240301115000"
    ''' <summary>When the test documents were last written; a link stamped 10 minutes earlier is outdated.</summary>
    Private Shared ReadOnly DocTime As New Date(2024, 3, 1, 12, 0, 0)
    ''' <summary>
    ''' Both use the text form of the link stamp; Fresh matches DocTime to the second, so a link
    ''' stamped Fresh counts as unchanged, while Stale is the outdated stamp.
    ''' </summary>
    Private Const Fresh As String = "2024-03-01 12:00:00", Stale As String = "2024-03-01 11:50:00"

    ''' <summary>An RTF document of paragraphs "First text" and the given second one, which the bookmark (when
    ''' named) spans; written at DocTime.</summary>
    Private Shared Function Doc(path As String, Optional mark As String = Nothing, Optional second As String = "Second text") As String
        ' The folder is created first because some tests put documents in subfolders, such as
        ' dwg/docs, that do not exist yet.
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        ' With a mark, bkmkstart and bkmkend wrap only the second paragraph, so updating a link to
        ' that bookmark yields one MText of the second text and not "First text".
        Dim body = If(mark Is Nothing, second, "{\*\bkmkstart " & mark & "}" & second & "{\*\bkmkend " & mark & "}")
        File.WriteAllText(path, "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\pard\f0\fs20 First text\par" & vbCrLf & "\pard\f0\fs20 " & body & "\par" & vbCrLf & "}")
        ' Pins the file date after writing; left at the current time, the file would look newer
        ' than a Fresh stamp and every link would count as changed.
        File.SetLastWriteTime(path, DocTime)
        Return path
    End Function

    ''' <summary>A style file in the folder: text 2.5 high on layer WORDTEXT, scale 1.5.</summary>
    Private Shared Sub Style(folder As String, Optional name As String = "Standard")
        Directory.CreateDirectory(folder)
        ' Keys and values alternate line by line, starting with the version pair; WriteAllLines
        ' replaces any earlier style of the same name in that folder.
        File.WriteAllLines(Path.Combine(folder, name & ".WSS"), {"Version", "2.1", "OvrSiz", "2.5", "LinSpc", "2.00", "InsLay", "WORDTEXT", "PntScale", "1.5"})
    End Sub

    ''' <summary>Link data of version 2.0, style Standard, scale 1.</summary>
    Private Shared Function V2(link As String, file As String, stamp As String) As String()
        ' Links uses element 0 as the block name and writes the rest as xdata in order, so the
        ' link name appears again as the field after the file.
        Return {link, "2.0", file, link, stamp, "Standard", "1.000000"}
    End Function

    ''' <summary>A drawing with one linked insert per link (block name, then its xdata after the application):
    ''' inserts 102, 105, 108 ... of blocks that hold the MText "Old text".</summary>
    Private Shared Function Links(dwg As String, ParamArray data As String()()) As String
        Directory.CreateDirectory(Path.GetDirectoryName(dwg))
        ' AC1032 is the drawing header line; the drawing-update test rewrites it to AC1040 to get
        ' a drawing the host calls incompatible.
        Dim lines As New List(Of String) From {"AC1032"}
        For i = 0 To data.Length - 1
            ' Each link takes three handles (block, its MText, its insert): link 0 gets 100, 101
            ' and 102, and link 1 gets 103, 104 and 105; hex 102 is 258, the handle the manager
            ' shows.
            Dim h = &H100 + 3 * i
            lines.Add(String.Join(vbTab, "BLOCK", "handle=" & Hex(h), "name=" & data(i)(0)))
            ' The owner field ties the MText to its block by the block's handle, which is how
            ' tests find the text of one link.
            lines.Add(String.Join(vbTab, "MTEXT", "handle=" & Hex(h + 1), "owner=" & Hex(h), "height=2.5", "contents=Old text"))
            ' x1001 names the application; each remaining entry of the link data becomes one x1000
            ' field, in the order given.
            lines.Add(String.Join(vbTab, {"INSERT", "handle=" & Hex(h + 2), "block=" & data(i)(0), "position=10,20,0", "x1001=DSTP_WD2CAD"}.
                                  Concat(data(i).Skip(1).Select(Function(v) "x1000=" & v))))
        Next
        File.WriteAllLines(dwg, lines)
        Return dwg
    End Function

    ''' <summary>The session's doc.rtf bookmarked as Name, the style Standard beside it and link.dwg with one link
    ''' to it (insert 102), stamped so.</summary>
    Private Shared Function Linked(ses As HostSession, stamp As String) As String
        Style(ses.Folder)
        ' Doc runs inside the argument list, so doc.rtf exists with its bookmark before the
        ' drawing that points to it is written.
        Return Links(ses.PathOf("link.dwg"), V2(Name, Doc(ses.PathOf("doc.rtf"), Name), stamp))
    End Function

    ''' <summary>Lines of the saved drawing of a type.</summary>
    Private Shared Function Objects(dwg As String, type As String) As String()
        ' The tab after the type stops one type from matching a longer one with the same start;
        ' lines keep file order, which tests rely on when they index inserts and texts.
        Return File.ReadAllLines(dwg).Where(Function(l) l.StartsWith(type & vbTab)).ToArray()
    End Function

    ''' <summary>The defaults dialog: no update on open, DelTim minutes.</summary>
    Private Shared Function Defaults(delTim As Integer) As String()
        ' UpdOpn 0 stops links from being checked when a drawing opens, so tests see only the
        ' updates their scripts ask for.
        Return {"WD2CADDE", "SET UpdOpn 0", "SET DelTim " & delTim, "CLICK Accept"}
    End Function

    ''' <summary>Sets the defaults in a host run of its own, so that no drawing is updated as it opens.</summary>
    Private Shared Sub Setup(ses As HostSession, delTim As Integer)
        ' QUIT ends this run, and the defaults are kept for the later runs of the test.
        Icad(ses, Nothing, Defaults(delTim).Concat({"QUIT"}).ToArray())
    End Sub

    Private Shared Function Icad(ses As HostSession, dwg As String, ParamArray lines As String()) As String
        ' Runs the host with part 002 loaded, an optional drawing and the script lines, and
        ' returns its output text for the asserts.
        Return ses.Run("icad", HostSession.Plugin("002"), dwg, lines)
    End Function

    ''' <summary>
    ''' Creates a link from a Word selection, then a table from a selection inside a document's
    ''' second table.
    ''' </summary>
    <Fact>
    Public Sub CreateNewMakesTheLinkedBlockAndBookmarksTheSelection()
        ' The document has no bookmark yet, so the bookmark the assert later finds in the file
        ' must come from the create command.
        Dim ses As New HostSession(), dwg = ses.PathOf("d.dwg"), rtf = Doc(ses.PathOf("doc.rtf"))
        File.WriteAllText(dwg, "AC1032" & vbLf)
        Style(ses.Folder)
        ' SavFil 1 saves the Word document, so the new bookmark ends up in doc.rtf on disk; each
        ' DIALOG prints the dialog that is open, so its controls can be checked in the output.
        Dim out = Icad(ses, dwg, "WORD OPEN " & rtf, "WORD SELECT ALL", "WD2CADCN", "SET StyLst Standard", "DIALOG", "CLICK InsPik", "10,20", "SET SavFil 1",
                       "CLICK Accept", "DIALOG", "CLICK OK", "CLICK Cancel", "WORD TYPE", "SAVE " & dwg, "QUIT")
        ' Selecting all of Doc's text covers both paragraphs, hence the count of two.
        Assert.Contains("ConRng Label ""(2) Paragraphs""", out)
        Assert.Contains("ConFil Label """ & rtf & """", out)
        ' The scale box takes 1.5 from the style's PntScale.
        Assert.Contains("SclFac TextBox ""1.5""", out)
        Dim link = Assert.Single(Objects(dwg, "INSERT"))
        ' Substring(6) drops "block=" and leaves the generated block name.
        Dim name = link.Split(vbTab).First(Function(f) f.StartsWith("block=")).Substring(6)
        ' The generated name has the same shape as Name: WD2CAD_ and fourteen digits.
        Assert.Matches("^WD2CAD_\d{14}$", name)
        Assert.Contains("LinkName Label ""Name: " & name & """", out)
        Assert.Contains(vbTab & "layer=WORDTEXT" & vbTab, link)
        Assert.Contains(vbTab & "position=10,20,0" & vbTab & "scale=1.5,1.5,1.5" & vbTab, link)
        ' Relative paths are off here, so the full path of the document is stored.
        Assert.Contains(vbTab & "x1001=DSTP_WD2CAD" & vbTab & "x1000=2.0" & vbTab & "x1000=" & rtf & vbTab & "x1000=" & name & vbTab, link)
        ' The style's scale is written with six decimals, as in V2's "1.000000".
        Assert.EndsWith(vbTab & "x1000=Standard" & vbTab & "x1000=1.500000", link)
        Dim texts = Objects(dwg, "MTEXT")
        Assert.Equal(2, texts.Length)
        ' Each paragraph becomes its own MText in document order; the contents end after a ";"
        ' that closes a formatting prefix.
        Assert.EndsWith(";First text", texts(0))
        Assert.EndsWith(";Second text", texts(1))
        Assert.All(texts, Sub(t) Assert.Contains(vbTab & "height=2.5" & vbTab, t))
        Assert.Contains("Bookmark " & name & ": 0 ", out)
        Assert.Contains("{\*\bkmkstart " & name & "}", File.ReadAllText(rtf))
        Assert.Contains("Zoom window", out)
        ' A selection from the second row of the document's second table, whose last row has a cell across two columns.
        Dim tables = ses.PathOf("tables.rtf"), dwt = ses.PathOf("t.dwg"), abc = "\trowd\cellx1000\cellx2000\cellx3000 \pard\intbl "
        ' The first table has one row of two cells. The second has rows a/b/c and d/e/f on three
        ' column edges, and a last row whose first cell reaches the second edge, so it spans two
        ' columns.
        File.WriteAllText(tables, "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\pard\f0 Intro\par\trowd\cellx1000\cellx2000 \pard\intbl A1\cell A2\cell\row\pard Middle\par" &
                          abc & "a\cell b\cell c\cell\row" & abc & "d\cell e\cell f\cell\row\trowd\cellx2000\cellx3000 \pard\intbl wide\cell z\cell\row\pard End\par}")
        File.WriteAllText(dwt, "AC1032" & vbLf)
        Icad(ses, dwt, "WORD OPEN " & tables, "WORD SELECT 25 16", "WD2CADCN", "SET StyLst Standard", "CLICK Accept", "CLICK OK", "CLICK Cancel", "SAVE " & dwt, "QUIT")
        Dim grid = Assert.Single(Objects(dwt, "ACAD_TABLE"))
        ' The table starts at the row d/e/f; "wide" sits in column 0 of the next row with a merge
        ' entry, and z lands in column 2.
        For Each cell In {"merge=1,0,1,1", "cell0,0=\fArial|b0|i0;d", "cell0,2=\fArial|b0|i0;f", "cell1,0=\fArial|b0|i0;wide", "cell1,2=\fArial|b0|i0;z"}
            Assert.Contains(cell, grid)
        Next
    End Sub

    ''' <summary>
    ''' Both failures give a message and no insert.
    ''' </summary>
    <Fact>
    Public Sub CreateNewWithoutWordSaysSoAndInsertsNothing()
        Dim ses As New HostSession(), dwg = ses.PathOf("d.dwg")
        File.WriteAllText(dwg, "AC1032" & vbLf)
        Style(ses.Folder)
        ' Then Word runs, but its document is empty: nothing can be copied.
        Dim empty = ses.PathOf("empty.rtf")
        File.WriteAllText(empty, "{\rtf1\ansi }")
        ' The first create runs before Word has opened any document; the second copies from an
        ' empty document.
        Dim out = Icad(ses, dwg, "WD2CADCN", "DIALOG", "CLICK OK", "CLICK Accept", "CLICK OK", "CLICK Cancel",
                       "WORD OPEN " & empty, "WORD SELECT ALL", "WD2CADCN", "CLICK Accept", "DIALOG", "CLICK OK", "CLICK Cancel", "SAVE " & dwg, "QUIT")
        Assert.Contains("message: Microsoft Word does not appear to be running.", out)
        Assert.Contains("message: Word Selection Could Not Be Copied!", out)
        Assert.Empty(Objects(dwg, "INSERT"))
    End Sub

    ''' <summary>
    ''' A relative path is stored as "./…" from the drawing's folder and is still found by an update
    ''' when the host starts elsewhere.
    ''' </summary>
    <Fact>
    Public Sub RelativePathIsStoredAndResolvedFromTheDrawing()
        ' The drawing sits in dwg and the document in dwg/docs, so the stored path is
        ' "./docs/doc.rtf".
        Dim ses As New HostSession(), dwg = ses.PathOf(Path.Combine("dwg", "r.dwg")), rtf = Doc(ses.PathOf(Path.Combine("dwg", "docs", "doc.rtf")))
        File.WriteAllText(dwg, "AC1032" & vbLf)
        ' Here the style file sits beside the drawing, not in the session folder.
        Style(Path.GetDirectoryName(dwg))
        ' With DelTim 0, any file newer than its stamp counts as changed.
        Setup(ses, 0)
        ' The first dialog is cancelled after its options are set; the second, opened with DIALOG,
        ' shows whether they were kept.
        Dim out = Icad(ses, dwg, "WORD OPEN " & rtf, "WORD SELECT ALL", "WD2CADCN", "SET StyLst Standard", "SET RelPth 1", "SET SavFil 1", "CLICK Cancel",
                       "WD2CADCN", "DIALOG", "CLICK Accept", "CLICK OK", "CLICK Cancel", "SAVE " & dwg, "QUIT")
        ' The choices of the first dialog come back in the second.
        For Each shown In {"StyLst ComboBox ""Standard""", "RelPth CheckBox ""Relative Path"" checked=1", "SavFil CheckBox ""Save Word Document"" checked=1",
                           "ConFil Label ""./docs/doc.rtf"""}
            Assert.Contains(shown, out)
        Next
        ' The relative path uses a forward slash and a leading "./".
        Assert.Contains(vbTab & "x1000=./docs/doc.rtf" & vbTab, Assert.Single(Objects(dwg, "INSERT")))
        ' The document changes; the host runs in the session folder, not the drawing's.
        File.WriteAllText(rtf, File.ReadAllText(rtf).Replace("Second text", "Changed text"))
        ' Ten minutes in the future makes the file newer than the link's stamp, so the update
        ' cannot skip it.
        File.SetLastWriteTime(rtf, Date.Now.AddMinutes(10))
        out = Icad(ses, dwg, "WD2CADUS", "ALL", "SAVE " & dwg, "QUIT")
        Assert.Contains(") of (./docs/doc.rtf) ... Done.", out)
        ' The link's MText is the last in the saved file.
        Assert.EndsWith(";Changed text", Objects(dwg, "MTEXT").Last())
    End Sub

    ''' <summary>
    ''' Four links cover a rebuilt link, a missing file, a missing bookmark and an unchanged link,
    ''' each reported by name.
    ''' </summary>
    <Fact>
    Public Sub UpdateRebuildsChangedLinksAndReportsMissingFilesAndBookmarks()
        ' Only the bookmark of the first link is in the document, so the third link, which points
        ' to the same file, fails on its bookmark.
        Dim ses As New HostSession(), rtf = Doc(ses.PathOf("doc.rtf"), "WD2CAD_20240301115001")
        Style(ses.Folder)
        ' Inserts 102, 105, 108 and 10B: a changed link, a link to a file that does not exist, a
        ' changed link without its bookmark, and a Fresh link.
        Dim dwg = Links(ses.PathOf("u.dwg"), V2("WD2CAD_20240301115001", rtf, Stale), V2("WD2CAD_20240301115002", ses.PathOf("gone.rtf"), Stale),
                        V2("WD2CAD_20240301115003", rtf, Stale), V2("WD2CAD_20240301115004", rtf, Fresh))
        Setup(ses, 0)
        Dim out = Icad(ses, dwg, "WD2CADUS", "ALL", "SAVE " & dwg, "QUIT")
        Assert.Contains("DS> Processing (WD2CAD_20240301115001) of (" & rtf & ") ... Done.", out)
        Assert.Contains("DS> File [" & ses.PathOf("gone.rtf") & "] Not Found !!!", out)
        Assert.Contains("DS> Bookmark (WD2CAD_20240301115003) Not Found !!!", out)
        Assert.Contains("DS> Processing (WD2CAD_20240301115003) of (" & rtf & ") ... Error!", out)
        Assert.Contains("DS> Link [WD2CAD_20240301115004] Appears Unchanged, Skipped.", out)
        Dim inserts = Objects(dwg, "INSERT")
        ' Only the link that was rebuilt gets a new stamp; the missing file keeps Stale as well.
        Assert.DoesNotContain(Stale, inserts(0))
        Assert.Contains(Stale, inserts(1))
        ' The failed link keeps its stamp, so the next run tries it again.
        Assert.Contains(Stale, inserts(2))
        Assert.Contains(Fresh, inserts(3))
        Dim texts = Objects(dwg, "MTEXT")
        ' owner=100 is the first link's block, the only one whose text is rebuilt.
        Assert.EndsWith(";Second text", Assert.Single(texts, Function(t) t.Contains("owner=100" & vbTab)))
        ' The three other blocks keep their old text.
        Assert.Equal(3, texts.Count(Function(t) t.EndsWith("contents=Old text")))
    End Sub

    ''' <summary>
    ''' The file is ten minutes newer than the stamp, so it is skipped with DelTim 30 and updated
    ''' after DelTim is set to 5 in the same run.
    ''' </summary>
    <Fact>
    Public Sub LinkCountsAsChangedOnlyWhenTheFileIsNewerThanDelTimMinutes()
        Dim ses As New HostSession(), dwg = Linked(ses, Stale)
        Setup(ses, 30)
        Dim out = Icad(ses, dwg, {"WD2CADUS", "ALL"}.Concat(Defaults(5)).Concat({"WD2CADUS", "ALL", "QUIT"}).ToArray())
        Dim skipped = out.IndexOf("DS> Link [" & Name & "] Appears Unchanged, Skipped."), done = out.IndexOf(") ... Done.")
        ' Done must come after the skip, which shows that the second update used the new DelTim.
        Assert.True(skipped >= 0 AndAlso done > skipped, out)
    End Sub

    ''' <summary>
    ''' Version 1.0 data is read in its own field order and saved in version 2.0 order.
    ''' </summary>
    <Fact>
    Public Sub LinkDataOfVersion1IsReadAndWrittenBackAsVersion2()
        Dim ses As New HostSession(), rtf = Doc(ses.PathOf("doc.rtf"), Name)
        ' Version 1.0 links name the style "!defaults".
        Style(ses.Folder, "!defaults")
        ' In 1.0 data the stamp comes before the bookmark, blank fields follow, and the scale is
        ' the last field.
        Dim dwg = Links(ses.PathOf("v1.dwg"), {Name, "1.0", rtf, Stale, Name, "", "", "", "", "", "", "2.5"})
        Setup(ses, 0)
        Dim out = Icad(ses, dwg, "WD2CADUS", "ALL", "SAVE " & dwg, "QUIT")
        Assert.Contains("DS> Processing (" & Name & ") of (" & rtf & ") ... Done.", out)
        ' Substring(6) drops both "x1000=" and "x1001=", which have the same length.
        Dim data = Assert.Single(Objects(dwg, "INSERT")).Split(vbTab).Where(Function(f) f.StartsWith("x10")).Select(Function(f) f.Substring(6)).ToArray()
        Assert.Equal({"DSTP_WD2CAD", "2.0", rtf, Name}, data.Take(4))
        Assert.NotEqual(Stale, data(4))
        ' The style becomes "!defaults" and the scale 2.5 comes from the last 1.0 field.
        Assert.Equal({"!defaults", "2.5"}, data.Skip(5).Take(2))
        Assert.EndsWith(";Second text", Assert.Single(Objects(dwg, "MTEXT")))
    End Sub

    ''' <summary>
    ''' The properties dialog is opened on insert 102; a missing file is refused and the dialog
    ''' stays open, then a relative path and a new scale are accepted and the link is rebuilt.
    ''' </summary>
    <Fact>
    Public Sub PropertiesRefuseAMissingFileThenRewriteTheLinkAndUpdateIt()
        Dim ses As New HostSession(), dwg = Linked(ses, Fresh), rtf = ses.PathOf("doc.rtf")
        Dim other = Doc(ses.PathOf(Path.Combine("docs", "other.rtf")), Name, "Other text")
        ' After the refusal, CLICK OK closes the message and the same dialog takes the other file.
        Dim out = Icad(ses, dwg, "WD2CADEP", "102", "DIALOG", "SET PrcFil " & ses.PathOf("gone.rtf"), "CLICK Accept", "DIALOG", "CLICK OK",
                       "SET PrcFil " & other, "SET PthRel 1", "SET SclFac 2", "DIALOG", "CLICK Accept", "SAVE " & dwg, "QUIT")
        Assert.Contains("PrcFil TextBox """ & rtf & """", out)
        Assert.Contains("PrcAra TextBox """ & Name & """", out)
        Assert.Contains("StyLst ComboBox ""Standard""", out)
        ' The scale box shows the stored text as it is, six decimals.
        Assert.Contains("SclFac TextBox ""1.000000""", out)
        Assert.Contains("message: Designated File Does Not Exist!", out)
        Assert.Contains("PrcFil TextBox ""./docs/other.rtf""", out)
        Dim link = Assert.Single(Objects(dwg, "INSERT"))
        Assert.Contains(vbTab & "scale=2,2,2" & vbTab, link)
        Assert.Contains(vbTab & "x1000=./docs/other.rtf" & vbTab & "x1000=" & Name & vbTab, link)
        ' The scale is stored as typed, "2", not with six decimals.
        Assert.EndsWith(vbTab & "x1000=Standard" & vbTab & "x1000=2", link)
        ' The block is rebuilt from the bookmark in other.rtf, so one MText of its second
        ' paragraph is left.
        Assert.EndsWith(";Other text", Assert.Single(Objects(dwg, "MTEXT")))
    End Sub

    ''' <summary>
    ''' Launching from insert 102 opens the stored file in Word with the selection placed at the
    ''' bookmark.
    ''' </summary>
    <Fact>
    Public Sub LaunchOpensTheDocumentAtTheBookmark()
        Dim ses As New HostSession()
        Dim out = Icad(ses, Linked(ses, Fresh), "WD2CADLE", "102", "WORD TYPE", "QUIT")
        Assert.Contains("Word: " & ses.PathOf("doc.rtf") & " (selection 11 11)", out)
    End Sub

    ''' <summary>
    ''' Every manager action is run on the drawing's one link, ending with its deletion.
    ''' </summary>
    <Fact>
    Public Sub ManagerShowsTheLinkAndActsOnIt()
        Dim ses As New HostSession(), dwg = Linked(ses, Fresh), rtf = ses.PathOf("doc.rtf")
        Dim out = Icad(ses, dwg, "WD2CADMG", "PICK LnkGrd 0", "DIALOG", "CLICK ShoHlp", "CLICK OptZom", "VIEWCTR", "CLICK TbrCpy", "CLICK TbrSav", "CLICK openSaveButton",
                       "CLICK TbrTbl", "100,100", "CLICK TbrExl", "EXCEL TYPE", "CLICK TbrWrd", "WORD TYPE", "CLICK OptRun", "WORD TYPE",
                       "CLICK OptUpd", "CLICK OptDel", "CLICK Yes", "CLICK OptDel", "DIALOG", "CLICK Cancel", "SAVE " & dwg, "QUIT")
        Assert.Contains("LnkFrm GroupBox ""Drawing Links (1)""", out)
        ' details is only the output between picking the row and zooming, so the rows checked are
        ' the ones shown for the pick.
        Dim details = out.Substring(out.IndexOf("PICK LnkGrd 0"), out.IndexOf("CLICK OptZom") - out.IndexOf("PICK LnkGrd 0"))
        ' The difference is 0 seconds because Fresh equals the file's date, and the handle 258 is
        ' hex 102.
        For Each row In {"Link Name:" & vbTab & Name, "Stored File:" & vbTab & rtf, "Style:" & vbTab & "Standard", "Created:", "Updated:",
                         "File Date:", "Difference:" & vbTab & "0 seconds", "InsPntX:" & vbTab & "10.00", "Handle:" & vbTab & "258"}
            Assert.Contains(row, details)
        Next
        Assert.Contains("Zoom window", out)
        ' TbrSav wrote WD2CAD.txt in the session folder: a header row, then one row per field.
        Dim saved = File.ReadAllLines(ses.PathOf("WD2CAD.txt"))
        Assert.Equal({"Field" & vbTab & "Value", "Link Name:" & vbTab & Name}, saved.Take(2))
        ' The rows sent to Excel and to Word are checked in the output after each export.
        Assert.Contains(vbLf & "Link Name:" & vbTab & Name & vbLf & "Stored File:" & vbTab & rtf, out.Substring(out.IndexOf("EXCEL TYPE")))
        Assert.Contains(vbLf & "Link Name:" & vbTab & Name & vbLf, out.Substring(out.IndexOf("CLICK TbrWrd")))
        Assert.Contains("Word: " & rtf, out.Substring(out.IndexOf("CLICK OptRun")))
        Assert.Contains("DS> Processing (" & Name & ") of (" & rtf & ") ... Done.", out)
        Assert.Contains("LnkFrm GroupBox ""Drawing Links (0)""", out)
        ' After the only link is deleted, OptDel is disabled.
        Assert.Contains("OptDel is disabled", out)
        Assert.Empty(Objects(dwg, "INSERT"))
        ' The table from TbrTbl, placed at 100,100, lists the link and stays after the link is
        ' deleted.
        Assert.Contains("cell1,1=" & Name, Assert.Single(Objects(dwg, "ACAD_TABLE")))
    End Sub

    ''' <summary>
    ''' Drawings are gathered from files and folders, searched for outdated links, and only those
    ''' are updated and saved.
    ''' </summary>
    <Fact>
    Public Sub DrawingUpdateFindsOutdatedDrawingsAndUpdatesThemInASecondHost()
        Dim ses As New HostSession(), rtf = Doc(ses.PathOf("doc.rtf"), Name), sub1 = ses.PathOf("sub")
        Style(ses.Folder)
        Style(sub1)
        Dim a = Links(ses.PathOf("a.dwg"), V2(Name, rtf, Stale)), b = Links(ses.PathOf("b.dwg"), V2(Name, rtf, Fresh))
        ' c.dwg stores "../doc.rtf", resolved from the sub folder to the session's doc.rtf.
        Dim c = Links(Path.Combine(sub1, "c.dwg"), V2(Name, "../doc.rtf", Stale)), n = Links(ses.PathOf("new.dwg"), V2(Name, rtf, Stale))
        ' Only the header changes, so new.dwg still holds a stale link but is refused as
        ' incompatible.
        File.WriteAllLines(n, {"AC1040"}.Concat(File.ReadAllLines(n).Skip(1)))
        ' A corrupt drawing is reported and the search goes on; d.dwg is found outdated, then overwritten (by Word) so it no longer opens.
        Dim bad = ses.PathOf("corrupt.dwg"), d = Links(ses.PathOf("d.dwg"), V2(Name, rtf, Stale))
        ' The JUNK entity makes the drawing unreadable.
        File.WriteAllLines(bad, {"AC1032", "JUNK" & vbTab & "handle=1"})
        Dim list = ses.PathOf("list.txt")
        ' The list is saved, cleared and loaded back before the search, so the search runs on the
        ' list read from list.txt; Word then saves over d.dwg before the update.
        Dim out = Icad(ses, Nothing, "WD2CADUD", "CLICK AddFil", "SET fileNameComboBox """ & a & """ """ & b & """", "CLICK openSaveButton",
                       "SET IncSub 1", "CLICK AddFol", "SET folderBrowserTreeView " & ses.Folder, "CLICK okButton",
                       "CLICK AddSav", "SET fileNameComboBox " & list, "CLICK openSaveButton", "CLICK AddClr", "CLICK AddLst",
                       "SET fileNameComboBox " & list, "CLICK openSaveButton", "CLICK StaStp", "DIALOG", "CLICK CpyClp",
                       "WORD OPEN " & rtf, "WORD SAVE " & d, "CLICK UpdRes", "ESC", "QUIT")
        ' The chosen files come first, then the folder's, then the subfolder's; a.dwg and b.dwg,
        ' already listed, are not added twice.
        Assert.Equal({a, b, bad, d, n, c}, File.ReadAllLines(list))
        Assert.Contains("[new.dwg] Incompatible Drawing!", out)
        Assert.Contains("[corrupt.dwg] Error Reading Drawing!", out)
        ' The results are the stale, readable drawings a, d and c, all checked; b is Fresh, and
        ' new and corrupt are left out.
        Assert.Contains("ResLst CheckedListBox" & vbLf & "                  [x] " & a & vbLf & "                  [x] " & d & vbLf & "                  [x] " & c & vbLf, out)
        Assert.Contains("StaStp Button ""Start Search""", out)
        Assert.Contains("[d.dwg] Error Updating Drawing!", out)
        Assert.DoesNotContain("Dialog word failed", out)
        Assert.Contains("Saved " & a, out)
        Assert.Contains("Saved " & c, out)
        For Each updated In {a, c}
            Assert.DoesNotContain(Stale, Assert.Single(Objects(updated, "INSERT")))
            Assert.EndsWith(";Second text", Assert.Single(Objects(updated, "MTEXT")))
        Next
        ' b.dwg is not outdated, so its text is untouched.
        Assert.EndsWith("contents=Old text", Assert.Single(Objects(b, "MTEXT")))
        ' new.dwg is never opened, so its stamp stays.
        Assert.Contains(Stale, Assert.Single(Objects(n, "INSERT")))
    End Sub

End Class
