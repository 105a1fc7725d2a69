' Stand-in for Word and Excel (a plain replacement, not the products): the CAD host stand-in calls
' Start when it starts and hands every typed line to RunLine first.
Namespace OfficeStandIn
    Public Module OfficeHost
        ''' <summary>Called once by the CAD host at start; hostCaption gives its main window's caption.</summary>
        Public Sub Start(hostCaption As Func(Of String))
        End Sub

        ''' <summary>Runs a host word for Word or Excel (WORD ..., EXCEL ...); False when the line is not one.</summary>
        Public Function RunLine(line As String) As Boolean
            Return False
        End Function
    End Module
End Namespace
