Public NotInheritable Class SplashScreen1

    Private Sub SplashScreen1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ApplicationTitle.Text = COMPANY_NAME & vbCrLf & PRODUCT_NAME
        Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
        Copyright.Text = modMain.COPYRIGHT & " © " & COPYRIGHT_YEAR & " " & COMPANY_NAME
    End Sub

End Class
