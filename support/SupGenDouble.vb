' Numbers: comparison within a tolerance, angles, and lists of values.
Public Module SupGenDouble

    Public Function FuzzEqual(ByVal A As Double, ByVal B As Double, ByVal Tol As Double) As Boolean
        Return Math.Abs(A - B) <= Tol
    End Function

    Public Function ToDegrees(ByVal Rad As Double) As Double
        Return Rad * 180.0 / Math.PI
    End Function

    ''' <summary>Appends Cnt copies of Val to Lst.</summary>
    Public Sub AddValues(ByVal Lst As List(Of Double), ByVal Cnt As Integer, ByVal Val As Double)
        Lst.AddRange(Enumerable.Repeat(Val, Cnt))
    End Sub

End Module
