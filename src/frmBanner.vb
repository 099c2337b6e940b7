' Hosts a banner in an embedded browser, hands pop-up links to the default browser, and lets
' registered users switch banners off with a checkbox read on closing.
Imports SHDocVw
Public Class frmBanner
    Private WithEvents wBrowser As SHDocVw.WebBrowser
    Private Sub frmBanner_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If user_Class.Global_RegVersion Then
            ' A ticked box stores False, so banners stay allowed unless the user opts out.
            App.AllowBanners = If(CheckBox1.Checked = True, False, True)
        End If
    End Sub

    Private Sub frmBanner_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' NewWindow3 is raised only by the underlying ActiveX browser; if this fails, pop-ups
            ' are not intercepted.
            wBrowser = WebBrowser1.ActiveXInstance
        Catch ex As Exception

        End Try
    End Sub

    Private Sub wBrowser_NewWindow3(ByRef ppDisp As Object, ByRef Cancel As Boolean, dwFlags As UInteger, bstrUrlContext As String, bstrUrl As String) Handles wBrowser.NewWindow3
        Try

            ' Get the "href" attribute for the current element 
            Dim szHref As String = WebBrowser1.Document?.ActiveElement?.GetAttribute("href")
            ' open only web addresses in the default browser
            Dim target As Uri = Nothing
            ' Only absolute http or https addresses are launched; other schemes are dropped.
            If Uri.TryCreate(bstrUrl, UriKind.Absolute, target) AndAlso (target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps) Then
                Process.Start(bstrUrl)
            End If
            Cancel = True        ' cancel the real new-window process  
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click
        If Not user_Class.Global_RegVersion Then
            MsgBox("Only available in registered version", MsgBoxStyle.Information)
            ' Undoes the tick so unregistered users cannot opt out of banners.
            CheckBox1.Checked = False
        End If
    End Sub
End Class
