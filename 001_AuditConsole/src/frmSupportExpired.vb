Public Class frmSupportExpired

    ''' <summary>
    ''' The address searched for in the message to place the link, and the target the browser window
    ''' navigates to.
    ''' </summary>
    Private galnoFenWS As String = "www.galnofen.com"

    Private Sub frmSupportExpired_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Highlight the galnoFenWS link
        Dim galnoFenLink As Integer = 0
        ' Lower-casing makes the search case-insensitive, and the found position is then applied
        ' to the original text.
        galnoFenLink = llblSupportMessage.Text.ToLower().IndexOf(galnoFenWS, galnoFenLink)
        ' This replaces the designer's empty link area so that only the address is clickable.
        llblSupportMessage.Links.Clear()
        llblSupportMessage.Links.Add(galnoFenLink, galnoFenWS.Length)
    End Sub

    Private Sub llblSupportMessage_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblSupportMessage.LinkClicked
        e.Link.Visited = True
        ' Navigation starts before the modal window opens, and the window is disposed once it
        ' closes.
        Dim wb As New frmWebBrowser
        wb.AxWebBrowser1.Navigate(galnoFenWS)
        wb.WinSize = New Size(800, 700)
        wb.ShowDialog()
        wb.Dispose()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
