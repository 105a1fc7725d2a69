Public NotInheritable Class AppAbout


    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Me.Close()
    End Sub

   
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt()) Then
            SetDark(Me)
        End If

        Dim Title As String

        If IsValid(My.Application.Info.Title) Then
            Title = My.Application.Info.ProductName
        Else 'If not, use the name of the executable file
            Title = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", Title)
        'Initialize all of the text displayed on the About Box.
        PrdNam.Text = My.Application.Info.ProductName
        ' The uppercased assembly name plus ".dll" is shown here and reused below as the file name
        ' whose date is read.
        AsmNam.Text = My.Application.Info.AssemblyName.ToUpper & ".dll"
        PrdVer.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        CpyNot.Text = My.Application.Info.Copyright
        ComNam.Text = My.Application.Info.CompanyName
        ' The last write time of that file in the application directory becomes the displayed
        ' date.
        FilDat.Text = System.IO.File.GetLastWriteTime(My.Application.Info.DirectoryPath & "\" & AsmNam.Text)

    End Sub



    Private Sub ModLic_Click(sender As Object, e As EventArgs)

    End Sub

End Class
