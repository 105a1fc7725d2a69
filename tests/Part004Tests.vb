Imports System.IO
Imports Xunit

Public Class Part004Tests

    ''' <summary>A drawing of the host's text format in the session's folder; model space first.</summary>
    Private Shared Function Drawing(ses As HostSession, name As String, ParamArray lines As String()) As String
        ' Makes no folder; when the name lies under job/, Memo or Style has to create that folder
        ' first.
        Dim dwg = ses.PathOf(name)
        ' The model space block 1F is written ahead of the given objects.
        File.WriteAllText(dwg, "AC1032" & vbLf & Fields("BLOCK", "handle=1F", "name=*Model_Space") & vbLf & String.Join(vbLf, lines) & vbLf)
        Return dwg
    End Function

    Private Shared Function Fields(type As String, ParamArray pairs As String()) As String
        Return type & vbTab & String.Join(vbTab, pairs)
    End Function

    ''' <summary>A link block WD2CAD_name with one old MText, and its insert carrying part 004's xdata.</summary>
    Private Shared Function Link(handle As Integer, name As String, ParamArray xdata As String()) As String
        ' Handles are laid out from the given number: block, MText and insert at +0, +1 and +2,
        ' written in hex. For example, Link(&H30, ...) gives 30, 31 and 32, which is why tests
        ' select the inserts as "32 42 52".
        Dim blk = Hex(handle), ins = Hex(handle + 2)
        Return Fields("BLOCK", "handle=" & blk, "name=WD2CAD_" & name) & vbLf &
               Fields("MTEXT", "handle=" & Hex(handle + 1), "owner=" & blk, "location=0,0,0", "height=1", "contents=Old text " & name) & vbLf &
               Fields("INSERT", "handle=" & ins, "block=WD2CAD_" & name, "position=0,0,0", "x1001=ALVOVEX_WD2CAD") & vbTab &
               String.Join(vbTab, xdata.Select(Function(v) "x1000=" & v))
    End Function

    ''' <summary>memo.rtf with bookmarks WD2CAD_A (two paragraphs) and WD2CAD_B, last written at the returned time.</summary>
    Private Shared Function Memo(ses As HostSession, name As String) As Date
        Dim rtf = ses.PathOf(name)
        Directory.CreateDirectory(Path.GetDirectoryName(rtf))
        File.WriteAllText(rtf, "{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 Heading\par" & vbLf &
                          "{\*\bkmkstart WD2CAD_A}First linked paragraph\par" & vbLf & "Second linked paragraph{\*\bkmkend WD2CAD_A}\par" & vbLf &
                          "{\*\bkmkstart WD2CAD_B}Other bookmarked text{\*\bkmkend WD2CAD_B}\par" & vbLf & "}")
        ' The write time is set an hour back and cut to whole seconds. A stamp written as text in
        ' whole seconds then matches it exactly.
        Dim written = Date.Now.AddHours(-1)
        written = written.AddTicks(-(written.Ticks Mod TimeSpan.TicksPerSecond))
        File.SetLastWriteTime(rtf, written)
        Return written
    End Function

    ''' <summary>A style file as SettingsWrite writes it, with only its text height.</summary>
    Private Shared Sub Style(path As String, height As String)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        ' The style file is a list of alternating lines, each key followed by its value.
        File.WriteAllText(path, "Version" & vbLf & "2.1" & vbLf & "OvrSiz" & vbLf & height & vbLf)
    End Sub

    Private Shared Function Lines(dwg As String, type As String) As String()
        Return File.ReadAllLines(dwg).Where(Function(l) l.StartsWith(type & vbTab)).ToArray()
    End Function

    <Fact>
    Public Sub UpdateRebuildsTheChangedLinkAndSkipsTheUnchanged()
        ' The drawing, its document and its style stand in a folder other than the working one.
        Dim ses As New HostSession(), written = Memo(ses, "job/memo.rtf"), saved = ses.PathOf("saved.dwg")
        ' The style file Memo.WSS lies beside the drawing in job/, where style "Memo" must be
        ' found.
        Style(ses.PathOf("job/Memo.WSS"), "2.5")
        ' Link A is stamped a day before the document's write time, so it is outdated. B carries
        ' that exact time and counts as unchanged. C names a bookmark the document lacks.
        Dim dwg = Drawing(ses, "job/links.dwg",
                          Link(&H30, "A", "2.0", "memo.rtf", "WD2CAD_A", written.AddDays(-1).ToString, "Memo", "1.0"),
                          Link(&H40, "B", "2.0", "memo.rtf", "WD2CAD_B", written.ToString, "Memo", "1.0"),
                          Link(&H50, "C", "2.0", "memo.rtf", "WD2CAD_C", written.AddDays(-1).ToString, "Memo", "1.0"))
        Dim out = ses.Run("bcad", HostSession.Plugin("004"), dwg, "WD2CADUS", "32 42 52", "SAVE " & saved, "QUIT")
        Assert.Contains("DS> Link [WD2CAD_B] Appears Unchanged, Skipped.", out)
        Assert.Contains("DS> Processing (WD2CAD_A) of (memo.rtf) ... Done.", out)
        ' The document has no bookmark WD2CAD_C: the link fails and keeps its stamp, so the next run tries it again.
        Assert.Contains("DS> Processing (WD2CAD_C) of (memo.rtf) ... Error!", out)
        ' INSERT (2) is C's insert, because lines keep their file order.
        Assert.Contains(vbTab & "x1000=WD2CAD_C" & vbTab & "x1000=" & written.AddDays(-1).ToString & vbTab, Lines(saved, "INSERT")(2))
        Dim texts = Lines(saved, "MTEXT")
        ' A's two paragraphs, plus B's and C's kept old texts, give 2 + 1 + 1 = 4 MTexts.
        Assert.Equal(4, texts.Length)
        ' The height 2.5 comes from Memo.WSS.
        Assert.Contains(texts, Function(t) t.Contains("owner=30") AndAlso t.Contains("height=2.5") AndAlso t.EndsWith(";First linked paragraph"))
        Assert.Contains(texts, Function(t) t.Contains("owner=30") AndAlso t.EndsWith(";Second linked paragraph"))
        Assert.Contains(texts, Function(t) t.Contains("owner=40") AndAlso t.EndsWith("=Old text B"))
        Assert.Contains(vbTab & "x1000=WD2CAD_A" & vbTab & "x1000=" & written.ToString & vbTab, Lines(saved, "INSERT")(0))
    End Sub

    <Fact>
    Public Sub LinkDataOfVersionOneAndTwoIsReadAndWrittenBackAsTwo()
        Dim ses As New HostSession(), written = Memo(ses, "memo.rtf"), saved = ses.PathOf("saved.dwg")
        ' Version 1.0: date at 3, link name at 4, scale at 11, style "!defaults" (the plug-in's Data folder).
        ' Version 2.0: link name at 3, date at 4, style at 5 (here found on the support path), scale at 6.
        Style(Path.Combine(ses.Folder, "tmp", "bcad-roaming", "Roam.WSS"), "3.5")
        Dim old = written.AddDays(-1).ToString
        Dim dwg = Drawing(ses, "links.dwg",
                          Link(&H30, "A", "1.0", "memo.rtf", old, "WD2CAD_A", "-", "-", "-", "-", "-", "-", "0.5"),
                          Link(&H40, "B", "2.0", "memo.rtf", "WD2CAD_B", old, "Roam", "0.25"))
        Dim out = ses.Run("bcad", HostSession.Plugin("004"), dwg, "WD2CADUS", "ALL", "SAVE " & saved, "QUIT")
        Assert.Contains("DS> Processing (WD2CAD_A) of (memo.rtf) ... Done.", out)
        Assert.Contains("DS> Processing (WD2CAD_B) of (memo.rtf) ... Done.", out)
        Dim inserts = Lines(saved, "INSERT"), stamp = written.ToString
        ' The version 1.0 link is rewritten in 2.0 order. It gets the new stamp and the style
        ' "!defaults", and keeps its scale of 0.5.
        Assert.Contains("x1000=2.0" & vbTab & "x1000=memo.rtf" & vbTab & "x1000=WD2CAD_A" & vbTab & "x1000=" & stamp & vbTab & "x1000=!defaults" & vbTab & "x1000=0.5" & vbTab, inserts(0))
        Assert.EndsWith("x1000=2.0" & vbTab & "x1000=memo.rtf" & vbTab & "x1000=WD2CAD_B" & vbTab & "x1000=" & stamp & vbTab & "x1000=Roam" & vbTab & "x1000=0.25", inserts(1))
        Dim texts = Lines(saved, "MTEXT")
        ' With the "!defaults" style, A's text comes out at height 8. B's height of 3.5 comes from
        ' Roam.WSS.
        Assert.Contains(texts, Function(t) t.Contains("owner=30") AndAlso t.Contains("height=8") AndAlso t.EndsWith(";First linked paragraph"))
        Assert.Contains(texts, Function(t) t.Contains("owner=40") AndAlso t.Contains("height=3.5") AndAlso t.EndsWith(";Other bookmarked text"))
    End Sub

    <Fact>
    Public Sub TextGridGoesToWordByFreetextAndByLinework()
        Dim ses As New HostSession()
        ' Lines at y 12, 9 and 6 and at x -1, 9 and 19 frame a 2 by 2 grid. Bolt at y 7 and 12 at
        ' y 8 both fall in the lower row.
        Dim dwg = Drawing(ses, "grid.dwg",
            Fields("TEXT", "handle=40", "position=0,10,0", "height=1", "text=Item"),
            Fields("TEXT", "handle=41", "position=10,10,0", "height=1", "text=Qty"),
            Fields("TEXT", "handle=42", "position=0,7,0", "height=1", "text=Bolt"),
            Fields("MTEXT", "handle=43", "location=10,8,0", "height=1", "contents=12"),
            Fields("LINE", "handle=50", "start=-1,12,0", "end=19,12,0"),
            Fields("LINE", "handle=51", "start=-1,9,0", "end=19,9,0"),
            Fields("LINE", "handle=52", "start=-1,6,0", "end=19,6,0"),
            Fields("LINE", "handle=53", "start=-1,12,0", "end=-1,6,0"),
            Fields("LINE", "handle=54", "start=9,12,0", "end=9,6,0"),
            Fields("LINE", "handle=55", "start=19,12,0", "end=19,6,0"))
        ' The same ten objects are exported once in each mode, closing Word in between.
        Dim out = ses.Run("bcad", HostSession.Plugin("004"), dwg, "WD2CADTAE", "Freetext", "ALL", "WORD TYPE", "WORD QUIT",
                          "WD2CADTAE", "Linework", "ALL", "WORD TYPE", "QUIT")
        Dim table = vbLf & "Item" & vbTab & "Qty" & vbLf & "Bolt" & vbTab & "12" & vbLf & "Command:"
        Assert.Contains("6 filtered out", out)
        Assert.Contains("4 filtered out", out)
        ' Each mode must type the same table, followed directly by the next command, so it is
        ' found exactly twice.
        Assert.Equal(2, out.Split({table}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub BlockAttributesGoToAWordTableTopToBottom()
        Dim ses As New HostSession()
        Dim rows As New List(Of String) From {
            Fields("BLOCK", "handle=30", "name=TAG"),
            Fields("ATTDEF", "handle=31", "owner=30", "height=1", "tag=NUM", "text="),
            Fields("ATTDEF", "handle=32", "owner=30", "height=1", "tag=DESC", "text="),
            Fields("ATTDEF", "handle=34", "owner=30", "height=1", "tag=NOTE", "text="),
            Fields("LINE", "handle=33", "start=0,0,0", "end=1,1,0")}
        ' Each entry holds the insert's hex handle, its x and y, and its NUM and DESC texts. The
        ' attributes take the handles at +1 and +2.
        For Each ins In {"40,0,10,B2,Second", "43,0,20,A1,First", "46,5,10,C3,Third"}
            Dim v = ins.Split(","c), h = Convert.ToInt32(v(0), 16)
            rows.Add(Fields("INSERT", "handle=" & v(0), "block=TAG", "position=" & v(1) & "," & v(2) & ",0"))
            rows.Add(Fields("ATTRIB", "handle=" & Hex(h + 1), "owner=" & v(0), "height=1", "tag=NUM", "text=" & v(3)))
            rows.Add(Fields("ATTRIB", "handle=" & Hex(h + 2), "owner=" & v(0), "height=1", "tag=DESC", "text=" & v(4)))
        Next
        Dim out = ses.Run("bcad", HostSession.Plugin("004"), Drawing(ses, "att.dwg", rows.ToArray()), "WD2CADTBE", "ALL", "WORD TYPE", "QUIT")
        ' No insert holds NOTE: its column stays empty.
        Assert.Contains(vbLf & "NUM" & vbTab & "DESC" & vbTab & "NOTE" & vbLf & "A1" & vbTab & "First" & vbTab & vbLf & "B2" & vbTab & "Second" & vbTab & vbLf & "C3" & vbTab & "Third" & vbTab & vbLf, out)
    End Sub

    <Fact>
    Public Sub CircleJigAddsTheDraggedCircle()
        Dim ses As New HostSession(), dwg = ses.PathOf("jig.dwg")
        ' The circle is given a center of 10,5 and a radius of 2.5. The output shows the radius as
        ' 2.500.
        Dim out = ses.Run("bcad", HostSession.Plugin("004"), Nothing, "WD2CADCJ", "10,5", "2.5", "MODEMACRO", "SAVE " & dwg, "QUIT")
        Assert.Contains(vbLf & "2.500", out)
        Dim c = Assert.Single(Lines(dwg, "CIRCLE"))
        Assert.Contains(vbTab & "center=10,5,0", c)
        Assert.Contains(vbTab & "radius=2.5", c)
    End Sub

End Class
