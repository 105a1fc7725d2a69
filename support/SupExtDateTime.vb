' Dates: the stamp that names link blocks, and differences told in words.
Public Module SupExtDateTime

    ''' <summary>The stamp yyyyMMddHHmmss of UseDat, or of now for Nothing.</summary>
    Public Function DateTimeKey(Optional ByVal UseDat As Date? = Nothing) As String
        Return If(UseDat, Now).ToString("yyyyMMddHHmmss", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The time from FrmDat to ToDat in words, such as "2 days 3 hours 5 minutes", "-" before it
    ''' when ToDat is the earlier; parts that are zero are left out. Flag: the parts pass False.
    ''' </summary>
    Public Function DateDiffWords(ByVal FrmDat As Date, ByVal ToDat As Date, ByVal Flag As Boolean) As String
        Dim DifSpn As TimeSpan = ToDat - FrmDat
        Dim SpnPrt() As Integer = {Math.Abs(DifSpn.Days), Math.Abs(DifSpn.Hours), Math.Abs(DifSpn.Minutes), Math.Abs(DifSpn.Seconds)}
        Dim PrtNam() As String = {"day", "hour", "minute", "second"}
        Dim WrdLst As New List(Of String)
        For PrtIdx As Integer = 0 To SpnPrt.Length - 1
            If SpnPrt(PrtIdx) > 0 Then WrdLst.Add(SpnPrt(PrtIdx) & " " & PrtNam(PrtIdx) & If(SpnPrt(PrtIdx) = 1, "", "s"))
        Next
        If WrdLst.Count = 0 Then Return "0 seconds"
        Return If(DifSpn.Ticks < 0, "-", "") & String.Join(" ", WrdLst)
    End Function

End Module
