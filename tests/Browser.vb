' What a browser does with the page, for the tests: keeps the session cookie, follows redirects, reads the
' form's fields as a browser would post them and posts them back with the control that was clicked.
Public Class Browser
    Public Shared ReadOnly Site As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/")
    Private ReadOnly client As HttpClient
    Private url As Uri
    Public Html As String
    Public Visited As New List(Of String)
    Public Fields As New Dictionary(Of String, String)
    Private ReadOnly inputs As New Dictionary(Of String, String) ' name -> type, of every enabled input

    Public Sub New(Optional ByVal signIn As Boolean = True)
        client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer, .AllowAutoRedirect = False})
        If signIn Then
            Open("SignIn.aspx")
            Click("signin")
        End If
    End Sub

    Public Sub Open(ByVal path As String)
        Send(New HttpRequestMessage(HttpMethod.Get, New Uri(New Uri(Site), path)))
    End Sub

    Private Sub Send(ByVal request As HttpRequestMessage)
        Dim response = client.SendAsync(request).Result
        url = request.RequestUri
        Visited.Add(url.AbsolutePath)
        If response.StatusCode = HttpStatusCode.Found Then
            Open(New Uri(url, response.Headers.Location).AbsoluteUri)
            Return
        End If
        Html = response.Content.ReadAsStringAsync().Result
        Assert.True(response.IsSuccessStatusCode, Html)
        ReadForm()
    End Sub

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        Dim m = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    Private Sub ReadForm()
        Fields.Clear()
        inputs.Clear()
        For Each m As Match In Regex.Matches(Html, "<input\b[^>]*>|<(textarea|select)\b[^>]*>.*?</\1>", RegexOptions.Singleline)
            Dim tag = m.Value.Substring(0, m.Value.IndexOf(">") + 1), name = Attr(tag, "name")
            Dim body = m.Value.Substring(tag.Length)
            If name Is Nothing OrElse Attr(tag, "disabled") IsNot Nothing Then Continue For
            Dim type = If(m.Groups(1).Success, m.Groups(1).Value, If(Attr(tag, "type"), "text"))
            inputs(name) = type
            Select Case type
                Case "submit", "image", "button"
                Case "checkbox", "radio"
                    If Attr(tag, "checked") IsNot Nothing Then Fields(name) = If(Attr(tag, "value"), "on")
                Case "textarea"
                    Fields(name) = WebUtility.HtmlDecode(Regex.Replace(body.Substring(0, body.Length - 11), "^\r?\n", ""))
                Case "select"
                    Dim opt = Regex.Match(body, "<option[^>]*selected[^>]*>")
                    If Not opt.Success Then opt = Regex.Match(body, "<option[^>]*>")
                    Fields(name) = If(opt.Success, Attr(opt.Value, "value"), "")
                Case Else
                    Fields(name) = If(Attr(tag, "value"), "")
            End Select
        Next
    End Sub

    ' The names of the enabled inputs whose id within the page ends with id, in page order.
    Public Function Names(ByVal id As String) As List(Of String)
        Return inputs.Keys.Where(Function(n) n = id OrElse n.EndsWith("$" & id)).ToList()
    End Function

    ' Types into the last input of that id (the entry row, where a repeater has several).
    Public Sub Type(ByVal id As String, ByVal value As String)
        Fields(Names(id).Last()) = value
    End Sub

    Public Function Value(ByVal id As String) As String
        Return Fields(Names(id).Last())
    End Function

    ' Ticks the supplier's box in the supplier list.
    Public Sub Tick(ByVal suCode As String)
        Dim code = Names("hdnSupCode").First(Function(n) Fields(n) = suCode)
        Fields(code.Replace("$hdnSupCode", "$chkRoWSelect")) = "on"
    End Sub

    ' Clicks the index-th control of that id (a button, image button or server-side input button); partialPostback posts it
    ' as the UpdatePanel's partial postback, whose answer (Html) is then the panel's update, not a page.
    Public Sub Click(ByVal id As String, Optional ByVal index As Integer = -1, Optional ByVal partialPostback As Boolean = False)
        Dim ids = Names(id)
        Dim name = If(index < 0, ids.Last(), ids(index))
        Dim form As New Dictionary(Of String, String)(Fields)
        Select Case inputs(name)
            Case "image"
                form(name & ".x") = "5"
                form(name & ".y") = "5"
            Case "button"
                form("__EVENTTARGET") = name
            Case Else
                form(name) = Regex.Match(Html, "name=""" & Regex.Escape(name) & """[^>]*value=""([^""]*)""").Groups(1).Value
        End Select
        Dim request As New HttpRequestMessage(HttpMethod.Post, url)
        If partialPostback Then
            form("ScriptManager1") = "UpdatePanel1|" & name
            form("__ASYNCPOST") = "true"
            request.Headers.Add("X-MicrosoftAjax", "Delta=true")
        End If
        ' FormUrlEncodedContent refuses values over 65519 characters, which a long list's view state passes
        request.Content = New StringContent(String.Join("&", form.Select(Function(f) WebUtility.UrlEncode(f.Key) & "=" & WebUtility.UrlEncode(f.Value))),
                                           Text.Encoding.UTF8, "application/x-www-form-urlencoded")
        Send(request)
    End Sub

    ' The text of each row of that class: the item lines (ItemClass) or the search list's rows (TableData).
    Public Function Cells(ByVal rowClass As String) As List(Of String)
        Return Regex.Matches(Html, "<tr[^>]*class=""" & rowClass & """[^>]*>(.*?)</tr>", RegexOptions.Singleline).Cast(Of Match) _
            .Select(Function(m) Regex.Replace(Regex.Replace(m.Groups(1).Value, "<[^>]*>", " "), "\s+", " ").Trim()).ToList()
    End Function

    Public Function Shows(ByVal kind As String, ByVal message As String) As Boolean
        Return Html.Contains("ShowError('" & kind & "','" & message)
    End Function
End Class
