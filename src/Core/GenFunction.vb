Namespace Cylaza.Mediware.CAS.Core
    Public Class GenFunction
        ' A request without a signed-in user goes to the sign-in page.
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session Is Nothing OrElse context.Session("UserCode") Is Nothing Then
                context.Response.Redirect("~/SignIn.aspx")
            End If
        End Sub

        ' Runs the script in the browser after a full load and after a partial postback alike.
        ' With NewKey True every call is registered; with False a script already registered in this response is not sent again.
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal NewKey As Boolean)
            Dim key As String = script
            If NewKey Then key = Guid.NewGuid().ToString()
            ScriptManager.RegisterStartupScript(page, page.GetType(), key, script, True)
        End Sub

        ' Appends the message and the exception to App_Data/ErrorLog.txt.
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal moduleName As String, ByVal userName As String)
            Dim path As String = HttpContext.Current.Server.MapPath("~/App_Data/ErrorLog.txt")
            Dim text As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & moduleName & " " & userName & " " & message & Environment.NewLine
            If ex IsNot Nothing Then text &= ex.ToString() & Environment.NewLine
            IO.File.AppendAllText(path, text)
        End Sub

        ' True, with the date in dtDate, when the text is a date in the given format.
        Public Function ConvertToDate(ByVal text As String, ByRef dtDate As Date, ByVal format As String) As Boolean
            Return Date.TryParseExact(text, format, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtDate)
        End Function
    End Class
End Namespace
