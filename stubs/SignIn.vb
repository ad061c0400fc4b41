' Stand-in for the hospital system's sign-in page, which this project does not hold: it asks for an
' outlet code, keeps it in the session as the sign-in would and returns to the Issue Marking screen.
Public Class SignIn
    Implements System.Web.IHttpHandler, System.Web.SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As System.Web.HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
        Dim strOuCode As String = context.Request.Form("OuCode")
        If String.IsNullOrEmpty(strOuCode) Then
            context.Response.Write("<form method='post'>Outlet code <input name='OuCode'> <input type='submit' value='Sign in'></form>")
        Else
            context.Session("CAPHOuCode") = strOuCode
            context.Response.Redirect("~/CAIssueMarking.aspx")
        End If
    End Sub
End Class
