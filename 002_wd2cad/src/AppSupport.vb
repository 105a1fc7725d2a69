' Shared helpers for the CAD add-in: finding style files by extension in the drawing folder, the
' application's Data folder and the support path; resolving names relative to the active drawing;
' reading and writing a settings file with built-in defaults; and checking the host version.
' Settings are stored as alternating key and value lines, with a Version pair written first.
' SettingsRead lays whatever the file holds over its defaults.
Imports IntelliCAD.ApplicationServices.Core
Imports System.IO

Partial Public Module AppSupport
    Public Const AppKey As String = "WD2CAD"
    Public Const AppIni As String = "WD"
    Public Const AppSet As String = "AppGenSet"
    Public Const AppNam As String = "ALVOVEX_WD2CAD"

    Public AppPntDec As Integer = 8

    Public Structure LinkDataType
        Dim FilLnk As String
        Dim FilAct As String
        Dim LnkNam As String
        Dim OrgDat As String
        Dim StyNam As String
        Dim SclFac As String
    End Structure

#Region "Style Functions"
    Public Function ActualFileName(ByVal ChkNam As String) As String
        Dim rtnVal As String = ChkNam
        ' DWGTITLED is 1 only once the drawing has a file name. An unsaved drawing returns ChkNam
        ' unchanged, since there is no folder to resolve it against.
        If Application.GetSystemVariable("DWGTITLED") = 1 Then
            If IsRelativeName(ChkNam) Then
                Dim ActNam As String = ActEdt.FullName
                rtnVal = GetRelativeRev(ActNam, ChkNam)
            End If
        End If
        Return rtnVal

    End Function


    Public Function FindStylesAll(FilExt As String) As List(Of String)
        Dim StyFilLst As New List(Of String)
        Dim WrkDir As String

        ' Folders are searched in a fixed order and results are appended without removing
        ' duplicates. A caller that takes the first match therefore favours the drawing folder,
        ' then Data, then the support paths.
        WrkDir = Application.GetSystemVariable("DWGPREFIX")
        Dim FilLst() As String = Directory.GetFiles(WrkDir, "*." & FilExt, IO.SearchOption.TopDirectoryOnly)
        StyFilLst.AddRange(FilLst)

        WrkDir = My.Application.Info.DirectoryPath & "\Data"
        FilLst = Directory.GetFiles(WrkDir, "*." & FilExt, IO.SearchOption.TopDirectoryOnly)
        StyFilLst.AddRange(FilLst)

        ' Empty or missing support path entries are skipped by the Exists check.
        Dim SupLst() As String = Split(ActEdt.SupportPath, ";")
        For Each WrkDir In SupLst
            If Directory.Exists(WrkDir) Then
                FilLst = Directory.GetFiles(WrkDir, "*." & FilExt, IO.SearchOption.TopDirectoryOnly)
                StyFilLst.AddRange(FilLst)
            End If
        Next
        Return StyFilLst

    End Function

    Public Function FindStyleByName(BasNam As String, FilExt As String) As String
        Dim rtnVal As String = ""
        Dim StyLst As List(Of String) = FindStylesAll(FilExt)
        For Each FilNam As String In StyLst
            ' The comparison ignores case, and the first hit in FindStylesAll order wins. An empty
            ' string means no file matched.
            If Path.GetFileNameWithoutExtension(FilNam).ToUpper = BasNam.ToUpper Then
                rtnVal = FilNam
                Exit For
            End If
        Next
        Return rtnVal

    End Function
#End Region

#Region "Settings Functions"
    Public Function HasValidKey(PrcDic As Dictionary(Of String, String), KeyNam As String) As Boolean
        Dim rtnVal As Boolean = False
        If PrcDic.ContainsKey(KeyNam) Then
            If StySet(KeyNam).IsValid Then rtnVal = True
        End If
        Return rtnVal
    End Function

    Public Function SettingsRead(FilNam As String) As Dictionary(Of String, String)
        ' Defaults are added first, so every listed key has a value even if the file lacks it or
        ' cannot be read. Keys compare without regard to case.
        Dim DatDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        DatDic.Add("OvrSiz", "8.00")
        DatDic.Add("PagWid", "500.00")
        DatDic.Add("LinSpc", "6.00")
        DatDic.Add("TabScl", "1.75")
        DatDic.Add("ImgInd", "20.00")
        DatDic.Add("ImgScl", "55.00")
        DatDic.Add("ColScl", "1.10")
        DatDic.Add("WrdFnt", "10.0")
        DatDic.Add("InsLay", "")
        DatDic.Add("OvrFnt", "")
        DatDic.Add("WrpCol", "False")
        DatDic.Add("WrpHgt", "325.00")
        DatDic.Add("WrpGap", "30.00")
        Try
            Using rdr As New StreamReader(FilNam)
                Do
                    ' Each key line is followed by its value line, so with an odd line count the
                    ' last key gets Nothing. An empty file makes ContainsKey fail on a Nothing
                    ' key; that error is caught, so the defaults are returned.
                    Dim kyp As String = rdr.ReadLine
                    Dim kyv As String = rdr.ReadLine
                    If DatDic.ContainsKey(kyp) Then
                        DatDic(kyp) = kyv
                    Else
                        DatDic.Add(kyp, kyv)
                    End If
                Loop Until rdr.EndOfStream
                rdr.Close()
            End Using
        Catch ex As Exception
            EchoString(ActEdt, "DS> Error Reading File: " & ex.Message, True)
        End Try
        Return DatDic
    End Function

    Public Function SettingsWrite(FilNam As String, DatDic As Dictionary(Of String, String))
        Dim SvdGud As Boolean = False
        Try
            ' The file is overwritten. SvdGud becomes True only after every pair is written and
            ' the writer closes without error.
            Using wrtr As New StreamWriter(FilNam)
                wrtr.WriteLine("Version")
                wrtr.WriteLine("2.1")
                For Each cKvp As KeyValuePair(Of String, String) In DatDic
                    wrtr.WriteLine(cKvp.Key)
                    wrtr.WriteLine(cKvp.Value)
                Next
                wrtr.Close()
                SvdGud = True
            End Using
        Catch ex As Exception
            EchoString(ActEdt, "Error Writing File: " & ex.Message, True)
        End Try
        Return SvdGud
    End Function
#End Region
    Public Function VersionSupported() As Boolean
        Dim CurVer As Single = VersionNum()
        Dim MaxVer As Single = VersionMax()
        ' Any version above VersionMax (10.99; 24.99 in part 003) shows a message and returns False.
        If CurVer <= MaxVer Then
            Return True
        Else
            MsgBox("Unsupported CAD Version", vbCritical, My.Application.Info.ProductName)
            Return False
        End If
    End Function
End Module
