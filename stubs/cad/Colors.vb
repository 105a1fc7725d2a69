' Stand-in for the CAD host's colour types (a plain replacement, not the host's library).
#If ACAD Then
Namespace Autodesk.AutoCAD.Colors
#Else
Namespace Teigha.Colors
#End If

    Public Enum ColorMethod
        ByBlock = 193
        ByLayer = 192
        ByColor = 194
        ByAci = 195
        None = 200
    End Enum

    Public Class Color
        Public ReadOnly Property ColorMethod As ColorMethod
        Public ReadOnly Property ColorIndex As Short
        Private Sub New(m As ColorMethod, aci As Short)
            ColorMethod = m : ColorIndex = aci
        End Sub
        Public Shared Function FromColorIndex(colorMethod As ColorMethod, colorIndex As Short) As Color
            If colorIndex = 0 Then Return New Color(ColorMethod.ByBlock, 0)
            If colorIndex = 256 Then Return New Color(ColorMethod.ByLayer, 256)
            Return New Color(colorMethod, colorIndex)
        End Function
        Public Overrides Function ToString() As String
            Select Case ColorIndex
                Case 0 : Return "BYBLOCK"
                Case 256 : Return "BYLAYER"
                Case Else : Return ColorIndex.ToString()
            End Select
        End Function
    End Class

    Public Structure Transparency
        Public ReadOnly Property Alpha As Byte
        Public ReadOnly Property IsByAlpha As Boolean
        Public Sub New(alpha As Byte)
            Me.Alpha = alpha : IsByAlpha = True
        End Sub
    End Structure

    Public NotInheritable Class EntityColor
        ''' <summary>The standard colours 1 to 9 and the 240-entry hue wheel 10 to 249 and greys 250 to 255.</summary>
        Friend Shared Function AciRgb(aci As Integer) As Integer()
            Select Case aci
                Case 1 : Return {255, 0, 0}
                Case 2 : Return {255, 255, 0}
                Case 3 : Return {0, 255, 0}
                Case 4 : Return {0, 255, 255}
                Case 5 : Return {0, 0, 255}
                Case 6 : Return {255, 0, 255}
                Case 7 : Return {255, 255, 255}
                Case 8 : Return {128, 128, 128}
                Case 9 : Return {192, 192, 192}
            End Select
            If aci >= 250 Then
                Dim g As Integer = CInt(51 + (aci - 250) * 40.8)
                Return {g, g, g}
            End If
            ' Hues every 15 degrees; the second digit picks brightness and saturation.
            Dim hue As Double = ((aci - 10) \ 10) * 15.0
            Dim sub10 As Integer = (aci - 10) Mod 10
            Dim value As Double = {1.0, 1.0, 0.8, 0.8, 0.6, 0.6, 0.5, 0.5, 0.3, 0.3}(sub10)
            Dim sat As Double = If(sub10 Mod 2 = 0, 1.0, 0.5)
            Dim c As Double = value * sat, x As Double = c * (1 - Math.Abs((hue / 60) Mod 2 - 1)), m As Double = value - c
            Dim r, g2, b As Double
            Select Case CInt(Math.Floor(hue / 60)) Mod 6
                Case 0 : r = c : g2 = x : b = 0
                Case 1 : r = x : g2 = c : b = 0
                Case 2 : r = 0 : g2 = c : b = x
                Case 3 : r = 0 : g2 = x : b = c
                Case 4 : r = x : g2 = 0 : b = c
                Case Else : r = c : g2 = 0 : b = x
            End Select
            Return {CInt((r + m) * 255), CInt((g2 + m) * 255), CInt((b + m) * 255)}
        End Function
        ''' <summary>The ACI colour nearest to an RGB colour; 7 draws white or black, so it is nearest to both.</summary>
        Public Shared Function LookUpAci(red As Byte, green As Byte, blue As Byte) As Short
            Dim best As Short = 7, bestDist As Double = Double.MaxValue
            For aci As Short = 1 To 255
                Dim c = AciRgb(aci)
                Dim d As Double = (c(0) - red) ^ 2 + (c(1) - green) ^ 2 + (c(2) - blue) ^ 2
                If aci = 7 Then d = Math.Min(d, CDbl(red) ^ 2 + CDbl(green) ^ 2 + CDbl(blue) ^ 2)
                If d < bestDist Then best = aci : bestDist = d
            Next
            Return best
        End Function
    End Class

End Namespace
