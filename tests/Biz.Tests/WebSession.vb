Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql

' The tests share one program and one database, so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>A browser for the tests: one session cookie against BIZ_URL, and WebForms postbacks.</summary>
Public Class WebSession
    ''' <summary>
    ''' Read once per run; the environment variable wins over the local default, and the trailing
    ''' slash lets relative page paths append to it instead of replacing its last segment.
    ''' </summary>
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("BIZ_URL"), "http://127.0.0.1:8080/")
    Public Shared ReadOnly DbConnection As String = If(Environment.GetEnvironmentVariable("BIZ_DB"), "Host=127.0.0.1;Port=5432;Database=biz;Username=biz;Password=biz")
    ''' <summary>
    ''' The handler's cookie container carries the session cookie across every request this instance
    ''' makes, so one WebSession acts as one logged-in browser.
    ''' </summary>
    Private ReadOnly Client As HttpClient
    ''' <summary>
    ''' Latest HTML per page path, stored without a leading slash and compared case-insensitively;
    ''' PostBack builds its form from here, so each post carries the view state of the most recent
    ''' response.
    ''' </summary>
    Private ReadOnly Last As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Property Status As HttpStatusCode
    Public Property Url As Uri

    Public Sub New()
        Client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(BaseUrl), .Timeout = TimeSpan.FromMinutes(5)}
    End Sub

    Public Function GetPage(path As String) As String
        ' The leading slash is trimmed so the path resolves against BaseUrl; .Result blocks until
        ' the response arrives.
        Return Keep(path, Client.GetAsync(path.TrimStart("/"c)).Result)
    End Function

    ''' <summary>Posts the page's form as last fetched, with fields overriding it; button is the clicked button's name,
    ''' eventTarget the control a LinkButton or AutoPostBack list posts for.</summary>
    Public Function PostBack(path As String, fields As Dictionary(Of String, String), Optional button As String = Nothing,
                             Optional eventTarget As String = "", Optional eventArgument As String = "") As String
        Dim html As String = Nothing
        ' Fetches the page only when nothing is cached for this path, for example a first PostBack
        ' without a GetPage.
        If Not Last.TryGetValue(path.TrimStart("/"c), html) Then html = GetPage(path)
        Dim form = FormValues(html)
        ' Always overwritten, so an event target left in the cached page's hidden field is not
        ' replayed; an empty target means a plain button submit.
        form("__EVENTTARGET") = eventTarget
        form("__EVENTARGUMENT") = eventArgument
        If button IsNot Nothing Then
            ' FormValues skips buttons, as a browser sends only the clicked one, so the tag is
            ' looked up again in the same HTML.
            Dim tag = Regex.Match(html, "<input\b[^>]*\bname=""" & Regex.Escape(button) & """[^>]*>").Value
            If Attr(tag, "type") = "image" Then
                ' Image buttons post click coordinates instead of a value, and the server detects
                ' the click from the name.x and name.y pair.
                form(button & ".x") = "1" : form(button & ".y") = "1"
            Else
                ' Posts the button's caption, or its name when the tag has no value attribute.
                form(button) = If(Attr(tag, "value"), button)
            End If
        End If
        If fields IsNot Nothing Then
            ' Applied last, so caller fields override anything read from the page.
            For Each f In fields : form(f.Key) = f.Value : Next
        End If
        Return Keep(path, Client.PostAsync(path.TrimStart("/"c), New FormUrlEncodedContent(form)).Result)
    End Function

    Public Function Login(user As String, password As String) As String
        ' Fetched first so the postback uses the login page's fresh view state and any cookie it
        ' sets.
        GetPage("Login.aspx")
        Return PostBack("Login.aspx", New Dictionary(Of String, String) From {{"LoginID", user}, {"Password", password}}, "LoginButton")
    End Function

    ''' <summary>What a browser would post: hidden/text fields, checked boxes, selected options, text areas.</summary>
    Public Shared Function FormValues(html As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim name = Attr(m.Value, "name"), type = If(Attr(m.Value, "type"), "text").ToLower()
            If name Is Nothing OrElse Attr(m.Value, "disabled") IsNot Nothing OrElse {"submit", "button", "image", "reset", "file"}.Contains(type) Then Continue For
            ' Unchecked boxes and radios post nothing; a checked box without a value posts "on".
            If (type = "checkbox" OrElse type = "radio") AndAlso Attr(m.Value, "checked") Is Nothing Then Continue For
            form(name) = If(Attr(m.Value, "value"), If(type = "checkbox", "on", ""))
        Next
        For Each m As Match In Regex.Matches(html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name = Attr(m.Groups(1).Value, "name")
            Dim opts = Regex.Matches(m.Groups(2).Value, "<option\b[^>]*>", RegexOptions.IgnoreCase).Cast(Of Match)().Select(Function(o) o.Value).ToList()
            ' The option marked selected, else the first one; a list with no options posts
            ' nothing.
            Dim pick = If(opts.FirstOrDefault(Function(o) Attr(o, "selected") IsNot Nothing), opts.FirstOrDefault())
            If name IsNot Nothing AndAlso pick IsNot Nothing Then form(name) = If(Attr(pick, "value"), "")
        Next
        For Each m As Match In Regex.Matches(html, "<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name = Attr(m.Groups(1).Value, "name")
            If name IsNot Nothing Then form(name) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        Return form
    End Function

    Private Shared Function Attr(tag As String, name As String) As String
        ' The leading whitespace stops a match inside a longer name such as data-name; the value
        ' may be double-quoted, single-quoted or bare, and a bare attribute such as checked
        ' matches with no value.
        Dim m = Regex.Match(tag, "\s" & name & "(\s*=\s*(""([^""]*)""|'([^']*)'|([^\s>]*)))?", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Nothing
        ' At most one group holds text, and a bare attribute gives "" rather than Nothing, so
        ' callers test presence with IsNot Nothing.
        Return WebUtility.HtmlDecode(m.Groups(3).Value & m.Groups(4).Value & m.Groups(5).Value)
    End Function

    Private Function Keep(path As String, response As HttpResponseMessage) As String
        Status = response.StatusCode
        ' The final request's URI, so after a redirect Url is where the browser landed.
        Url = response.RequestMessage.RequestUri
        Dim html = response.Content.ReadAsStringAsync().Result
        Last(path.TrimStart("/"c)) = html
        ' Also cached under the landed path, so a later PostBack to the redirect target reuses
        ' this page instead of fetching it again.
        Last(Url.PathAndQuery.TrimStart("/"c)) = html
        Return html
    End Function

    ''' <summary>The __doPostBack target of the link (a grid's button column, a LinkButton) showing text.</summary>
    Public Shared Function LinkTarget(html As String, text As String) As String
        ' Matches the HTML-encoded href __doPostBack('target','') of a link whose trimmed text
        ' equals text; returns "" when none matches.
        Return Regex.Match(html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)""[^>]*>\s*" & Regex.Escape(text) & "\s*<").Groups(1).Value
    End Function

    ''' <summary>The __doPostBack target of the first link in the grid row that shows text.</summary>
    Public Shared Function RowLinkTarget(html As String, text As String) As String
        ' The tempered pattern keeps the match within one row, from a <tr to its first </tr>;
        ' Singleline lets rows span lines.
        Dim row = Regex.Match(html, "<tr[^>]*>(?:(?!</tr>).)*" & Regex.Escape(text) & "(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value
        Return Regex.Match(row, "__doPostBack\(&#39;([^&]+)&#39;").Groups(1).Value
    End Function

    ''' <summary>
    ''' The connection is returned open, and the caller must dispose it.
    ''' </summary>
    Public Shared Function Db() As NpgsqlConnection
        Dim c As New NpgsqlConnection(DbConnection)
        c.Open()
        Return c
    End Function

    ''' <summary>The first value of a query; args bind to @p0, @p1, ...</summary>
    Public Shared Function DbScalar(sql As String, ParamArray args() As Object) As Object
        Using c = Db(), cmd As New NpgsqlCommand(sql, c)
            ' Positional names: args(0) binds to @p0, args(1) to @p1.
            For i = 0 To args.Length - 1 : cmd.Parameters.AddWithValue("p" & i, args(i)) : Next
            Return cmd.ExecuteScalar()
        End Using
    End Function
End Class
