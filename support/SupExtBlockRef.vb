' Block references: their attributes.
#If ACAD Then
Imports Autodesk.AutoCAD.DatabaseServices
#Else
Imports Teigha.DatabaseServices
#End If
Imports System.Runtime.CompilerServices

Public Module SupExtBlockRef

    ''' <summary>Each attribute's tag with its text, read in the caller's transaction.</summary>
    <Extension>
    Public Function GetAttributes(ByVal BlkRef As BlockReference) As Dictionary(Of String, String)
        Dim AttDic As New Dictionary(Of String, String)
        For Each AttOid As ObjectId In BlkRef.AttributeCollection
            Dim AttRef As AttributeReference = AttOid.GetObject(OpenMode.ForRead)
            AttDic(AttRef.Tag) = AttRef.TextString
        Next
        Return AttDic
    End Function

End Module
