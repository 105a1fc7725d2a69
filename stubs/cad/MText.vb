' Stand-in for the CAD host's database (a plain replacement, not the host's library): multiline text,
' its format codes, the size estimate of a text, and the conversion of an RTF fragment into codes.
'
' Codes used: {...} a group (the height inside is restored after it), \P a paragraph break,
' \f<font>|b<0/1>|i<0/1>; a font, \H<h>; a height and \H<f>x; f times the height in force,
' \C<aci>; a colour, \pxi<first>,l<left>; a paragraph's indents, \\ \{ \} literal characters,
' ^I a tab. Other codes of the form \X...; are skipped when the text is read.
#If ACAD Then
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Namespace Autodesk.AutoCAD.DatabaseServices
#Else
Imports Teigha.Geometry
Imports Teigha.Colors
Namespace Teigha.DatabaseServices
#End If

    ''' <summary>The lines a formatted text breaks into: a character is 0.6 of its height wide, a text
    ''' wraps at the width (0: never), and a line follows the one above at 5/3 of its height.</summary>
    Friend Class MTextLayout
        Friend Const CharWidth As Double = 0.6, LineSpacing As Double = 5.0 / 3.0
        Friend ReadOnly LineHeights As New List(Of Double), LineWidths As New List(Of Double)
        Friend ReadOnly Plain As New System.Text.StringBuilder()

        ''' <summary>The height from the top of the first line to the base of the last.</summary>
        Friend ReadOnly Property Height As Double
            Get
                Return LineHeights(0) + LineHeights.Skip(1).Sum() * LineSpacing
            End Get
        End Property
        Friend ReadOnly Property Width As Double
            Get
                Return LineWidths.Max()
            End Get
        End Property

        Friend Shared Function Measure(contents As String, textHeight As Double, maxWidth As Double) As MTextLayout
            Dim lay As New MTextLayout()
            Dim h = textHeight, heights As New Stack(Of Double)
            Dim lineH As Double = 0, lineW As Double = 0
            Dim newLine = Sub()
                              lay.LineHeights.Add(If(lineH = 0, h, lineH)) : lay.LineWidths.Add(lineW)
                              lineH = 0 : lineW = 0
                          End Sub
            Dim put = Sub(ch As Char)
                          Dim w = CharWidth * h * If(ch = ControlChars.Tab, 4, 1)
                          If maxWidth > 0 AndAlso lineW > 0 AndAlso lineW + w > maxWidth Then newLine()
                          lineW += w : lineH = Math.Max(lineH, h)
                          lay.Plain.Append(ch)
                      End Sub
            Dim s = If(contents, ""), i As Integer = 0
            While i < s.Length
                Dim c = s(i)
                If c = "\"c AndAlso i + 1 < s.Length Then
                    Dim code = s(i + 1)
                    i += 2
                    Select Case code
                        Case "P"c : newLine() : lay.Plain.Append(vbCrLf)
                        Case "~"c : put(" "c)
                        Case "\"c, "{"c, "}"c : put(code)
                        Case "L"c, "l"c, "O"c, "o"c, "K"c, "k"c, "N"c
                        Case Else
                            Dim semi = s.IndexOf(";"c, i)
                            If semi < 0 Then semi = s.Length
                            Dim arg = s.Substring(i, semi - i)
                            i = semi + 1
                            If code = "H"c Then
                                Dim f As Double
                                If Double.TryParse(arg.TrimEnd("x"c, "X"c), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, f) Then h = If(arg.EndsWith("x", StringComparison.OrdinalIgnoreCase), h * f, f)
                            ElseIf code = "S"c Then
                                For Each sc In arg.Replace("^"c, "/"c).Replace("#"c, "/"c)
                                    put(sc)
                                Next
                            End If
                    End Select
                ElseIf c = "{"c Then
                    heights.Push(h) : i += 1
                ElseIf c = "}"c Then
                    If heights.Count > 0 Then h = heights.Pop()
                    i += 1
                ElseIf c = "^"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "I"c Then
                    put(ControlChars.Tab) : i += 2
                ElseIf c = ControlChars.Cr OrElse c = ControlChars.Lf Then
                    i += 1
                Else
                    put(c) : i += 1
                End If
            End While
            newLine()
            Return lay
        End Function
    End Class

    ''' <summary>Multiline text placed by its top left corner.</summary>
    Public Class MText
        Inherits Entity
        Public Property Location As Point3d
        Public Property Contents As String = ""
        Public Property TextHeight As Double = 0.2
        Public Property Width As Double
        Public Property Rotation As Double
        Private StyleName As String = "Standard"
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "MTEXT"
            End Get
        End Property
        Public Property TextStyleId As ObjectId
            Get
                Return DBText.TextStyleOf(If(Db, HostDatabase()), StyleName)
            End Get
            Set(value As ObjectId)
                StyleName = DirectCast(value.GetObjectInternal(), TextStyleTableRecord).Name
            End Set
        End Property
        Friend Overrides Sub DatabaseDefaults(db As Database)
            StyleName = DirectCast(db.Textstyle.GetObjectInternal(), TextStyleTableRecord).Name
        End Sub
        ''' <summary>The text without its codes, paragraphs on lines of their own.</summary>
        Public ReadOnly Property Text As String
            Get
                Return MTextLayout.Measure(Contents, TextHeight, 0).Plain.ToString()
            End Get
        End Property
        Public ReadOnly Property ActualHeight As Double
            Get
                Return MTextLayout.Measure(Contents, TextHeight, Width).Height
            End Get
        End Property
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim lay = MTextLayout.Measure(Contents, TextHeight, Width)
                Return BoxExtents(Location, Rotation, 0, -lay.Height, lay.Width, 0)
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Location = transform.Apply(Location) : Rotation += transform.RotationZ
            TextHeight *= transform.ScaleX : Width *= transform.ScaleX
        End Sub

        ''' <summary>Sets the contents from an RTF fragment (see MTextRtf).</summary>
        Public Sub SetContentsRtf(rtfString As String)
            Contents = MTextRtf.Convert(rtfString, TextHeight)
        End Sub

        Friend Overrides Sub WriteFields(r As DwgRecord)
            MyBase.WriteFields(r)
            r.Add("location", Location) : r.Add("height", TextHeight) : r.Add("width", Width) : r.Add("rotation", Rotation)
            r.Add("textstyle", StyleName) : r.Add("contents", Contents)
        End Sub
        Friend Overrides Sub ReadFields(r As DwgRecord)
            MyBase.ReadFields(r)
            Location = r.GetPoint("location") : TextHeight = r.GetDouble("height", 0.2) : Width = r.GetDouble("width") : Rotation = r.GetDouble("rotation")
            StyleName = r.Get("textstyle", "Standard") : Contents = r.Get("contents", "")
        End Sub
    End Class

    ''' <summary>Turns an RTF fragment into MText contents: each run of one font, weight and slant gets
    ''' its font code, a size other than the run before a \H<f>x; code (the first run's size is the
    ''' MText's TextHeight), a colour from the colour table a \C<aci>; code, an indented paragraph a
    ''' \pxi code (points scaled like the size), paragraphs \P; the whole is wrapped in {...}. Empty
    ''' paragraphs at either end are dropped; a fragment without text gives "".</summary>
    Friend Class MTextRtf
        Private Class RunFormat
            Friend Font, Size, ColorNo, First, Left, Uc As Integer
            Friend Bold, Italic As Boolean, Dest As String
            Friend Function Copy() As RunFormat
                Return DirectCast(MemberwiseClone(), RunFormat)
            End Function
        End Class

        Private ReadOnly Fonts As New Dictionary(Of Integer, String), Colors As New List(Of Integer())
        Private ReadOnly Out As New System.Text.StringBuilder()
        Private Fmt As New RunFormat With {.Size = 24, .ColorNo = -1, .Uc = 1, .Dest = ""}
        Private DefaultFont, CodePage, BreaksDue As Integer
        Private FontName As New System.Text.StringBuilder(), Red, Green, Blue As Integer, HasRgb As Boolean
        Private LastFont As String, LastSize, LastAci, LastFirst, LastLeft, BaseSize As Integer
        Private TextHeight As Double

        Private Shared ReadOnly Skipped As New HashSet(Of String) From {"stylesheet", "info", "pict", "header", "footer", "listtable",
            "listoverridetable", "themedata", "colorschememapping", "latentstyles", "datastore", "xmlnstbl", "rsidtbl", "fldinst", "object"}
        Private Shared ReadOnly Symbols As New Dictionary(Of String, Char) From {{"emdash", ChrW(&H2014)}, {"endash", ChrW(&H2013)},
            {"bullet", ChrW(&H2022)}, {"lquote", ChrW(&H2018)}, {"rquote", ChrW(&H2019)}, {"ldblquote", ChrW(&H201C)}, {"rdblquote", ChrW(&H201D)}}

        Friend Shared Function Convert(rtf As String, textHeight As Double) As String
            Dim c As New MTextRtf() With {.TextHeight = textHeight, .CodePage = 1252, .LastAci = -1}
            c.Parse(If(rtf, ""))
            Return If(c.Out.Length = 0, "", "{" & c.Out.ToString() & "}")
        End Function

        Private Sub Parse(s As String)
            Dim stack As New Stack(Of RunFormat), i As Integer = 0, skip As Integer = 0
            While i < s.Length
                Dim c = s(i)
                If c = "{"c Then
                    stack.Push(Fmt.Copy()) : i += 1
                ElseIf c = "}"c Then
                    If Fmt.Dest = "fonttbl" AndAlso FontName.Length > 0 Then Fonts(Fmt.Font) = FontName.ToString().Trim() : FontName.Clear()
                    If stack.Count > 0 Then Fmt = stack.Pop()
                    i += 1
                ElseIf c = "\"c AndAlso i + 1 < s.Length AndAlso Char.IsLetter(s(i + 1)) Then
                    Dim j = i + 1
                    While j < s.Length AndAlso Char.IsLetter(s(j))
                        j += 1
                    End While
                    Dim word = s.Substring(i + 1, j - i - 1), k = j
                    If k < s.Length AndAlso s(k) = "-"c Then k += 1
                    While k < s.Length AndAlso Char.IsDigit(s(k))
                        k += 1
                    End While
                    Dim hasArg = k > j AndAlso s(k - 1) <> "-"c
                    Dim arg = If(hasArg, Integer.Parse(s.Substring(j, k - j)), 1)
                    If k < s.Length AndAlso s(k) = " "c Then k += 1
                    i = k
                    If Fmt.Dest = "skip" Then Continue While
                    If word = "u" Then
                        Put(ChrW(arg And &HFFFF)) : skip = Fmt.Uc
                    Else
                        ControlWord(word, arg, hasArg)
                    End If
                ElseIf c = "\"c AndAlso i + 1 < s.Length Then
                    Dim sym = s(i + 1)
                    i += 2
                    If sym = "'"c AndAlso i + 2 <= s.Length Then
                        Dim b = System.Convert.ToByte(s.Substring(i, 2), 16)
                        i += 2
                        If skip > 0 Then skip -= 1 Else Put(System.Text.Encoding.GetEncoding(CodePage).GetString({b})(0))
                    ElseIf sym = "*"c Then
                        Fmt.Dest = "skip"
                    ElseIf sym = ControlChars.Cr OrElse sym = ControlChars.Lf Then
                        ControlWord("par", 0, False)
                    ElseIf sym = "~"c Then
                        Put(" "c)
                    ElseIf sym = "_"c Then
                        Put("-"c)
                    ElseIf sym <> "-"c Then
                        Put(sym)
                    End If
                ElseIf c = ControlChars.Cr OrElse c = ControlChars.Lf Then
                    i += 1
                Else
                    i += 1
                    If skip > 0 Then skip -= 1 Else Put(c)
                End If
            End While
        End Sub

        Private Sub ControlWord(word As String, arg As Integer, hasArg As Boolean)
            Select Case word
                Case "fonttbl", "colortbl" : Fmt.Dest = word
                Case "deff" : DefaultFont = arg : Fmt.Font = arg
                Case "ansicpg" : CodePage = arg
                Case "f"
                    Fmt.Font = arg
                    If Fmt.Dest = "fonttbl" Then FontName.Clear()
                Case "red" : Red = arg : HasRgb = True
                Case "green" : Green = arg : HasRgb = True
                Case "blue" : Blue = arg : HasRgb = True
                Case "b" : Fmt.Bold = Not hasArg OrElse arg <> 0
                Case "i" : Fmt.Italic = Not hasArg OrElse arg <> 0
                Case "fs" : Fmt.Size = arg
                Case "cf" : Fmt.ColorNo = arg
                Case "uc" : Fmt.Uc = arg
                Case "plain" : Fmt.Bold = False : Fmt.Italic = False : Fmt.Size = 24 : Fmt.Font = DefaultFont : Fmt.ColorNo = -1
                Case "pard" : Fmt.First = 0 : Fmt.Left = 0
                Case "fi" : Fmt.First = arg
                Case "li" : Fmt.Left = arg
                Case "par", "line" : If Fmt.Dest = "" AndAlso Out.Length > 0 Then BreaksDue += 1
                Case "tab" : Put(ControlChars.Tab)
                Case Else
                    If Skipped.Contains(word) Then
                        Fmt.Dest = "skip"
                    ElseIf Symbols.ContainsKey(word) Then
                        Put(Symbols(word))
                    End If
            End Select
        End Sub

        ''' <summary>One character of the fragment: a font or colour table entry, or text with its codes.</summary>
        Private Sub Put(ch As Char)
            Select Case Fmt.Dest
                Case "skip"
                Case "fonttbl"
                    If ch = ";"c Then Fonts(Fmt.Font) = FontName.ToString().Trim() : FontName.Clear() Else FontName.Append(ch)
                Case "colortbl"
                    If ch = ";"c Then
                        Colors.Add(If(HasRgb, {Red, Green, Blue}, Nothing))
                        Red = 0 : Green = 0 : Blue = 0 : HasRgb = False
                    End If
                Case Else
                    Dim inv = Globalization.CultureInfo.InvariantCulture
                    For n As Integer = 1 To BreaksDue
                        Out.Append("\P")
                    Next
                    Dim paraStart = BreaksDue > 0 OrElse Out.Length = 0
                    BreaksDue = 0
                    If BaseSize = 0 Then BaseSize = Math.Max(Fmt.Size, 1) : LastSize = BaseSize
                    Dim unit = TextHeight / (BaseSize / 2.0) / 20.0  ' drawing units a twip
                    If paraStart AndAlso (Fmt.First <> LastFirst OrElse Fmt.Left <> LastLeft) Then
                        Out.Append(String.Format(inv, "\pxi{0:0.####},l{1:0.####};", Fmt.First * unit, Fmt.Left * unit))
                        LastFirst = Fmt.First : LastLeft = Fmt.Left
                    End If
                    Dim name As String = Nothing
                    If Not Fonts.TryGetValue(Fmt.Font, name) OrElse name = "" Then name = "Arial"
                    Dim font = "\f" & name & "|b" & If(Fmt.Bold, 1, 0) & "|i" & If(Fmt.Italic, 1, 0) & ";"
                    If font <> LastFont Then Out.Append(font) : LastFont = font
                    If Fmt.Size <> LastSize AndAlso Fmt.Size > 0 Then
                        Out.Append(String.Format(inv, "\H{0:0.####}x;", Fmt.Size / LastSize)) : LastSize = Fmt.Size
                    End If
                    Dim aci As Integer = -1
                    If Fmt.ColorNo >= 0 AndAlso Fmt.ColorNo < Colors.Count AndAlso Colors(Fmt.ColorNo) IsNot Nothing Then
                        Dim rgb = Colors(Fmt.ColorNo)
                        aci = EntityColor.LookUpAci(CByte(rgb(0)), CByte(rgb(1)), CByte(rgb(2)))
                    End If
                    If aci <> LastAci Then Out.Append("\C" & If(aci < 0, 256, aci) & ";") : LastAci = aci
                    Select Case ch
                        Case "\"c, "{"c, "}"c : Out.Append("\"c).Append(ch)
                        Case ControlChars.Tab : Out.Append("^I")
                        Case Else : Out.Append(ch)
                    End Select
            End Select
        End Sub
    End Class

End Namespace
