' Strings: tests, tolerant conversions, and the cutting of codes out of MText and RTF text.
Imports System.Globalization
Imports System.Runtime.CompilerServices

Public Module SupExtStrings

    ''' <summary>True when Str holds more than blanks.</summary>
    <Extension>
    Public Function IsValid(ByVal Str As String) As Boolean
        Return Not String.IsNullOrWhiteSpace(Str)
    End Function

    <Extension>
    Public Function IsInvalid(ByVal Str As String) As Boolean
        Return Not IsValid(Str)
    End Function

    ''' <summary>The number Str holds, written in the user's culture or the invariant one; 0 if none.</summary>
    <Extension>
    Public Function ToDouble(ByVal Str As String) As Double
        Dim RetVal As Double
        If Double.TryParse(Str, NumberStyles.Float, CultureInfo.CurrentCulture, RetVal) Then Return RetVal
        If Double.TryParse(Str, NumberStyles.Float, CultureInfo.InvariantCulture, RetVal) Then Return RetVal
        Return 0.0
    End Function

    <Extension>
    Public Function ToSingle(ByVal Str As String) As Single
        Return CSng(ToDouble(Str))
    End Function

    ''' <summary>True for "True" in any case; anything else is False.</summary>
    <Extension>
    Public Function ToBoolean(ByVal Str As String) As Boolean
        Dim RetVal As Boolean
        Return Boolean.TryParse(Str, RetVal) AndAlso RetVal
    End Function

    ''' <summary>
    ''' Str without each run from BegTok to the next EndTok, both included ("\H2.5;" for "\H" and
    ''' ";"); with EndTok "" only BegTok goes. A BegTok with no EndTok after it stays. Flag True
    ''' ignores case.
    ''' </summary>
    <Extension>
    Public Function Remove(ByVal Str As String, ByVal BegTok As String, ByVal EndTok As String, ByVal Flag As Boolean) As String
        Dim CmpTyp As StringComparison = If(Flag, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
        Dim BegPos As Integer = Str.IndexOf(BegTok, CmpTyp)
        Do While BegPos >= 0
            Dim EndPos As Integer = BegPos + BegTok.Length
            If EndTok <> "" Then
                EndPos = Str.IndexOf(EndTok, EndPos, CmpTyp)
                If EndPos < 0 Then Exit Do
                EndPos += EndTok.Length
            End If
            Str = Str.Remove(BegPos, EndPos - BegPos)
            BegPos = Str.IndexOf(BegTok, BegPos, CmpTyp)
        Loop
        Return Str
    End Function

    ''' <summary>The last ChrCnt characters of Str, or Dflt when Str is shorter or ChrCnt below 0.</summary>
    <Extension>
    Public Function Right(ByVal Str As String, ByVal ChrCnt As Integer, ByVal Dflt As String) As String
        If Str Is Nothing OrElse ChrCnt < 0 OrElse ChrCnt > Str.Length Then Return Dflt
        Return Str.Substring(Str.Length - ChrCnt)
    End Function

    ''' <summary>
    ''' How often Wrd stands in Str as a word of its own: "\cell" counts in "a\cell b\cell" twice,
    ''' and not in "\cellx1440", where a letter or digit follows it.
    ''' </summary>
    <Extension>
    Public Function WordOccurs(ByVal Str As String, ByVal Wrd As String) As Integer
        Dim WrdCnt As Integer = 0
        Dim WrdPos As Integer = Str.IndexOf(Wrd, StringComparison.Ordinal)
        Do While WrdPos >= 0
            Dim NxtPos As Integer = WrdPos + Wrd.Length
            If NxtPos >= Str.Length OrElse Not Char.IsLetterOrDigit(Str(NxtPos)) Then WrdCnt += 1
            WrdPos = Str.IndexOf(Wrd, NxtPos, StringComparison.Ordinal)
        Loop
        Return WrdCnt
    End Function

End Module
