' Fills the About dialog from the running assembly's metadata when the form loads, and closes it
' on the accept button. The dark theme is applied first when the active editor asks for it.
Imports System.IO

Public NotInheritable Class AppAbout
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If ActEdt.DarkTheme Then SetDark(Me)
        Dim Title As String
        ' The window title uses the product name when the title attribute passes IsValid,
        ' otherwise the assembly name without its extension.
        If My.Application.Info.Title.IsValid Then
            Title = My.Application.Info.ProductName
        Else
            Title = IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", Title)
        Me.PrdNam.Text = My.Application.Info.ProductName
        Me.AsmNam.Text = My.Application.Info.AssemblyName.ToUpper & ".dll"
        Me.PrdVer.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.CpyNot.Text = My.Application.Info.Copyright
        Me.ComNam.Text = My.Application.Info.CompanyName
        ' The date comes from a file in the application folder named by the uppercased text in
        ' AsmNam plus ".dll", so AsmNam must be filled before this line.
        Me.FilDat.Text = IO.File.GetLastWriteTime(My.Application.Info.DirectoryPath & "\" & Me.AsmNam.Text)

    End Sub

    Private Sub ModLic_Click(sender As Object, e As EventArgs)

    End Sub
End Class
