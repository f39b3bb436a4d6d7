''' <summary>
''' Fills the About box's title label and its 版本-prefixed version label from the application's
''' assembly info when the form loads.
''' </summary>
Public Class fAbout

    Private Sub fAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblTitle.Text = My.Application.Info.Title
        lblVersion.Text = "版本 " & My.Application.Info.Version.ToString
    End Sub
End Class
