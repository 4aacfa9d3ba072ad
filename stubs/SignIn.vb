' Stand-in for the sign-in of the larger program, which is not part of this page: it checks nothing.
' It keeps the user code and the hospital code that it is given in the session, as that sign-in
' does, and opens the page.
Imports System.Web
Imports System.Web.SessionState

Public Class SignIn
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        If context.Request("UserCode") <> "" And context.Request("HoCode") <> "" Then
            context.Session("UserCode") = context.Request("UserCode")
            context.Session("HoCode") = context.Request("HoCode")
            context.Response.Redirect("leadmanagement.aspx")
        End If
        context.Response.Write("<form method=""post"">User code <input name=""UserCode"" /> Hospital code <input name=""HoCode"" /> <input type=""submit"" value=""Sign in"" /></form>")
    End Sub
End Class
