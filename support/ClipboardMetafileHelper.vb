' The picture on the clipboard, read through the managed clipboard (no Windows DLLs), which is
' what Mono allows.
Public Class ClipboardMetafileHelper

    ''' <summary>
    ''' The enhanced metafile on the clipboard, or its bitmap when only that is there; Nothing when
    ''' it holds no picture. hWnd, the window that would open the clipboard, is not needed here.
    ''' </summary>
    Public Shared Function GetEnhMetafileFromClipboard(ByVal hWnd As IntPtr) As Image
        Dim ClpObj As IDataObject = Clipboard.GetDataObject
        If ClpObj Is Nothing Then Return Nothing
        If ClpObj.GetDataPresent(DataFormats.EnhancedMetafile) Then
            Dim ClpPic As Image = TryCast(ClpObj.GetData(DataFormats.EnhancedMetafile), Image)
            If ClpPic IsNot Nothing Then Return ClpPic
        End If
        Return If(Clipboard.ContainsImage, Clipboard.GetImage, Nothing)
    End Function

End Class
