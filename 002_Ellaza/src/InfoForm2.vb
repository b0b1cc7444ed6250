''' <summary>
''' On load, shows the latest available version string next to this application's four-part version
''' (major.minor.build.revision). Clicking the link marks it visited and opens the download page
''' through Process.Start, which uses the system's default handler, and the button closes the form.
''' </summary>
Public Class InfoForm2

    Private Sub InfoForm2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LatestVersionLabel.Text = LatestVersionString
        ThisVersionLabel.Text = My.Application.Info.Version.Major.ToString + "." + My.Application.Info.Version.Minor.ToString + "." + My.Application.Info.Version.Build.ToString + "." + My.Application.Info.Version.Revision.ToString
    End Sub

    Private Sub NewVersionURL_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles NewVersionURL.LinkClicked
        NewVersionURL.LinkVisited = True
        System.Diagnostics.Process.Start(" http://www.download-site.example/hrvc_download.php?passkey=YOUR_PASSKEY")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
