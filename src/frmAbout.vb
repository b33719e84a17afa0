''' <summary>
''' The About box. mnuAboutMP_Click shows it and fills lblTitle and lblLicensee; OK closes it.
''' </summary>
Partial Class frmAbout

    Private Sub butOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butOK.Click
        Close()
    End Sub

End Class
