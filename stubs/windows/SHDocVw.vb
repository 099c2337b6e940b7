' Stand-in for the SHDocVw.WebBrowser ActiveX interface that frmBanner listens to for new-window
' requests. There is no COM or Internet Explorer here, so nothing ever raises NewWindow3; the type
' only lets frmBanner declare and handle it.
Namespace Global.SHDocVw
    Public Class WebBrowser
        Public Event NewWindow3(ByRef ppDisp As Object, ByRef Cancel As Boolean, ByVal dwFlags As UInteger, ByVal bstrUrlContext As String, ByVal bstrUrl As String)
    End Class
End Namespace
