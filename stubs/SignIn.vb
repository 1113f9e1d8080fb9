' Sign-in stand-in: not a real sign-in. Its button takes no password and signs the caller in as a user of the sample
' data (or the UserCode, StoreCounter and HoCode given in the query), then opens the Quotation Enquiry page.
' Web.config serves it at ~/SignIn.aspx, inside the page's application so that the session reaches the page.
Public Class SignInStandIn
    Implements IHttpHandler, SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        If context.Request.HttpMethod <> "POST" Then
            context.Response.ContentType = "text/html"
            context.Response.Write("<!DOCTYPE html><html><head><title>Sign in</title></head><body><form method=""post"">" &
                "<input type=""submit"" name=""signin"" value=""Sign in (stand-in)"" /></form></body></html>")
            Return
        End If
        context.Session("UserCode") = If(context.Request("UserCode"), "US01")
        context.Session("StoreCounter") = If(context.Request("StoreCounter"), "ST01")
        context.Session("HoCode") = If(context.Request("HoCode"), "HO01")
        context.Response.Redirect("~/PharmacyStore/QuotationEnquiry.aspx", False)
    End Sub
End Class
