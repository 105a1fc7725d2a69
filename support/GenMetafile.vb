' Pictures: texts of the drawing written as a Windows metafile, and the format of an image file.
#If ACAD Then
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
#Else
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
#End If
Imports System.Drawing.Imaging
Imports System.IO

Public Module GenMetafile

    ' Metafile logical units: 1440 an inch, and six inches across the picture at its widest.
    Private Const WmfInc As Integer = 1440
    Private Const WmfWid As Integer = 6 * WmfInc

    ''' <summary>
    ''' Writes the TEXT and MTEXT among Ids to FilNam as a Windows metafile: each text at its place
    ''' in the drawing, at its height and angle, in black Arial. With PlcHdr the file starts with
    ''' the placeable header, which gives the picture its size. False when Ids hold no text. Only
    ''' reads, in the caller's transaction.
    ''' </summary>
    Public Function ExportWMF(ByVal Ids As List(Of ObjectId), ByVal FilNam As String, ByVal PlcHdr As Boolean) As Boolean
        Dim TxtLst As List(Of Entity) = Ids.Select(Function(Oid) CType(Oid.GetObject(OpenMode.ForRead), Entity)).Where(
            Function(Ent) TypeOf Ent Is DBText OrElse TypeOf Ent Is MText).ToList
        If TxtLst.Count = 0 Then Return False
        Dim AllExt As Extents3d = TxtLst(0).GeometricExtents
        For Each TxtEnt As Entity In TxtLst
            AllExt.AddExtents(TxtEnt.GeometricExtents)
        Next
        Dim DwgWid As Double = AllExt.MaxPoint.X - AllExt.MinPoint.X, DwgHgt As Double = AllExt.MaxPoint.Y - AllExt.MinPoint.Y
        Dim WmfScl As Double = WmfWid / Math.Max(Math.Max(DwgWid, DwgHgt), 0.000001)
        ' Drawing points become logical units from the upper left corner, y running down.
        Dim LogHor = Function(DwgX As Double) CInt(Math.Round((DwgX - AllExt.MinPoint.X) * WmfScl))
        Dim LogVer = Function(DwgY As Double) CInt(Math.Round((AllExt.MaxPoint.Y - DwgY) * WmfScl))

        Dim MaxRec As Integer = 0
        Using RecStm As New MemoryStream, RecWrt As New BinaryWriter(RecStm)
            ' The window (origin, then extent, each y before x), a transparent background, black text.
            WmfRecord(RecWrt, MaxRec, &H20B, Words(0, 0))
            WmfRecord(RecWrt, MaxRec, &H20C, Words(LogVer(AllExt.MinPoint.Y), LogHor(AllExt.MaxPoint.X)))
            WmfRecord(RecWrt, MaxRec, &H102, Words(1))
            WmfRecord(RecWrt, MaxRec, &H209, Words(0, 0))
            For Each TxtEnt As Entity In TxtLst
                ' A TEXT stands on its baseline at Position (alignment 24, TA_BASELINE); an MTEXT
                ' hangs from Location (alignment 0, TA_TOP), a line each 5/3 of its height down.
                Dim TxtLin() As String, TxtHgt As Double, TxtRot As Double, TxtPnt As Point3d, TxtAln As Integer
                If TypeOf TxtEnt Is DBText Then
                    Dim DbtEnt As DBText = TxtEnt
                    TxtLin = {DbtEnt.TextString} : TxtHgt = DbtEnt.Height : TxtRot = DbtEnt.Rotation : TxtPnt = DbtEnt.Position : TxtAln = 24
                Else
                    Dim MtxEnt As MText = TxtEnt
                    TxtLin = MtxEnt.Text.Split({vbCrLf, vbCr, vbLf}, StringSplitOptions.None)
                    TxtHgt = MtxEnt.TextHeight : TxtRot = 0.0 : TxtPnt = MtxEnt.Location : TxtAln = 0
                End If
                ' The font (LOGFONT: height, width, escapement and orientation in tenths of a
                ' degree, weight; plain, ANSI, proof quality; face name in 32 bytes) becomes object
                ' 0, is selected for the lines, then deleted.
                Dim AngTen As Integer = CInt(Math.Round(TxtRot * 1800.0 / Math.PI))
                Dim FntByt As New List(Of Byte)(Words(-CInt(Math.Round(TxtHgt * WmfScl)), 0, AngTen, AngTen, 400))
                FntByt.AddRange(New Byte() {0, 0, 0, 0, 0, 0, 2, 0})
                FntByt.AddRange(AnsiBytes("Arial").Concat(New Byte(31 - "Arial".Length) {}))
                WmfRecord(RecWrt, MaxRec, &H12E, Words(TxtAln))
                WmfRecord(RecWrt, MaxRec, &H2FB, FntByt.ToArray)
                WmfRecord(RecWrt, MaxRec, &H12D, Words(0))
                For LinIdx As Integer = 0 To TxtLin.Length - 1
                    ' TEXTOUT: the length, the characters padded to a whole word, then y and x.
                    Dim LinByt As New List(Of Byte)(Words(TxtLin(LinIdx).Length))
                    LinByt.AddRange(AnsiBytes(TxtLin(LinIdx)))
                    If TxtLin(LinIdx).Length Mod 2 = 1 Then LinByt.Add(0)
                    LinByt.AddRange(Words(LogVer(TxtPnt.Y - TxtHgt * 5.0 / 3.0 * LinIdx), LogHor(TxtPnt.X)))
                    WmfRecord(RecWrt, MaxRec, &H521, LinByt.ToArray)
                Next
                WmfRecord(RecWrt, MaxRec, &H1F0, Words(0))
            Next
            ' The end of the file.
            WmfRecord(RecWrt, MaxRec, &H0, {})

            Using WmfWrt As New BinaryWriter(File.Create(FilNam))
                If PlcHdr Then
                    ' The placeable header: its key, the picture's box, the units an inch, and the
                    ' checksum of these ten words.
                    Dim PlcWrd() As Byte = Words(&HCDD7, &H9AC6, 0, 0, 0, LogHor(AllExt.MaxPoint.X), LogVer(AllExt.MinPoint.Y), WmfInc, 0, 0)
                    Dim ChkSum As Integer = 0
                    For WrdIdx As Integer = 0 To PlcWrd.Length - 1 Step 2
                        ChkSum = ChkSum Xor BitConverter.ToUInt16(PlcWrd, WrdIdx)
                    Next
                    WmfWrt.Write(PlcWrd)
                    WmfWrt.Write(CUShort(ChkSum))
                End If
                ' The header: a memory metafile of version 3.0, nine words long, with one object.
                WmfWrt.Write(Words(1, 9, &H300))
                WmfWrt.Write(CInt(9 + RecStm.Length \ 2))
                WmfWrt.Write(CShort(1))
                WmfWrt.Write(MaxRec)
                WmfWrt.Write(CShort(0))
                WmfWrt.Write(RecStm.ToArray)
            End Using
        End Using
        Return True
    End Function

    ''' <summary>Writes one metafile record, and keeps in MaxRec the largest size in words, which the header gives.</summary>
    Private Sub WmfRecord(ByVal RecWrt As BinaryWriter, ByRef MaxRec As Integer, ByVal RecFnc As Integer, ByVal RecPrm() As Byte)
        Dim RecSiz As Integer = 3 + RecPrm.Length \ 2
        RecWrt.Write(RecSiz)
        RecWrt.Write(CUShort(RecFnc))
        RecWrt.Write(RecPrm)
        MaxRec = Math.Max(MaxRec, RecSiz)
    End Sub

    ''' <summary>The values as 16-bit little-endian words.</summary>
    Private Function Words(ParamArray WrdVal() As Integer) As Byte()
        Return WrdVal.SelectMany(Function(Val) BitConverter.GetBytes(CUShort(Val And &HFFFF))).ToArray
    End Function

    ''' <summary>The text in the ANSI code page's first 256 characters, others as "?".</summary>
    Private Function AnsiBytes(ByVal Txt As String) As Byte()
        Return Txt.Select(Function(TxtChr) If(AscW(TxtChr) < 256, CByte(AscW(TxtChr)), CByte(AscW("?"c)))).ToArray
    End Function

    ''' <summary>The image format of a file extension ("PNG", ".jpg"); PNG for one not known.</summary>
    Public Function FormatByExt(ByVal Ext As String) As ImageFormat
        Select Case Ext.TrimStart("."c).ToUpper
            Case "BMP" : Return ImageFormat.Bmp
            Case "GIF" : Return ImageFormat.Gif
            Case "JPG", "JPEG" : Return ImageFormat.Jpeg
            Case "TIF", "TIFF" : Return ImageFormat.Tiff
            Case Else : Return ImageFormat.Png
        End Select
    End Function

End Module
