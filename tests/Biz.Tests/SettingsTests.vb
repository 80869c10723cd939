Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Administration, settings and the user's own pages, the monitors and management consoles,
''' public web submission. Each test works from the login page as admin (or a user it makes) on the
''' started program, and puts shared rows it changes back as they were.
''' </summary>
Public Class SettingsTests

    ' The postback target of the link (a grid's ButtonColumn cell, a LinkButton) showing Text.
    Private Shared Function LinkTarget(html As String, text As String) As String
        ' Finds an anchor whose href calls __doPostBack and whose whole visible text, give or take
        ' whitespace, is the given text, and returns the first argument: the event target. The
        ' quote around it may be HTML-encoded (&#39;) or plain. For example, an anchor with href
        ' "javascript:__doPostBack(&#39;DataGrid1$ctl03$ctl00&#39;,&#39;&#39;)" and text 17 gives
        ' "DataGrid1$ctl03$ctl00". Text "2" does not match a link reading "12", because nothing
        ' but whitespace may sit between the tags. When several links match, the first one in the
        ' page wins.
        Dim m = Regex.Match(html, "<a\b[^>]*href=""javascript:__doPostBack\((?:&#39;|')([^&']*)(?:&#39;|')[^""]*""[^>]*>\s*" & Regex.Escape(text) & "\s*</a>")
        ' A missing link fails the test here with the text it looked for, rather than posting back
        ' an empty target later.
        Assert.True(m.Success, "no link " & text)
        Return m.Groups(1).Value
    End Function

    ' The MsgBox texts a page says through its ErrorMessage literal (or Response.Write).
    Private Shared Function Messages(html As String) As String
        ' Takes the quoted argument of each MsgBox call, with or without parentheses, and joins
        ' them with " | " so one Assert.Contains can search every message at once. A page with no
        ' MsgBox gives "". A message is cut at its first double quote.
        Return String.Join(" | ", Regex.Matches(html, "MsgBox\s*\(?\s*""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>
    ''' Turns alternating name and value arguments into the field overrides the PostBack and
    ''' PostFile calls take.
    ''' </summary>
    Private Shared Function Fields(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        ' A repeated name keeps its last value. An odd trailing name is dropped: for Fields("a",
        ' "1", "b") the loop runs only for i = 0.
        For i = 0 To pairs.Length - 2 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    ' A query's first value as text ("" for none or NULL).
    Private Shared Function DbText(sql As String, ParamArray args() As Object) As String
        Dim v = WebSession.DbScalar(sql, args)
        ' Nothing and DBNull both become "", so callers use Assert.NotEqual("", id) to prove a row
        ' exists. Numbers come back as text, so count(*) of no rows reads "0".
        Return If(v Is Nothing OrElse IsDBNull(v), "", v.ToString())
    End Function

    ''' <summary>
    ''' Each call makes a new session and logs it in, so a second Admin() reads a page fresh after
    ''' the first session saved something.
    ''' </summary>
    Private Shared Function Admin() As WebSession
        Dim s As New WebSession()
        s.Login("admin", "admin")
        Return s
    End Function

    ' Posts html's form as multipart (as a browser does for a form with a file input), with fields
    ' overriding it, the clicked button and one file (an empty file part when content is Nothing).
    ' WebSession keeps its HttpClient private; the test takes it to keep the same session cookie.
    Private Shared Function PostFile(s As WebSession, path As String, html As String, fields As Dictionary(Of String, String), button As String,
                                     fileField As String, fileName As String, content As Byte()) As String
        ' Reads WebSession's private instance field by its exact name "Client". If that field were
        ' renamed, GetField would return Nothing and GetValue would throw before any request is
        ' sent.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        ' Starts from every field scraped from the page, its hidden state fields included, so the
        ' multipart post is a postback of that same page.
        Dim form = WebSession.FormValues(html)
        ' An empty event target plus the button's name posted as its own value makes ASP.NET raise
        ' that button's Click instead of a link postback.
        form("__EVENTTARGET") = "" : form("__EVENTARGUMENT") = "" : form(button) = button
        If fields IsNot Nothing Then
            ' Overrides are written over the scraped values, and they may add fields the page did
            ' not have.
            For Each f In fields : form(f.Key) = f.Value : Next
        End If
        Using body As New Net.Http.MultipartFormDataContent()
            ' Each form field goes out as its own text part named by its key.
            For Each f In form : body.Add(New Net.Http.StringContent(f.Value), f.Key) : Next
            ' With no content, an empty byte array still produces the file part, so the form keeps
            ' its file input.
            Dim file As New Net.Http.ByteArrayContent(If(content, New Byte() {}))
            file.Headers.ContentType = New Net.Http.Headers.MediaTypeHeaderValue("application/octet-stream")
            ' Name and FileName are written with their own quotes. An empty FileName is what a
            ' browser sends when no file is chosen, and the help and web-submit tests expect the
            ' page to treat that as no file.
            file.Headers.ContentDisposition = New Net.Http.Headers.ContentDispositionHeaderValue("form-data") With {
                .Name = """" & fileField & """", .FileName = """" & If(content Is Nothing, "", fileName) & """"}
            body.Add(file)
            ' Blocks on the response and returns its body text. It goes through the same
            ' HttpClient, so the session's cookie travels with it.
            Return client.PostAsync(path, body).Result.Content.ReadAsStringAsync().Result
        End Using
    End Function

    ' A plain agent (no groups, so no administrator) that can log in with Password.
    Private Shared Function NewAgent(id As String, password As String) As WebSession
        ' Removes any leftover row with this ID first, so a run that stopped before its cleanup
        ' does not make the insert fail.
        Exec("DELETE FROM Agents WHERE AgentID = @p0", id)
        ' The ID doubles as the name, and the e-mail address is built in SQL by appending
        ' '@localhost' to it. No GroupMembers row is written.
        Exec("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language, EMailAddress) VALUES (@p0, @p0, @p1, 'Logged Out', 'English', @p0 || '@localhost')", id, password)
        Dim s As New WebSession()
        ' Logs in with the password just stored, so a failed login shows up as a broken agent row.
        s.Login(id, password)
        Return s
    End Function

    Private Shared Sub Exec(sql As String, ParamArray args() As Object)
        ' Opens a connection for each call. Parameters are named p0, p1 and so on in argument
        ' order, which matches the @p0, @p1 placeholders in the SQL text.
        Using c = WebSession.Db(), cmd As New Npgsql.NpgsqlCommand(sql, c)
            For i = 0 To args.Length - 1 : cmd.Parameters.AddWithValue("p" & i, args(i)) : Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' ---- Settings ----

    <Fact> Public Sub SettingsAreSavedAndReadBackAtTheNextLogin()
        ' Both columns are read as raw values, DBNull included, so the Finally block can write
        ' back exactly what was there.
        Dim before = WebSession.DbScalar("SELECT MaxRecords FROM EAConfiguration WHERE ConfigurationID = 1")
        Dim tracing = WebSession.DbScalar("SELECT PurgeTime FROM EAConfiguration WHERE ConfigurationID = 1")
        Try
            Dim s = Admin()
            ' Loads the page first so the session has its form to post back.
            s.GetPage("Settings.aspx")
            ' A non-numeric count must be refused, and the message names the field.
            Dim html = s.PostBack("Settings.aspx", Fields("MaximumRecordsReturned", "many", "Tracing", "False"), "ModifySettings")
            Assert.Contains("Maximum Records Returned", Messages(html))
            ' A valid count is saved. 187 only needs to differ from any likely default.
            s.PostBack("Settings.aspx", Fields("MaximumRecordsReturned", "187", "Tracing", "False"), "ModifySettings")
            Dim again = Admin()
            ' A new login reads the page, which shows the value came from the database and not
            ' from this session's state.
            Assert.Equal("187", WebSession.FormValues(again.GetPage("Settings.aspx"))("MaximumRecordsReturned"))
        Finally
            ' Runs even when an assertion failed, so the shared configuration row goes back to
            ' what it was.
            Exec("UPDATE EAConfiguration SET MaxRecords = @p0, PurgeTime = @p1 WHERE ConfigurationID = 1", before, tracing)
        End Try
    End Sub

    ' ---- E-mail server rows ----

    <Fact> Public Sub MailServerRowIsSavedAndDeleted()
        Dim s = Admin()
        s.GetPage("email.aspx")
        ' A polling interval of 90 must be refused; the message gives the upper limit.
        Dim html = s.PostBack("email.aspx", Fields("DeliveryMethod", "SMTP-Port25", "SMTPServer", "127.0.0.77", "PollingInterval", "90"), "ModifyEmailSettings")
        Assert.Contains("maximum of 65 seconds", Messages(html))
        ' With a From address and an interval of 30, the page saves a new row.
        html = s.PostBack("email.aspx", Fields("DeliveryMethod", "SMTP-Port25", "SMTPServer", "127.0.0.77", "FromEmailAddress", "t@localhost", "PollingInterval", "30"), "ModifyEmailSettings")
        ' The row is found by its server value, which no other row is expected to use.
        Dim id = WebSession.DbScalar("SELECT EMailSettingsID FROM EMailSettings WHERE SMTPServer = '127.0.0.77'")
        Assert.NotNull(id)
        ' The grid shows each row's ID as a link; clicking it opens that row for editing.
        html = s.PostBack("EMail.aspx", Nothing, Nothing, LinkTarget(html, id.ToString()))
        ' Deleting takes two postbacks: the delete button, then Yes on the confirmation.
        s.PostBack("EMail.aspx", Nothing, "DeleteEMailSetting")
        s.PostBack("EMail.aspx", Nothing, "Yes")
        Assert.Null(WebSession.DbScalar("SELECT EMailSettingsID FROM EMailSettings WHERE SMTPServer = '127.0.0.77'"))
        ' Row 1 must still be there, so the delete removed only the selected row.
        Assert.NotNull(WebSession.DbScalar("SELECT EMailSettingsID FROM EMailSettings WHERE EMailSettingsID = 1"))
    End Sub

    ' ---- LDAP connection rows ----

    <Fact> Public Sub LdapConnectionRowIsSavedAndDeleted()
        Dim s = Admin()
        s.GetPage("LDAPSettings.aspx")
        ' Password and confirmation differ, so nothing is saved and a message is shown.
        Dim html = s.PostBack("LDAPSettings.aspx", Fields("LDAPServer", "ldap.test4", "LDAPUser", "cn=t4", "LDAPUserPassword", "a", "ConfirmationPassword", "b", "Description", "Test4 LDAP"), "SaveSettings")
        Assert.Contains("different than the Confirmation Password", Messages(html))
        ' With matching passwords the row is saved; the Description field lands in the LDAPTarget
        ' column.
        html = s.PostBack("LDAPSettings.aspx", Fields("LDAPServer", "ldap.test4", "LDAPUser", "cn=t4", "LDAPUserPassword", "a", "ConfirmationPassword", "a", "Description", "Test4 LDAP"), "SaveSettings")
        Assert.Equal("ldap.test4", DbText("SELECT LDAPServer FROM LDAPSettings WHERE LDAPTarget = 'Test4 LDAP'"))
        ' The grid link text is the description, so it selects the new row.
        s.PostBack("LDAPSettings.aspx", Nothing, Nothing, LinkTarget(html, "Test4 LDAP"))
        s.PostBack("LDAPSettings.aspx", Nothing, "DeleteLDAPSetting")
        s.PostBack("LDAPSettings.aspx", Nothing, "Yes")
        ' After confirming, no row with that description is left.
        Assert.Null(WebSession.DbScalar("SELECT LDAPServer FROM LDAPSettings WHERE LDAPTarget = 'Test4 LDAP'"))
    End Sub

    <Fact> Public Sub NewLdapRowMarkedGlobalCatalogueIsStoredAsGlobalCatalogue()
        Dim s = Admin()
        ' A random suffix of 8 hex characters keeps repeated runs from meeting an earlier row with
        ' the same name.
        Dim name = "GC LDAP " & Guid.NewGuid().ToString("N").Substring(0, 8)
        s.GetPage("LDAPSettings.aspx")
        ' "on" is what a browser posts for a ticked checkbox.
        s.PostBack("LDAPSettings.aspx", Fields("LDAPServer", "gc.test", "LDAPUser", "cn=gc", "LDAPUserPassword", "a", "ConfirmationPassword", "a", "Description", name, "GlobalCatalogue", "on"), "SaveSettings")
        Dim server = DbText("SELECT LDAPServer FROM LDAPSettings WHERE LDAPTarget = @p0", name)
        ' The row is deleted before the assertion, because there is no Finally block here to do it
        ' after a failure.
        WebSession.DbScalar("DELETE FROM LDAPSettings WHERE LDAPTarget = @p0", name)
        Assert.Equal("GC://gc.test", server)
    End Sub

    ' ---- Licensing ----

    <Fact> Public Sub LicencePageListsTheRowsAndSavesAKey()
        Try
            Dim s = Admin()
            Dim html = s.GetPage("Licensing.aspx")
            ' The list page must show the licence rows.
            Assert.Contains("User Licenses", html)
            Assert.Contains("Incident", html)
            ' Opens the row whose link reads 2; its module field must then read Incident.
            html = s.PostBack("Licensing.aspx", Nothing, Nothing, LinkTarget(html, "2"))
            Assert.Equal("Incident", WebSession.FormValues(html)("EAModule"))
            ' An empty key is refused with a message.
            html = s.PostBack("Licensing.aspx", Fields("License", ""), "SaveLicense")
            Assert.Contains("Please enter the License Key", Messages(html))
            s.PostBack("Licensing.aspx", Fields("License", "KEY-4-TEST"), "SaveLicense")
            ' The key typed is stored in licence row 2.
            Assert.Equal("KEY-4-TEST", DbText("SELECT License FROM License WHERE LicenseID = 2"))
        Finally
            ' Writes '0' back, the key this row is expected to hold between runs, rather than a
            ' value saved beforehand.
            Exec("UPDATE License SET License = '0' WHERE LicenseID = 2")
        End Try
    End Sub

    <Fact> Public Sub LicencePageTakesNoServerKeyWithoutTheUtilitysValues()
        ' The server row's computer name and EAKey come from the licence utility, which is absent: a key
        ' typed with made-up values is refused and the trial stays in force.
        Dim s = Admin()
        Dim html = s.GetPage("Licensing.aspx")
        ' Opens row 1, the server row that the comment above describes.
        s.PostBack("Licensing.aspx", Nothing, Nothing, LinkTarget(html, "1"))
        html = s.PostBack("Licensing.aspx", Fields("License", "ANY", "ComputerName", "me", "EAKey", "mine"), "SaveLicense")
        Assert.Contains("Computer name is missing", Messages(html))
        ' The refused key must leave EAConfiguration's licence column as DBNull.
        Assert.True(IsDBNull(WebSession.DbScalar("SELECT License FROM EAConfiguration WHERE ConfigurationID = 1")))
    End Sub

    ' ---- Record locks ----

    <Fact> Public Sub RecordLockIsReleasedAllLocksReleasedAndPolicySaved()
        ' Saves the timeout as text so the Finally block can put it back. The negative IDs let the
        ' cleanup find the two lock rows this test adds.
        Dim before = DbText("SELECT LockTimeout FROM RecordLockConfiguration WHERE RecordLockConfigurationID = 1")
        Exec("INSERT INTO RecordLock (EAModule, EAModuleID, LockOwner) VALUES ('Incident', -4101, 'admin'), ('Change', -4102, 'admin')")
        Try
            Dim s = Admin()
            Dim html = s.GetPage("RecordLocking.aspx")
            ' Pressing delete with no lock selected is refused.
            html = s.PostBack("RecordLocking.aspx", Nothing, "DeleteRecordLock")
            Assert.Contains("Please select a Record Lock", Messages(html))
            ' Selects the lock whose link reads -4101.
            s.PostBack("RecordLocking.aspx", Nothing, Nothing, LinkTarget(html, "-4101"))
            ' Later postbacks go to the URL the selection left the session on, query string
            ' included.
            Dim page = s.Url.PathAndQuery
            s.PostBack(page, Nothing, "DeleteRecordLock")
            s.PostBack(page, Nothing, "Yes")
            Assert.Equal("0", DbText("SELECT count(*) FROM RecordLock WHERE EAModuleID = -4101"))
            ' Only the selected lock is deleted; the other test lock remains.
            Assert.Equal("1", DbText("SELECT count(*) FROM RecordLock WHERE EAModuleID = -4102"))
            ' A timeout that is not a whole number is refused.
            html = s.PostBack(page, Fields("RecordLockTimeoutInterval", "soon"), "SaveRecordLockConfig")
            Assert.Contains("whole number in Minutes", Messages(html))
            s.PostBack(page, Fields("RecordLockTimeoutInterval", "41", "RecordLockingEnabled", "Yes"), "SaveRecordLockConfig")
            Assert.Equal("41", DbText("SELECT LockTimeout FROM RecordLockConfiguration WHERE RecordLockConfigurationID = 1"))
            ' A fresh admin login sees the saved timeout in the form.
            Assert.Equal("41", WebSession.FormValues(Admin().GetPage("RecordLocking.aspx"))("RecordLockTimeoutInterval"))
            ' Removing all locks has its own confirmation button, AllYes, not the Yes used for a
            ' single lock.
            s.PostBack(page, Nothing, "DeleteAllRecordLocks")
            s.PostBack(page, Nothing, "AllYes")
            Assert.Equal("0", DbText("SELECT count(*) FROM RecordLock WHERE EAModuleID IN (-4101, -4102)"))
        Finally
            ' Removes the test locks if an assertion stopped the test early, and restores the
            ' timeout.
            Exec("DELETE FROM RecordLock WHERE EAModuleID IN (-4101, -4102)")
            Exec("UPDATE RecordLockConfiguration SET LockTimeout = @p0 WHERE RecordLockConfigurationID = 1", before)
        End Try
    End Sub

    ' ---- System messages, upgrade, about ----

    <Fact> Public Sub SystemMessageIsSavedAndShown()
        Dim s = Admin()
        Dim html = s.GetPage("SystemMessages.aspx")
        ' The form values before the change are kept, so the Finally block can post them back
        ' through the page.
        Dim old = WebSession.FormValues(html)
        Try
            html = s.PostBack("SystemMessages.aspx", Fields("TopFlashMessage", "Maintenance tonight", "BottomFlashMessage", "From 22:00"), "SaveFlashMessage")
            ' A new login sees the top message, which proves it was stored.
            Assert.Equal("Maintenance tonight", WebSession.FormValues(Admin().GetPage("SystemMessages.aspx"))("TopFlashMessage"))
            ' The save response itself shows the bottom message.
            Assert.Equal("From 22:00", WebSession.FormValues(html)("BottomFlashMessage"))
            ' An agent with no groups gets the administrator-only message instead of the page.
            Assert.Contains("must be an Administrator", Messages(NewAgent("t4sysmsg", "pw").GetPage("SystemMessages.aspx")))
        Finally
            ' Restores the messages with the same admin session.
            s.PostBack("SystemMessages.aspx", Fields("TopFlashMessage", old("TopFlashMessage"), "BottomFlashMessage", old("BottomFlashMessage")), "SaveFlashMessage")
            Exec("DELETE FROM Agents WHERE AgentID = 't4sysmsg'")
        End Try
    End Sub

    <Fact> Public Sub UpgradeRunsItsScriptAfterYes()
        ' The version is saved first because the test sets it twice and the upgrade changes it.
        Dim version = DbText("SELECT Version FROM EAConfiguration WHERE ConfigurationID = 1")
        Try
            Dim s = Admin()
            ' A version other than 1.0 makes the upgrade refuse.
            Exec("UPDATE EAConfiguration SET Version = '2.0' WHERE ConfigurationID = 1")
            Dim html = s.GetPage("BizUpgrade.aspx")
            ' Before running, the page shows the script it would run.
            Assert.Contains("UPDATE EAConfiguration SET Version", html)
            html = s.PostBack("BizUpgrade.aspx", Nothing, "UpgradeDatabase")
            Assert.Contains("is not v1.0", Messages(html))
            Exec("UPDATE EAConfiguration SET Version = '1.0' WHERE ConfigurationID = 1")
            html = s.PostBack("BizUpgrade.aspx", Nothing, "UpgradeDatabase")
            ' With version 1.0 the button asks for confirmation before doing anything.
            Assert.Contains("Are you sure?", html)
            html = s.PostBack("BizUpgrade.aspx", Nothing, "Yes")
            Assert.Contains("upgrade has been completed", Messages(html))
            ' After Yes the script has run, and its UPDATE leaves the version at 1.1.
            Assert.Equal("1.1", DbText("SELECT Version FROM EAConfiguration WHERE ConfigurationID = 1"))
        Finally
            ' Puts back the version this test found.
            Exec("UPDATE EAConfiguration SET Version = @p0 WHERE ConfigurationID = 1", version)
        End Try
    End Sub

    <Fact> Public Sub AboutAndBrowserShow()
        Dim s = Admin()
        Assert.Contains(".Biz - a .NET help desk", s.GetPage("About.aspx"))
        ' Status is the HTTP status of the session's last response.
        Assert.Equal(HttpStatusCode.OK, s.Status)
        s.GetPage("Browser.aspx")
        Assert.Equal(HttpStatusCode.OK, s.Status)
    End Sub

    ' About's My Open Incidents link lists the user's own open incidents, not the priority 1 ones.
    <Fact> Public Sub AboutsMyOpenIncidentsListsTheUsersOpenIncidents()
        ' The incident is open and assigned to admin, so it belongs in admin's own open list.
        Dim id = NewIncident()
        Try
            Dim s = Admin()
            s.GetPage("About.aspx")
            ' LinkButton2 is posted as the event target, the way a LinkButton click is sent.
            Dim html = s.PostBack("About.aspx", Nothing, Nothing, "LinkButton2")
            ' The postback ends on the search page.
            Assert.EndsWith("/Search.aspx", s.Url.AbsolutePath)
            ' Wrapping the ID in > and < requires a cell holding exactly that ID, not a longer
            ' number that contains it.
            Assert.Contains(">" & id & "<", Grid(html, "DataGrid1"))
        Finally
            ' The ID came from RETURNING and is numeric, so it can be joined into the SQL text.
            Exec("DELETE FROM Incident WHERE IncidentID = " & id)
        End Try
    End Sub

    ' ---- The user's own pages ----

    <Fact> Public Sub PasswordIsChangedAndTheNewOneSignsIn()
        Try
            Dim s = NewAgent("t4pw", "old1")
            s.GetPage("ChangePassword.aspx")
            ' A wrong old password is refused even when the new passwords match.
            Dim html = s.PostBack("ChangePassword.aspx", Fields("OldPassword", "wrong", "NewPassword", "new1", "ConfirmPassword", "new1"), "ChangePasswordButton")
            Assert.Contains("Old Password is not correct", Messages(html))
            html = s.PostBack("ChangePassword.aspx", Fields("OldPassword", "old1", "NewPassword", "new1", "ConfirmPassword", "new1"), "ChangePasswordButton")
            ' With the right old password the change is confirmed.
            Assert.Contains("Password was changed", Messages(html))
            Dim again As New WebSession()
            ' A separate session proves the new password logs in and reaches the agent console.
            again.Login("t4pw", "new1")
            Assert.EndsWith("AgentConsole.aspx", again.Url.AbsolutePath)
        Finally
            ' Removes the test agent whether or not the assertions passed.
            Exec("DELETE FROM Agents WHERE AgentID = 't4pw'")
        End Try
    End Sub

    <Fact> Public Sub ProfileIsSaved()
        Try
            Dim s = NewAgent("t4profile", "pw")
            s.GetPage("ChangeProfile.aspx")
            ' The Availability field is expected in the AgentStatus column.
            s.PostBack("ChangeProfile.aspx", Fields("AgentName", "T4 Profile", "Phone", "555-0144", "Availability", "Absent", "Language", "English"), "SaveSettings")
            ' The three columns are joined in SQL. In PostgreSQL a NULL operand makes the whole ||
            ' result NULL, which DbText turns into "", so a column left unsaved fails the
            ' comparison.
            Assert.Equal("T4 Profile|555-0144|Absent", DbText("SELECT Name || '|' || PhoneNumber || '|' || AgentStatus FROM Agents WHERE AgentID = 't4profile'"))
            ' The page reloaded in the same session shows the saved name.
            Assert.Equal("T4 Profile", WebSession.FormValues(s.GetPage("ChangeProfile.aspx"))("AgentName"))
        Finally
            Exec("DELETE FROM Agents WHERE AgentID = 't4profile'")
        End Try
    End Sub

    <Fact> Public Sub FeedbackReachesTheLoopbackSmtpServer()
        ' The mailbox folder comes from the BIZ_MAIL variable when it is set, with a fixed
        ' fallback; messages are looked for in its "new" subfolder.
        Dim mailbox = IO.Path.Combine(If(Environment.GetEnvironmentVariable("BIZ_MAIL"), "/work/main/var/mail"), "new")
        ' The GUID marker tells this test's mail apart from any other mail in the folder.
        Dim marker = "Feedback " & Guid.NewGuid().ToString("N")
        Dim s = Admin()
        s.GetPage("Feedback.aspx")
        ' Name and e-mail are left blank, so the sender falls back to Anonymous.
        Dim html = s.PostBack("Feedback.aspx", Fields("Name", "", "EMailAddress", "", "Comments", marker), "SendFeedback")
        Assert.Contains("Thank you for submitting your feedback", Messages(html))
        Dim found As String = Nothing
        ' Tries up to 20 times, 250 ms apart, about five seconds in all, because the mail may land
        ' after the page has answered.
        For i = 1 To 20
            ' Reads every file on each try and keeps the path of the first one that holds the
            ' marker.
            found = IO.Directory.GetFiles(mailbox).FirstOrDefault(Function(f) IO.File.ReadAllText(f).Contains(marker))
            If found IsNot Nothing Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Assert.NotNull(found)
        ' The blank name goes out as Anonymous, to the administrator's address of the mail settings.
        Assert.Contains("Feedback from .Biz from Anonymous", IO.File.ReadAllText(found))
        ' The recipient must be the administrator address from mail settings row 1.
        Assert.Contains(DbText("SELECT AdminEMailAddress FROM EMailSettings WHERE EMailSettingsID = 1"), IO.File.ReadAllText(found))
    End Sub

    ' Rule: asked to be called back, the administrator gets the phone number in the mail.
    <Fact> Public Sub FeedbackAskingForACallBackCarriesThePhoneNumber()
        Dim mailbox = IO.Path.Combine(If(Environment.GetEnvironmentVariable("BIZ_MAIL"), "/work/main/var/mail"), "new")
        Dim marker = "Call back " & Guid.NewGuid().ToString("N")
        Dim s = Admin()
        s.GetPage("Feedback.aspx")
        ' Ticking the call-back box with a phone number should put the number in the mail.
        s.PostBack("Feedback.aspx", Fields("Comments", marker, "ContactMeCheckBox", "on", "PhoneNumber", "555-0177"), "SendFeedback")
        Dim found As String = Nothing
        For i = 1 To 20
            ' Here found holds the mail text, not its path. If no file matches, it stays Nothing
            ' and the assertion below fails.
            found = IO.Directory.GetFiles(mailbox).Select(Function(f) IO.File.ReadAllText(f)).FirstOrDefault(Function(m) m.Contains(marker))
            If found IsNot Nothing Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Assert.Contains("555-0177", found)
    End Sub

    <Fact> Public Sub WhiteboardMessageIsPostedShownOnTheRecipientsMarqueeAndDeleted()
        ' Declared outside the Try so the Finally block can delete the group. It stays 0 if the
        ' insert never ran.
        Dim group As Integer
        Try
            Exec("DELETE FROM Agents WHERE AgentID = 't4wb'")
            Exec("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language) VALUES ('t4wb', 'T4 WB', 'pw', 'Logged Out', 'English')")
            group = CInt(WebSession.DbScalar("INSERT INTO Groups (GroupName, GroupStatus) VALUES ('T4 Whiteboard', 'Active') RETURNING GroupID"))
            ' unnest yields one row per name, so this grants the group four Whiteboard
            ' permissions.
            Exec("INSERT INTO GroupPermissions (GroupID, PermissionType, EAModule) SELECT @p0, p, 'Whiteboard' FROM unnest(array['Read','Create','Modify','Delete']) p", group)
            Exec("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (@p0, 't4wb')", group)
            Dim marker = "Whiteboard " & Guid.NewGuid().ToString("N").Substring(0, 12)
            Dim s = Admin()
            s.GetPage("Whiteboard.aspx")
            ' The Status field carries the recipient agent's ID; an empty message is refused.
            Dim html = s.PostBack("Whiteboard.aspx", Fields("AddMessage", "", "Status", "t4wb"), "SaveWhiteboard")
            Assert.Contains("Please enter the Message", Messages(html))
            s.PostBack("Whiteboard.aspx", Fields("AddMessage", marker, "Status", "t4wb"), "SaveWhiteboard")
            ' The message is stored with the recipient's ID in Status.
            Dim id = DbText("SELECT WhiteBoardID FROM WhiteBoard WHERE Message = @p0 AND Status = 't4wb'", marker)
            Assert.NotEqual("", id)
            Dim r As New WebSession()
            ' Login returns the page it lands on, and the recipient's page must carry the message.
            Assert.Contains(marker, r.Login("t4wb", "pw"))
            Assert.EndsWith("AgentConsole.aspx", r.Url.AbsolutePath)
            html = r.GetPage("Whiteboard.aspx")
            ' The recipient opens the message by its ID link and deletes it with the Delete
            ' permission granted above.
            r.PostBack("Whiteboard.aspx", Nothing, Nothing, LinkTarget(html, id))
            r.PostBack("Whiteboard.aspx", Nothing, "DeleteWhiteBoard")
            r.PostBack("Whiteboard.aspx", Nothing, "Yes")
            Assert.Equal("0", DbText("SELECT count(*) FROM WhiteBoard WHERE Message = @p0", marker))
        Finally
            ' Member and permission rows are deleted before their group, and the agent last.
            Exec("DELETE FROM GroupMembers WHERE AgentID = 't4wb'")
            Exec("DELETE FROM GroupPermissions WHERE GroupID = @p0", group)
            Exec("DELETE FROM Groups WHERE GroupID = @p0", group)
            Exec("DELETE FROM Agents WHERE AgentID = 't4wb'")
        End Try
    End Sub

    ' An agent who may post but not modify cannot change another's message he opened.
    <Fact> Public Sub WhiteboardMessageOpenedWithoutModifyPermissionIsNotChanged()
        Dim group As Integer
        Dim marker = "Whiteboard " & Guid.NewGuid().ToString("N").Substring(0, 12)
        Try
            Exec("DELETE FROM Agents WHERE AgentID = 't4wbc'")
            Exec("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language) VALUES ('t4wbc', 'T4 WBC', 'pw', 'Logged Out', 'English')")
            group = CInt(WebSession.DbScalar("INSERT INTO Groups (GroupName, GroupStatus) VALUES ('T4 Whiteboard Create', 'Active') RETURNING GroupID"))
            ' Read and Create only: the agent may open and post messages but not modify them.
            Exec("INSERT INTO GroupPermissions (GroupID, PermissionType, EAModule) SELECT @p0, p, 'Whiteboard' FROM unnest(array['Read','Create']) p", group)
            Exec("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (@p0, 't4wbc')", group)
            Dim s = Admin()
            s.GetPage("Whiteboard.aspx")
            ' Admin posts the message with Status Current.
            s.PostBack("Whiteboard.aspx", Fields("AddMessage", marker, "Status", "Current"), "SaveWhiteboard")
            Dim id = DbText("SELECT WhiteBoardID FROM WhiteBoard WHERE Message = @p0", marker)
            Assert.NotEqual("", id)
            Dim r As New WebSession()
            r.Login("t4wbc", "pw")
            Dim html = r.GetPage("Whiteboard.aspx")
            r.PostBack("Whiteboard.aspx", Nothing, Nothing, LinkTarget(html, id))
            ' After opening, the form must show the message text.
            Assert.Equal(marker, WebSession.FormValues(r.GetPage("Whiteboard.aspx"))("AddMessage"))
            ' Saves a changed text while that message is open.
            r.PostBack("Whiteboard.aspx", Fields("AddMessage", "changed by t4wbc"), "SaveWhiteboard")
            ' The row must still hold the original text under the same ID.
            Assert.Equal("1", DbText("SELECT count(*) FROM WhiteBoard WHERE WhiteBoardID = @p0 AND Message = @p1", CInt(id), marker))
        Finally
            ' Deletes the test message and anything the agent may have posted.
            Exec("DELETE FROM WhiteBoard WHERE Message = @p0 OR AgentID = 't4wbc'", marker)
            Exec("DELETE FROM GroupMembers WHERE AgentID = 't4wbc'")
            Exec("DELETE FROM GroupPermissions WHERE GroupID = @p0", group)
            Exec("DELETE FROM Groups WHERE GroupID = @p0", group)
            Exec("DELETE FROM Agents WHERE AgentID = 't4wbc'")
        End Try
    End Sub

    <Fact> Public Sub NotepadEntryIsSavedFoundAndDeleted()
        Dim marker = "Note " & Guid.NewGuid().ToString("N").Substring(0, 10)
        Try
            Dim s = Admin()
            s.GetPage("Notepad.aspx")
            ' An empty description is refused; the assertion uses the page's message text as it
            ' is.
            Dim html = s.PostBack("Notepad.aspx", Fields("Description", ""), "SaveNotepad")
            Assert.Contains("Please enter the a Description", Messages(html))
            ' Saves a full note with a value, owner and date.
            s.PostBack("Notepad.aspx", Fields("Description", marker, "NoteValue", "value 42", "NoteAgent", "admin", "NoteDate", "12/14/2026 10:00:00"), "SaveNotepad")
            Dim id = DbText("SELECT NotepadID FROM Notepad WHERE NoteDescription = @p0", marker)
            Assert.NotEqual("", id)
            ' Clears the open note so the following searches do not start from it.
            s.PostBack("Notepad.aspx", Nothing, "ClearNote")
            ' A search for a description no note has must not list the marker.
            Assert.DoesNotContain(marker, s.PostBack("Notepad.aspx", Fields("Description", "no such note", "NoteAgent", "admin"), "Search"))
            ' Searches by the first 8 characters, "Note " plus 3 hex digits, so a partial
            ' description must still find the note.
            html = s.PostBack("Notepad.aspx", Fields("Description", marker.Substring(0, 8), "NoteAgent", "admin"), "Search")
            Assert.Contains(marker, html)
            ' Opening the found note puts its ID in the hidden DBID field.
            html = s.PostBack("Notepad.aspx", Nothing, Nothing, LinkTarget(html, id))
            Assert.Equal(id, WebSession.FormValues(html)("DBID"))
            s.PostBack("Notepad.aspx", Nothing, "DeleteNote")
            s.PostBack("Notepad.aspx", Nothing, "Yes")
            ' After confirming, the note is gone.
            Assert.Equal("0", DbText("SELECT count(*) FROM Notepad WHERE NoteDescription = @p0", marker))
        Finally
            Exec("DELETE FROM Notepad WHERE NoteDescription = @p0", marker)
        End Try
    End Sub

    <Fact> Public Sub NotepadSearchOpensAndDeletesTheNoteClicked()
        Dim marker = "Note " & Guid.NewGuid().ToString("N").Substring(0, 10)
        Try
            Dim s = Admin()
            s.GetPage("Notepad.aspx")
            ' Two notes share the marker; ClearNote between the saves makes the second one a new
            ' note.
            s.PostBack("Notepad.aspx", Fields("Description", marker & " alpha", "NoteAgent", "admin"), "SaveNotepad")
            s.PostBack("Notepad.aspx", Nothing, "ClearNote")
            s.PostBack("Notepad.aspx", Fields("Description", marker & " beta", "NoteAgent", "admin"), "SaveNotepad")
            s.PostBack("Notepad.aspx", Nothing, "ClearNote")
            Dim alpha = DbText("SELECT NotepadID FROM Notepad WHERE NoteDescription = @p0", marker & " alpha")
            ' The search for the alpha description lists only that note.
            Dim html = s.PostBack("Notepad.aspx", Fields("Description", marker & " alpha", "NoteAgent", "admin"), "Search")
            ' Opens alpha by its ID link.
            html = s.PostBack("Notepad.aspx", Nothing, Nothing, LinkTarget(html, alpha))
            Assert.Equal(alpha, WebSession.FormValues(html)("DBID"))
            s.PostBack("Notepad.aspx", Nothing, "DeleteNote")
            s.PostBack("Notepad.aspx", Nothing, "Yes")
            ' split_part takes the third space-separated word, so "Note abc1234567 beta" gives
            ' "beta". Only beta may remain after the delete.
            Assert.Equal("beta", DbText("SELECT string_agg(split_part(NoteDescription, ' ', 3), ',') FROM Notepad WHERE NoteDescription LIKE @p0", marker & "%"))
        Finally
            Exec("DELETE FROM Notepad WHERE NoteDescription LIKE @p0", marker & "%")
        End Try
    End Sub

    ' ---- Help ----

    <Fact> Public Sub HelpDocumentIsUploadedViewedSavedToDiskAndDeleted()
        ' A name with an apostrophe and a description with markup are shown as typed.
        Dim name = "t4help o'neil " & Guid.NewGuid().ToString("N").Substring(0, 8) & ".txt"
        Dim s = Admin()
        Dim html = s.GetPage("HelpDocumentation.aspx")
        ' The first post has no file and must be refused.
        html = PostFile(s, "HelpDocumentation.aspx", html, Fields("Description", "T4 <b> guide"), "AddAttachment", "FileInput", name, Nothing)
        Assert.Contains("Please select a file to attach", Messages(html))
        ' The second post carries the file, with the same name and description.
        html = PostFile(s, "HelpDocumentation.aspx", html, Fields("Description", "T4 <b> guide"), "AddAttachment", "FileInput", name, Text.Encoding.UTF8.GetBytes("hello help doc"))
        ' The stored FileName is a path ending in the name, so LIKE '%' plus the name finds it;
        ' the apostrophe goes through as a parameter.
        Dim id = DbText("SELECT AttachmentID FROM Attachments WHERE EAModule = 'Help' AND FileName LIKE @p0", "%" & name)
        Assert.NotEqual("", id)
        Dim stored = DbText("SELECT FileName FROM Attachments WHERE AttachmentID = " & id)
        ' The stored path may use backslashes; they are turned into slashes to open the file here.
        Assert.Equal("hello help doc", IO.File.ReadAllText(stored.Replace("\", "/")))
        html = s.GetPage("HelpDocumentation.aspx")
        ' The description's markup must come back HTML-encoded, not as a live tag.
        Assert.Contains(">T4 &lt;b&gt; guide<", html)
        html = s.PostBack("HelpDocumentation.aspx", Nothing, Nothing, LinkTarget(html, id))
        html = s.PostBack("HelpDocumentation.aspx", Nothing, "ShowAttachment")
        ' Matches a single-quoted script string that may contain backslash escapes, so an
        ' apostrophe escaped as \' in the name stays inside the match.
        Dim opened = Regex.Match(html, "window\.open\('((?:[^'\\]|\\.)*)'\)")
        Assert.True(opened.Success, "no window.open of a whole string")
        ' Regex.Unescape turns \' back into an apostrophe. The URL must be the PurgeCriteria
        ' value, then /help/, then the name as typed.
        Assert.Equal(DbText("SELECT PurgeCriteria FROM EAConfiguration WHERE ConfigurationID = 1") & "/help/" & name, Regex.Unescape(opened.Groups(1).Value))
        ' SaveToDisk answers with the raw file body.
        Assert.Equal("hello help doc", s.PostBack("HelpDocumentation.aspx", Nothing, "SaveToDisk"))
        ' Reloads the page so the following postbacks have its form rather than the downloaded
        ' file.
        s.GetPage("HelpDocumentation.aspx")
        s.PostBack("HelpDocumentation.aspx", Nothing, "DeleteAttachment")
        html = s.PostBack("HelpDocumentation.aspx", Nothing, "DeleteYes")
        Assert.Equal("0", DbText("SELECT count(*) FROM Attachments WHERE AttachmentID = " & id))
        ' The deleted row's ID link must be gone from the page.
        Assert.DoesNotMatch(">\s*" & id & "\s*</a>", html)
        ' Deleting also removes the stored file.
        Assert.False(IO.File.Exists(stored.Replace("\", "/")))
    End Sub

    <Fact> Public Sub HelpConsoleSendsTheThreeGuides()
        Dim s = Admin()
        ' Each pair is a button name and a title the PDF that button sends must contain.
        For Each pair In {({"HelpDesk", "Biz User Guide"}), ({"AdminGuide", "Biz Administrator Guide"}), ({"AgentGuideButton", "Biz Agent Guide"})}
            s.GetPage("HelpConsole.aspx")
            Dim body = s.PostBack("HelpConsole.aspx", Nothing, pair(0))
            Assert.StartsWith("%PDF-", body)
            Assert.Contains(pair(1), body)
            ' The PDF must end with %%EOF and one line feed.
            Assert.EndsWith("%%EOF" & vbLf, body)
        Next
    End Sub

    ' ---- Monitors ----

    <Fact> Public Sub MonitorSwitchesToTheAgentReportAndExports()
        Dim s = Admin()
        Dim html = s.GetPage("Monitor.aspx")
        ' The monitor first shows its default report.
        Assert.Contains("Report: Monitor.rpt", html)
        html = s.PostBack("Monitor.aspx", Nothing, "AgentReport")
        Assert.Contains("Report: AgentIncidentCount.rpt", html)
        ' The PDF export follows the report chosen last, not the default.
        Dim pdf = s.PostBack("Monitor.aspx", Fields("ExportToApplication", "Adobe Acrobat (v5+)"), "PrintReport")
        Assert.StartsWith("%PDF-", pdf)
        Assert.Contains("Report: AgentIncidentCount.rpt", pdf)
        Assert.EndsWith("%%EOF" & vbLf, pdf)
    End Sub

    ' Job: the monitor's count of the day's new incidents takes in one started at midnight.
    <Fact> Public Sub MonitorCountsAnIncidentStartedAtMidnight()
        ' StartDate is exactly midnight today, the lower edge of the day.
        Dim id = DbText("INSERT INTO Incident (Summary, Status, StartDate) VALUES ('T4 midnight', 'Open', date_trunc('day', localtimestamp)) RETURNING IncidentID")
        Try
            ' Counts today's positive-ID incidents over a half-open day, from midnight up to but
            ' not including the next midnight.
            Dim day = CInt(DbText("SELECT count(*) FROM Incident WHERE IncidentID > 0 AND StartDate >= date_trunc('day', localtimestamp) AND StartDate < date_trunc('day', localtimestamp) + interval '1 day'"))
            ' Reads the count from the page's total line.
            Dim shown = Regex.Match(Admin().GetPage("Monitor.aspx"), "Total new Incidents for [0-9-]+ : (\d+)").Groups(1).Value
            ' At least, not equal, since other incidents may be created between the two reads.
            Assert.True(CInt(shown) >= day, shown & " shown, " & day & " started today")
        Finally
            Exec("DELETE FROM Incident WHERE IncidentID = " & id)
        End Try
    End Sub

    <Fact> Public Sub LargeMonitorSwitchesReportsAndExports()
        Dim s = Admin()
        Dim html = s.GetPage("LargeMonitor.aspx")
        html = s.PostBack("LargeMonitor.aspx", Nothing, "IncidentsByAgent")
        Assert.Contains("Report: AgentIncidentCount.rpt", html)
        ' The Word export returns the report line as plain text ending in CR LF.
        Assert.Equal("Report: AgentIncidentCount.rpt" & vbCrLf, s.PostBack("LargeMonitor.aspx", Fields("ExportToApplication", "Microsoft Word"), "PrintReport"))
        ' Reloads the page so the next postback has a form, since the last response was the
        ' export.
        s.GetPage("LargeMonitor.aspx")
        html = s.PostBack("LargeMonitor.aspx", Nothing, "IncidentsbyGroup")
        Assert.Contains("Report: LargeMonitor.rpt", html)
        Dim pdf = s.PostBack("LargeMonitor.aspx", Fields("ExportToApplication", "Adobe Acrobat (v5+)"), "PrintReport")
        Assert.StartsWith("%PDF-", pdf)
        Assert.Contains("Report: LargeMonitor.rpt", pdf)
    End Sub

    ' ---- Management consoles ----

    ' The part of a page holding the grid with this ID.
    ' Clicks t4avail in the console's agent grid, paging on while it is not shown.
    Private Shared Sub PickAgent(s As WebSession, html As String)
        ' Pages on through the grid's > link until t4avail is shown. If it never appears and there
        ' is no next link, LinkTarget fails the test instead of looping forever.
        Do While Not Grid(html, "Datagrid3").Contains(">t4avail<")
            html = s.PostBack("AlternateManagementConsole.aspx", Nothing, Nothing, LinkTarget(Grid(html, "Datagrid3"), "&gt;"))
        Loop
        ' Selecting the agent is what the toggle button acts on.
        s.PostBack("AlternateManagementConsole.aspx", Nothing, Nothing, LinkTarget(Grid(html, "Datagrid3"), "t4avail"))
    End Sub

    Private Shared Function Grid(html As String, id As String) As String
        ' Returns the table from the opening tag with this ID to the first closing tag after it;
        ' Singleline lets . span line breaks. With no such table the result is "", so Contains
        ' checks fail and LinkTarget asserts.
        Return Regex.Match(html, "<table[^>]*id=""" & id & """.*?</table>", RegexOptions.Singleline).Value
    End Function

    Private Shared Function NewIncident() As String
        ' Open, priority 2, assigned to admin in group Administrators, started now. Returns the
        ' new ID as text.
        Return WebSession.DbScalar("INSERT INTO Incident (Summary, Status, Priority, ContactID, FirstName, LastName, AssignedTo, AssignedToGroup, StartDate) " &
            "VALUES ('T4 console incident', 'Open', 2, 'c1', 'Ann', 'Lee', 'admin', 'Administrators', localtimestamp) RETURNING IncidentID").ToString()
    End Function

    <Fact> Public Sub ManagementConsoleFiltersByGroupAndAgentAndOpensAnIncident()
        Dim id = NewIncident()
        Try
            ' Both consoles get the same steps, each with a new admin session.
            For Each page In {"ManagementConsole.aspx", "AlternateManagementConsole.aspx"}
                Dim s = Admin()
                Dim html = s.GetPage(page)
                Assert.Contains(">" & id & "<", Grid(html, "DataGrid1"))
                ' The radio list's event target ends with the chosen item's index, $1 here, along
                ' with its value.
                s.PostBack(page, Fields("IncidentRadioButton", "Show Open Incidents for Group"), Nothing, "IncidentRadioButton$1")
                ' Filtered to the Management group, the incident is left out; filtered to
                ' Administrators, it is listed.
                Assert.DoesNotContain(">" & id & "<", Grid(s.PostBack(page, Fields("AssignedToGroup", "Management"), Nothing, "AssignedToGroup"), "DataGrid1"))
                Assert.Contains(">" & id & "<", Grid(s.PostBack(page, Fields("AssignedToGroup", "Administrators"), Nothing, "AssignedToGroup"), "DataGrid1"))
                s.PostBack(page, Fields("IncidentRadioButton", "Show Open Incidents for Agent"), Nothing, "IncidentRadioButton$2")
                ' A blank agent choice lists nothing of admin's; choosing admin lists the
                ' incident.
                Assert.DoesNotContain(">" & id & "<", Grid(s.PostBack(page, Fields("AssignedTo", " "), Nothing, "AssignedTo"), "DataGrid1"))
                html = s.PostBack(page, Fields("AssignedTo", "admin"), Nothing, "AssignedTo")
                Assert.Contains(">" & id & "<", Grid(html, "DataGrid1"))
                ' Clicking the incident's ID opens the incident page.
                s.PostBack(page, Nothing, Nothing, LinkTarget(Grid(html, "DataGrid1"), id))
                Assert.EndsWith("/Incident.aspx", s.Url.AbsolutePath)
            Next
        Finally
            Exec("DELETE FROM Incident WHERE IncidentID = " & id)
        End Try
    End Sub

    ' An agent's open incidents on the management consoles leave out the closed ones.
    <Fact> Public Sub ManagementConsolesLeaveAnAgentsClosedIncidentsOut()
        Dim id = NewIncident()
        Try
            ' The incident is closed before either console is asked for it.
            Exec("UPDATE Incident SET Status = 'Closed' WHERE IncidentID = " & id)
            For Each page In {"ManagementConsole.aspx", "AlternateManagementConsole.aspx"}
                Dim s = Admin()
                s.GetPage(page)
                s.PostBack(page, Fields("IncidentRadioButton", "Show Open Incidents for Agent"), Nothing, "IncidentRadioButton$2")
                ' The agent filter must leave the closed incident out.
                Assert.DoesNotContain(">" & id & "<", Grid(s.PostBack(page, Fields("AssignedTo", "admin"), Nothing, "AssignedTo"), "DataGrid1"))
            Next
        Finally
            Exec("DELETE FROM Incident WHERE IncidentID = " & id)
        End Try
    End Sub

    <Fact> Public Sub AlternateManagementConsoleTogglesAnAgentsAvailability()
        Try
            Exec("DELETE FROM Agents WHERE AgentID = 't4avail'")
            ' The agent starts as Available.
            Exec("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, AgentStatus) VALUES ('t4avail', 'T4 Avail', 'pw', 'Logged Out', 'Available')")
            Dim s = Admin()
            Dim html = s.GetPage("AlternateManagementConsole.aspx")
            ' The toggle button stays disabled until an agent is selected.
            Assert.Matches("<input[^>]*name=""ChangAvailability""[^>]*disabled", html)
            PickAgent(s, html)
            s.PostBack("AlternateManagementConsole.aspx", Nothing, "ChangAvailability")
            ' Once the agent is selected, one press switches Available to Absent.
            Assert.Equal("Absent", DbText("SELECT AgentStatus FROM Agents WHERE AgentID = 't4avail'"))
            ' The page is reloaded and the agent selected again before the second press switches
            ' it back.
            html = s.GetPage("AlternateManagementConsole.aspx")
            PickAgent(s, html)
            s.PostBack("AlternateManagementConsole.aspx", Nothing, "ChangAvailability")
            Assert.Equal("Available", DbText("SELECT AgentStatus FROM Agents WHERE AgentID = 't4avail'"))
        Finally
            ' Removes the test agent even after a failure.
            Exec("DELETE FROM Agents WHERE AgentID = 't4avail'")
        End Try
    End Sub

    ' ---- Public web submission ----

    ' Web submission on or off through the Settings page, as the administrator would.
    Private Shared Sub SetWebSubmission(value As String)
        Dim s = Admin()
        s.GetPage("Settings.aspx")
        ' Tracing is posted as False, as in the settings test, and the choice is stored in
        ' ReservedField1.
        s.PostBack("Settings.aspx", Fields("WebSubmission", value, "Tracing", "False"), "ModifySettings")
        Assert.Equal(value, DbText("SELECT ReservedField1 FROM EAConfiguration WHERE ConfigurationID = 1"))
    End Sub

    ' An anonymous visitor with the browser the form asks for (Internet Explorer).
    Private Shared Function Visitor() As WebSession
        Dim s As New WebSession()
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        ' Adds the header without validating its value; every request from this client then sends
        ' it.
        client.DefaultRequestHeaders.TryAddWithoutValidation("User-Agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1)")
        Return s
    End Function

    <Fact> Public Sub WebSubmitTakesAnAnonymousIncidentWithAnAttachmentAndRefusesWhenDisabled()
        ' Both columns are saved raw for the Finally block. An empty id means no incident was
        ' created.
        Dim before = DbText("SELECT ReservedField1 FROM EAConfiguration WHERE ConfigurationID = 1")
        Dim tracing = WebSession.DbScalar("SELECT PurgeTime FROM EAConfiguration WHERE ConfigurationID = 1")
        Dim marker = "Web incident " & Guid.NewGuid().ToString("N").Substring(0, 10)
        Dim id = ""
        Try
            SetWebSubmission("Enabled")
            Dim v = Visitor()
            Dim html = v.GetPage("WebSubmit.aspx")
            ' With submission enabled, the visitor stays on the form and is not sent to the login
            ' page.
            Assert.EndsWith("/WebSubmit.aspx", v.Url.AbsolutePath)
            Dim form = Fields("FirstName", "Web", "LastName", "Visitor", "Phone", "555-0104", "EMail", "web@localhost", "Summary", "", "Priority", "2")
            ' An empty Summary with no file is refused.
            html = PostFile(v, "WebSubmit.aspx", html, form, "SaveIncident", "FileInput", "", Nothing)
            Assert.Contains("Please enter a Summary", Messages(html))
            form("Summary") = marker
            ' The same form with a summary and a file is accepted.
            html = PostFile(v, "WebSubmit.aspx", html, form, "SaveIncident", "FileInput", "t4web.txt", Text.Encoding.UTF8.GetBytes("attached by a visitor"))
            Assert.Contains("has been submitted for processing", Messages(html))
            ' The incident is stored with WebSubmission as its submitter.
            id = DbText("SELECT IncidentID FROM Incident WHERE Summary = @p0 AND Submitter = 'WebSubmission'", marker)
            Assert.NotEqual("", id)
            Dim file = DbText("SELECT FileName FROM Attachments WHERE EAModule = 'Incident' AND EAModuleID = " & id)
            ' The attachment path ends with the uploaded name and holds the uploaded bytes.
            Assert.EndsWith("t4web.txt", file)
            Assert.Equal("attached by a visitor", IO.File.ReadAllText(file.Replace("\", "/")))
            SetWebSubmission("Disabled")
            Dim late = Visitor()
            late.GetPage("WebSubmit.aspx")
            ' With submission disabled, a new visitor is redirected to the login page.
            Assert.EndsWith("/Login.aspx", late.Url.AbsolutePath)
        Finally
            If id <> "" Then
                Dim file = DbText("SELECT FileName FROM Attachments WHERE EAModule = 'Incident' AND EAModuleID = " & id).Replace("\", "/")
                ' Deletes the whole folder that holds the attachment, but only when the file
                ' exists.
                If file <> "" AndAlso IO.File.Exists(file) Then IO.Directory.Delete(IO.Path.GetDirectoryName(file), True)
                Exec("DELETE FROM Attachments WHERE EAModule = 'Incident' AND EAModuleID = " & id)
                Exec("DELETE FROM Incident WHERE IncidentID = " & id)
            End If
            ' Restores web submission and the other saved column whatever happened above.
            Exec("UPDATE EAConfiguration SET ReservedField1 = @p0, PurgeTime = @p1 WHERE ConfigurationID = 1", before, tracing)
        End Try
    End Sub

    <Fact> Public Sub EMailSubmissionChoiceIsSaved()
        Try
            Dim s = Admin()
            s.GetPage("email.aspx")
            ' Posts a new mail settings row with e-mail submission enabled.
            s.PostBack("email.aspx", Fields("DeliveryMethod", "SMTP-Port25", "SMTPServer", "127.0.0.78", "FromEmailAddress", "t@localhost", "PollingInterval", "30", "EmailSubmission", "Enabled"), "ModifyEmailSettings")
            Assert.Equal("Enabled", DbText("SELECT EMailSubmission FROM EMailSettings WHERE SMTPServer = '127.0.0.78'"))
        Finally
            ' Removes the new row, found by its server value.
            Exec("DELETE FROM EMailSettings WHERE SMTPServer = '127.0.0.78'")
        End Try
    End Sub

    <Fact> Public Sub RecordLockListShowsAgainWhenItsLastPageIsGone()
        ' Adds 41 locks with IDs from -6101, when g is 1, down to -6141, when g is 41.
        Exec("INSERT INTO RecordLock (EAModule, EAModuleID, LockOwner) SELECT 'T6Page', -6100 - g, 'admin' FROM generate_series(1, 41) g")
        Try
            Dim s = Admin()
            Dim html = s.GetPage("RecordLocking.aspx")
            ' Looks for the grid's next-page link, whose text is >, and captures its event target.
            Dim pager = Regex.Match(html, "__doPostBack\(&#39;(DataGrid1[^&]*)&#39;,&#39;&#39;\)""[^>]*>&gt;</a>")
            ' Follows next-page links until the last page, where none is left.
            While pager.Success
                html = s.PostBack("RecordLocking.aspx", Nothing, Nothing, pager.Groups(1).Value)
                pager = Regex.Match(html, "__doPostBack\(&#39;(DataGrid1[^&]*)&#39;,&#39;&#39;\)""[^>]*>&gt;</a>")
            End While
            ' Keeps only -6101, so the page the session last viewed no longer has rows.
            Exec("DELETE FROM RecordLock WHERE EAModule = 'T6Page' AND EAModuleID < -6101")
            ' Reloading must show page 1 again, not an empty page past the end.
            Assert.Contains("Viewing Page 1 of", s.GetPage("RecordLocking.aspx"))
        Finally
            Exec("DELETE FROM RecordLock WHERE EAModule = 'T6Page'")
        End Try
    End Sub

End Class
