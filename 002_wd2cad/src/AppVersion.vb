Imports IntelliCAD.ApplicationServices.Core

Partial Public Module AppSupport
    Public Function VersionNum(Optional CurEdt As Object = Nothing) As Single
        Dim rtnVal As Single = 0.0
        rtnVal = Val(Application.GetSystemVariable("ICADVER"))     '18.1.6.0
        Return CSng(rtnVal.ToString("0.0"))
    End Function
    Public Function VersionMax() As Single
        Return 10.99
    End Function
    Public Function VersionSupported() As Boolean
        Dim CurVer As Single = VersionNum()
        Dim MaxVer As Single = VersionMax()
        ' Any version above 10.99 shows a message and returns False.
        If CurVer <= MaxVer Then
            Return True
        Else
            MsgBox("Unsupported CAD Version", vbCritical, My.Application.Info.ProductName)
            Return False
        End If
    End Function
End Module
