Imports System.Web
Imports System.Web.SessionState

''' <summary>
''' Stand-in for the product's sign-in, which is another part of the product and is not rebuilt
''' here. Web.config serves it at ~/Login.aspx. It checks no user or password: it puts HoCode,
''' UserCode, OpCounter and OPDCode from its query into the session and goes back to ReturnUrl.
''' Without HoCode it shows a form that asks for the four values.
''' </summary>
Public Class LoginStandIn
    Implements IHttpHandler, IRequiresSessionState

    Private Shared ReadOnly Keys() As String = {"HoCode", "UserCode", "OpCounter", "OPDCode"}

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim query = context.Request.QueryString
        Dim returnUrl As String = If(query("ReturnUrl"), "~/OP/AppointmentList.aspx")
        If String.IsNullOrEmpty(query("HoCode")) Then
            context.Response.Write("<!DOCTYPE html><html><head><title>Sign in (stand-in)</title></head><body><h3>Sign in (stand-in)</h3><form method=""get"">")
            For Each key In Keys
                context.Response.Write("<p><label>" & key & " <input name=""" & key & """ /></label></p>")
            Next
            context.Response.Write("<input type=""hidden"" name=""ReturnUrl"" value=""" & HttpUtility.HtmlAttributeEncode(returnUrl) & """ /><input type=""submit"" value=""Sign in"" /></form></body></html>")
            Return
        End If
        For Each key In Keys
            context.Session(key) = query(key)
        Next
        context.Response.Redirect(returnUrl)
    End Sub
End Class
