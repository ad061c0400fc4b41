Namespace Cylaza.Mediware.CAS.Domain
    ' Functions shared by the casualty screens: the session check and the error log.
    Public Class GenFunction

        ' A request whose session holds no outlet code is sent to the sign-in page.
        Public Sub CheckSession()
            Dim objContext As System.Web.HttpContext = System.Web.HttpContext.Current
            If objContext.Session("CAPHOuCode") Is Nothing Then
                objContext.Response.Redirect("~/SignIn.aspx")
            End If
        End Sub

        Public Sub AddToLogFile(ByVal strMessage As String, ByVal ex As Exception, ByVal strUser As String, ByVal strPage As String)
            System.IO.File.AppendAllText(System.Web.HttpContext.Current.Server.MapPath("~/App_Data/ErrorLog.txt"), _
                DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & strMessage & " " & strUser & " " & strPage & vbCrLf & ex.ToString() & vbCrLf)
        End Sub
    End Class
End Namespace
