' Lineweights as the layer report shows them.
Public Module SupGenWeights

    ''' <summary>
    ''' A lineweight in hundredths of a millimetre as text: "ByLayer", "ByBlock", "Default" for -1,
    ''' -2, -3, else millimetres with DecPlc decimals (below 0: two), " mm" after it with AddUnt.
    ''' </summary>
    Public Function WeightToString(ByVal Weight As Integer, ByVal DecPlc As Integer, ByVal AddUnt As Boolean) As String
        Select Case Weight
            Case -1 : Return "ByLayer"
            Case -2 : Return "ByBlock"
            Case -3 : Return "Default"
        End Select
        Dim WgtTxt As String = (Weight / 100.0).ToString("F" & If(DecPlc < 0, 2, DecPlc))
        Return WgtTxt & If(AddUnt, " mm", "")
    End Function

End Module
