''' <summary>
''' Shows the HTML report that Form1 wrote to Path.
''' </summary>
Public Class fr_browser

    Private Sub fr_browser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WebBrowser1.Navigate(Path)
    End Sub

End Class
