Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Issue 4: administration, settings and the user's own pages, the monitors and management consoles,
''' public web submission. Each test works from the login page as admin (or a user it makes) on the
''' started program, and puts shared rows it changes back as they were.
''' </summary>
Public Class SettingsTests

    ' The postback target of the link (a grid's ButtonColumn cell, a LinkButton) showing Text.
    Private Shared Function LinkTarget(html As String, text As String) As String
        Dim m = Regex.Match(html, "<a\b[^>]*href=""javascript:__doPostBack\((?:&#39;|')([^&']*)(?:&#39;|')[^""]*""[^>]*>\s*" & Regex.Escape(text) & "\s*</a>")
        Assert.True(m.Success, "no link " & text)
        Return m.Groups(1).Value
    End Function

    ' The MsgBox texts a page says through its ErrorMessage literal (or Response.Write).
    Private Shared Function Messages(html As String) As String
        Return String.Join(" | ", Regex.Matches(html, "MsgBox\s*\(?\s*""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    Private Shared Function Fields(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 2 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    Private Shared Function Admin() As WebSession
        Dim s As New WebSession()
        s.Login("admin", "admin")
        Return s
    End Function

    Private Shared Sub Exec(sql As String, ParamArray args() As Object)
        Using c = WebSession.Db(), cmd As New Npgsql.NpgsqlCommand(sql, c)
            For i = 0 To args.Length - 1 : cmd.Parameters.AddWithValue("p" & i, args(i)) : Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' ---- Settings ----

    <Fact> Public Sub SettingsAreSavedAndReadBackAtTheNextLogin()
        Dim before = WebSession.DbScalar("SELECT MaxRecords FROM EAConfiguration WHERE ConfigurationID = 1")
        Dim tracing = WebSession.DbScalar("SELECT PurgeTime FROM EAConfiguration WHERE ConfigurationID = 1")
        Try
            Dim s = Admin()
            s.GetPage("Settings.aspx")
            Dim html = s.PostBack("Settings.aspx", Fields("MaximumRecordsReturned", "many", "Tracing", "False"), "ModifySettings")
            Assert.Contains("Maximum Records Returned", Messages(html))
            s.PostBack("Settings.aspx", Fields("MaximumRecordsReturned", "187", "Tracing", "False"), "ModifySettings")
            Dim again = Admin()
            Assert.Equal("187", WebSession.FormValues(again.GetPage("Settings.aspx"))("MaximumRecordsReturned"))
        Finally
            Exec("UPDATE EAConfiguration SET MaxRecords = @p0, PurgeTime = @p1 WHERE ConfigurationID = 1", before, tracing)
        End Try
    End Sub

    ' ---- E-mail server rows ----

    <Fact> Public Sub MailServerRowIsSavedAndDeleted()
        Dim s = Admin()
        s.GetPage("email.aspx")
        Dim html = s.PostBack("email.aspx", Fields("DeliveryMethod", "SMTP-Port25", "SMTPServer", "127.0.0.77", "PollingInterval", "90"), "ModifyEmailSettings")
        Assert.Contains("maximum of 65 seconds", Messages(html))
        html = s.PostBack("email.aspx", Fields("DeliveryMethod", "SMTP-Port25", "SMTPServer", "127.0.0.77", "FromEmailAddress", "t@localhost", "PollingInterval", "30"), "ModifyEmailSettings")
        Dim id = WebSession.DbScalar("SELECT EMailSettingsID FROM EMailSettings WHERE SMTPServer = '127.0.0.77'")
        Assert.NotNull(id)
        html = s.PostBack("EMail.aspx", Nothing, Nothing, LinkTarget(html, id.ToString()))
        s.PostBack("EMail.aspx", Nothing, "DeleteEMailSetting")
        s.PostBack("EMail.aspx", Nothing, "Yes")
        Assert.Null(WebSession.DbScalar("SELECT EMailSettingsID FROM EMailSettings WHERE SMTPServer = '127.0.0.77'"))
        Assert.NotNull(WebSession.DbScalar("SELECT EMailSettingsID FROM EMailSettings WHERE EMailSettingsID = 1"))
    End Sub

End Class
