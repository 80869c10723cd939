Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Issue 8: changes and tasks, their tabs, the change console, change and task search, risk levels.</summary>
Public Class ChangeTests

#Region " Helpers "

    Private Shared Function Field(html As String, name As String) As String
        Dim tag = Regex.Match(html, "<input\b[^>]*\bname=""" & Regex.Escape(name) & """[^>]*>").Value
        Dim m = Regex.Match(tag, "\bvalue=""([^""]*)""")
        Return If(m.Success, Net.WebUtility.HtmlDecode(m.Groups(1).Value), "")
    End Function

    Private Shared Function Options(html As String, name As String) As List(Of String)
        Dim m = Regex.Match(html, "<select\b[^>]*\bname=""" & Regex.Escape(name) & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
        Return Regex.Matches(m.Groups(1).Value, ">([^<]*)</option>").Cast(Of Match)().Select(Function(o) Net.WebUtility.HtmlDecode(o.Groups(1).Value)).ToList()
    End Function

    ''' <summary>The text of the page's MsgBox, "" when none.</summary>
    Private Shared Function Message(html As String) As String
        Return Regex.Match(html, "MsgBox\s+""\s*([^""]*)""").Groups(1).Value.Trim()
    End Function

    ''' <summary>The first value of a query as text, "" for NULL or no row.</summary>
    Private Shared Function Scalar(sql As String, ParamArray args() As Object) As String
        Dim v = WebSession.DbScalar(sql, args)
        Return If(v Is Nothing OrElse IsDBNull(v), "", CStr(v))
    End Function

    Private Shared Function LoggedIn() As WebSession
        Dim s As New WebSession()
        s.Login("admin", "admin")
        Return s
    End Function

    Private Shared Function Unique(prefix As String) As String
        Return prefix & " " & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>A new change, categorised (product, version, platform) and scheduled, saved from the Change page; returns its ID.</summary>
    Private Shared Function NewChange(s As WebSession, summary As String) As Integer
        s.GetPage("Change.aspx")
        s.PostBack("Change.aspx", New Dictionary(Of String, String) From {{"Product", "Email Service"}}, eventTarget:="Product")
        s.PostBack("Change.aspx", New Dictionary(Of String, String) From {{"Version", "2.0"}}, eventTarget:="Version")
        s.PostBack("Change.aspx", New Dictionary(Of String, String) From {{"Platform", "Linux"}}, eventTarget:="Platform")
        Dim html = s.PostBack("Change.aspx", ChangeFields(summary), "SaveChange")
        Return CInt(Field(html, "ChangeID"))
    End Function

    Private Shared Function ChangeFields(summary As String) As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {
            {"FirstName", "Ann"}, {"LastName", "Lee"}, {"Phone", "555-0101"}, {"EMail", "ann@example.com"},
            {"Status", "New"}, {"Summary", summary}, {"Priority", "2"}, {"Risk", "Low"}, {"Impact", "Minor"}, {"AssignedTo", "admin"},
            {"PlannedStartDate", "12/20/2026 10:00:00 PM"}, {"PlannedEndDate", "12/20/2026 11:30:00 PM"}}
    End Function

#End Region

#Region " Jobs "

    <Fact> Public Sub ChangeIsCreatedFoundChangedPrintedAndDeleted()
        Dim s = LoggedIn()
        Dim summary = Unique("Upgrade mail server")

        ' The harmless mistake: an end date that is no date.
        s.GetPage("Change.aspx")
        Dim bad = ChangeFields(summary)
        bad("PlannedEndDate") = "not a date"
        Assert.Contains("Planned End Date is not a correct Date", Message(s.PostBack("Change.aspx", bad, "SaveChange")))

        Dim id = NewChange(s, summary)
        Assert.True(id > 0)
        Assert.Equal("Email Service", Scalar("SELECT Tier1 FROM Change WHERE ChangeID = @p0", id))
        Assert.NotEqual("", Scalar("SELECT PlannedStartDate FROM Change WHERE ChangeID = @p0", id))

        ' Found by the search, by ID and under my changes.
        s.GetPage("ChangeSearch.aspx")
        Dim found = s.PostBack("ChangeSearch.aspx", New Dictionary(Of String, String) From {{"ChangeID", CStr(id)}}, "QuickSearch")
        Assert.Contains("Displaying 1-1 of 1", found)
        s.PostBack("ChangeSearch.aspx", New Dictionary(Of String, String) From {{"ChangeID", CStr(id)}}, "ChangeIDLookup")
        Assert.EndsWith("/Change.aspx", s.Url.AbsolutePath)
        Dim page = s.GetPage("Change.aspx")
        Assert.Equal(CStr(id), Field(page, "ChangeID"))
        s.GetPage("ChangeSearch.aspx")
        Dim mine = s.PostBack("ChangeSearch.aspx", Nothing, eventTarget:="LinkButton2")
        Assert.Contains(">" & id & "<", mine)

        ' Changed.
        s.GetPage("Change.aspx")
        s.PostBack("Change.aspx", New Dictionary(Of String, String) From {{"Summary", summary & " (changed)"}}, "SaveChange")
        Assert.Equal(summary & " (changed)", Scalar("SELECT Summary FROM Change WHERE ChangeID = @p0", id))

        ' Printed: the Crystal stand-in's PDF names the change.
        s.GetPage("Change.aspx")
        Dim pdf = s.PostBack("Change.aspx", New Dictionary(Of String, String), "PrintChange")
        Assert.StartsWith("%PDF", pdf)
        Assert.Contains("ReportChangeID = " & id, pdf)

        ' Deleted after Yes.
        s.GetPage("Change.aspx")
        Dim asked = s.PostBack("Change.aspx", Nothing, "DeleteChange")
        Assert.Contains("Are you sure?", asked)
        s.PostBack("Change.aspx", Nothing, "YesButton")
        Assert.Equal("0", Scalar("SELECT count(*) FROM Change WHERE ChangeID = @p0", id))
    End Sub

#End Region

End Class
