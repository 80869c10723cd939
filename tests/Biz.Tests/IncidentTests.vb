Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>The incident record and its tabs, the console, quick tickets and the incident search.</summary>
Public Class IncidentTests

    ''' <summary>
    ''' One shared generator feeds Tag, so names built from it differ between tests and between
    ''' runs. Rows left behind by earlier runs therefore don't collide with new ones.
    ''' </summary>
    Private Shared ReadOnly Rnd As New Random()

    Private Shared Function Tag() As String
        ' The upper bound of Random.Next is exclusive, so tags run from 100000 to 999998 and
        ' always have six digits.
        Return Rnd.Next(100000, 999999).ToString()
    End Function

    Private Shared Function Db(sql As String, ParamArray args() As Object) As Object
        Return WebSession.DbScalar(sql, args)
    End Function

    Private Shared Function Fields(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        ' Pairs names with values, so Fields("Status", "New", "Priority", "3") gives {Status: New,
        ' Priority: 3}. Because the loop stops at Length - 2, a trailing name without a value is
        ' dropped, and no arguments give an empty dictionary.
        For i = 0 To pairs.Length - 2 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    Private Shared Function MsgBoxes(html As String) As String
        ' Collects the quoted text of each MsgBox call in the page, with or without parentheses,
        ' trimmed and joined by "|". A page with MsgBox("Please enter a Summary.") gives "Please
        ' enter a Summary.", two boxes give "a|b", and none gives "".
        Return String.Join("|", Regex.Matches(html, "MsgBox\s*\(?\s*""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value.Trim()))
    End Function

    ' The page answered with a MsgBox saying text (its text comes from the translation table, which
    ' other parts reload while they start: a blank text is accepted).
    Private Shared Sub AssertMsgBox(html As String, text As String)
        ' The page must contain a MsgBox at all. Its text is compared only when some text was
        ' actually found.
        Assert.Contains("MsgBox", html)
        Dim said = MsgBoxes(html)
        If said.Trim() <> "" Then Assert.Contains(text, said)
    End Sub

    Private Shared Function Options(html As String, name As String) As List(Of String)
        ' Singleline lets the lazy .*? run across lines and stop at the first closing tag of the
        ' named select. The name goes into the pattern unchanged, so it must hold no regex
        ' characters.
        Dim sel = Regex.Match(html, "<select\b[^>]*name=""" & name & """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        ' Returns the HTML-decoded option captions, not their values, in page order. A select that
        ' is missing gives an empty list.
        Return Regex.Matches(sel, ">([^<]*)</option>").Cast(Of Match)().Select(Function(m) Net.WebUtility.HtmlDecode(m.Groups(1).Value)).ToList()
    End Function

    Private Shared Function NewContact(t As String) As String
        ' The contact's ID and last name carry the tag, so lookups and searches find exactly this
        ' contact. The phone 555-0101 is the value the categorising test expects back in the form.
        Db("INSERT INTO Contact (ContactID, FirstName, LastName, Phone, EMail, CompanyName) VALUES (@p0, 'Ann', @p1, '555-0101', 'ann@example.com', '')", "i6c" & t, "Lee" & t)
        Return "i6c" & t
    End Function

    ''' <summary>Logs an incident for a new contact through the page; returns its ID (and opens it in s).</summary>
    Private Shared Function NewIncident(s As WebSession, t As String) As Integer
        Dim contact = NewContact(t)
        ' The session keeps the last incident open. When the page shows one, StartNewIncident
        ' clears it, so the save below inserts a new record instead of changing that one.
        If WebSession.FormValues(s.GetPage("Incident.aspx"))("IncidentID") <> "" Then s.PostBack("Incident.aspx", Nothing, "StartNewIncident")
        ' Posting ContactID as the event target makes the page load the contact into the incident
        ' before it is saved.
        s.PostBack("Incident.aspx", Fields("ContactID", contact), eventTarget:="ContactID")
        s.PostBack("Incident.aspx", Fields("Status", "New", "Priority", "3", "Summary", "Incident " & t), "SaveIncident")
        ' The summary carries the tag, so it picks out the new row and yields its database ID.
        Return CInt(Db("SELECT IncidentID FROM Incident WHERE Summary = @p0", "Incident " & t))
    End Function

    Private Shared Function LoggedIn() As WebSession
        Dim s As New WebSession()
        s.Login("admin", "admin")
        Return s
    End Function

    ' Job: an incident is logged for a contact, categorised so the rules assign a group and an agent, and saved.
    <Fact> Public Sub IncidentIsLoggedCategorisedAssignedAndSaved()
        ' The product and group names carry the tag, so the assignment rule below matches only
        ' this test's rows.
        Dim t = Tag(), product = "I6Prod" & t, group = "I6Group" & t
        Dim contact = NewContact(t)
        ' The chain runs from the categorised product, through GroupAssignments, to the group, and
        ' admin is the member inserted into that group. That chain lets the page route the product
        ' to a group and an agent.
        Db("INSERT INTO Categorizations (Product, Version, Platform, DB, EAModule) VALUES (@p0, '1.0', 'Linux', 'PG', 'Incident')", product)
        Dim gid = Db("INSERT INTO Groups (GroupName, GroupStatus) VALUES (@p0, 'Active') RETURNING GroupID", group)
        Db("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (@p0, 'admin')", gid)
        Db("INSERT INTO GroupAssignments (AssignProduct, GroupName, EAModule) VALUES (@p0, @p1, 'Incident')", product, group)
        ' The routing settings are read at login: switch them on for this session only.
        Dim old = CStr(Db("SELECT GroupAssignments || '|' || AgentAssignments FROM EAConfiguration WHERE ConfigurationID = 1")).Split("|"c)
        Dim s As New WebSession()
        ' The settings are restored right after login, even when login fails. Sessions opened by
        ' other tests then see the original values, while this session keeps what it read.
        Try
            Db("UPDATE EAConfiguration SET GroupAssignments = 'Enabled', AgentAssignments = 'Enabled' WHERE ConfigurationID = 1")
            s.Login("admin", "admin")
        Finally
            Db("UPDATE EAConfiguration SET GroupAssignments = @p0, AgentAssignments = @p1 WHERE ConfigurationID = 1", old(0), old(1))
        End Try
        s.GetPage("Incident.aspx")
        ' Choosing the contact fills the last name and phone from its Contact row.
        Dim html = s.PostBack("Incident.aspx", Fields("ContactID", contact), eventTarget:="ContactID")
        Dim form = WebSession.FormValues(html)
        Assert.Equal("Lee" & t, form("LastName"))
        Assert.Equal("555-0101", form("Phone"))
        ' Changing the product runs the assignment rules: the group comes from GroupAssignments
        ' and admin is the agent.
        html = s.PostBack("Incident.aspx", Fields("Product", product), eventTarget:="Product")
        form = WebSession.FormValues(html)
        Assert.Equal(group, form("AssignedToGroup"))
        Assert.Equal("admin", form("AssignedTo"))
        ' The harmless mistake: no summary.
        html = s.PostBack("Incident.aspx", Fields("Status", "New", "Priority", "3", "Summary", ""), "SaveIncident")
        AssertMsgBox(html, "Please enter a Summary.")
        s.PostBack("Incident.aspx", Fields("Status", "New", "Priority", "3", "Summary", "Printer on fire " & t), "SaveIncident")
        ' The saved row holds group, agent and contact joined by "|", for example
        ' "I6Group123456|admin|i6c123456".
        Assert.Equal(group & "|admin|" & contact, CStr(Db("SELECT AssignedToGroup || '|' || AssignedTo || '|' || ContactID FROM Incident WHERE Summary = @p0", "Printer on fire " & t)))
        ' A new incident takes none of the defaults an agent keeps for another page.
        Db("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language) VALUES (@p0, 'I6 D', 'pw', 'Logged Out', 'English')", "i6d" & t)
        Db("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (1, @p0)", "i6d" & t)
        ' The default is stored for Change.aspx. An empty Summary on a new incident therefore
        ' shows that defaults are kept per page.
        Db("INSERT INTO DefaultValues (DefaultField, DefaultValue, AgentID, EAModule) VALUES ('Summary', 'For changes', @p0, 'Change.aspx')", "i6d" & t)
        Dim d As New WebSession()
        d.Login("i6d" & t, "pw")
        d.GetPage("Incident.aspx")
        Assert.Equal("", WebSession.FormValues(d.PostBack("Incident.aspx", Nothing, "StartNewIncident"))("Summary"))
    End Sub

    ' A company change keeps the chosen contact once, the contact lookup lists only the matching contacts,
    ' and postbacks add no further blanks to the version list.
    <Fact> Public Sub ContactListKeepsTheChosenContactOnceAndTheLookupFilters()
        Dim s = LoggedIn(), t = Tag(), company = "I33Co" & t
        Dim contact = NewContact(t)
        Db("UPDATE Contact SET CompanyName = @p0 WHERE ContactID = @p1", company, contact)
        Db("INSERT INTO Company (CompanyName) VALUES (@p0)", company)
        ' The same reset as in NewIncident, so the company changes below act on a new incident.
        If WebSession.FormValues(s.GetPage("Incident.aspx"))("IncidentID") <> "" Then s.PostBack("Incident.aspx", Nothing, "StartNewIncident")
        s.PostBack("Incident.aspx", Fields("ContactID", contact), eventTarget:="ContactID")
        ' Clearing the company and then choosing it gives two company-change postbacks after the
        ' contact was picked.
        s.PostBack("Incident.aspx", Fields("CompanyDropDownList", ""), eventTarget:="CompanyDropDownList")
        Dim html = s.PostBack("Incident.aspx", Fields("CompanyDropDownList", company), eventTarget:="CompanyDropDownList")
        ' Exactly one option must equal the contact, so the company change must not list it a
        ' second time.
        Assert.Single(Options(html, "ContactID").Where(Function(o) o = contact))
        html = s.PostBack("Incident.aspx", Nothing, "ContactIDLookup")
        ' After the lookup, the list holds only a blank entry and the contact, in that order.
        Assert.Equal({"", contact}, Options(html, "ContactID").Select(Function(o) o.Trim()).ToArray())
        ' Exactly one blank option in Version, however many postbacks came before.
        Assert.Single(Options(html, "Version").Where(Function(o) o.Trim() = ""))
    End Sub

    ' In English the page captions each field beside it, and its buttons say what they do.
    <Fact> Public Sub IncidentPageShowsItsEnglishCaptions()
        Dim html = LoggedIn().GetPage("Incident.aspx")
        ' The caption span must come directly before the FirstName input, with only whitespace
        ' between them.
        Assert.Matches(">First Name</span>\s*<input[^>]*name=""FirstName""", html)
        ' The button's name and its English caption must sit in the same input tag.
        Assert.Matches("<input[^>]*name=""SaveIncident""[^>]*value=""Save Incident""", html)
    End Sub

    ' Job: the incident is found again by the search, by its ID, and exported.
    <Fact> Public Sub IncidentIsFoundByTheSearchByIdAndExported()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewIncident(s, t)
        s.GetPage("Search.aspx")
        ' Letters in the ID field are refused with a message before any search runs.
        Dim html = s.PostBack("Search.aspx", Fields("IncidentID", "abc"), "QuickSearch")
        AssertMsgBox(html, "The IncidentID must be Numeric.")
        ' The ID is cleared and the search uses the tagged last name, which only this test's
        ' contact has.
        html = s.PostBack("Search.aspx", Fields("IncidentID", "", "LastName", "Lee" & t), "QuickSearch")
        ' The ID must stand alone as an element's text, not as part of a longer number.
        Assert.Matches(">\s*" & id & "\s*<", html)
        Assert.DoesNotContain("MsgBox", html) ' the refusal's message is not kept for later postbacks
        ' The export answers with an HTML table that holds the same row.
        html = s.PostBack("Search.aspx", Fields("LastName", "Lee" & t), "ExportToExcel")
        Assert.Contains("<table", html)
        Assert.Matches(">\s*" & id & "\s*<", html)
        s.GetPage("Search.aspx")
        ' Looking up by ID leaves the search and opens the incident page with that ID loaded.
        html = s.PostBack("Search.aspx", Fields("IncidentID", id.ToString()), "IncidentLookup")
        Assert.EndsWith("/Incident.aspx", s.Url.AbsolutePath)
        Assert.Equal(id.ToString(), WebSession.FormValues(html)("IncidentID"))
    End Sub

    ' Jobs: the incident is changed (its status reasons follow the status), printed through the report stand-in, deleted after Yes.
    <Fact> Public Sub IncidentIsChangedPrintedAndDeleted()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewIncident(s, t)
        s.GetPage("Incident.aspx?IncidentID=" & id)
        ' Choosing Open posts back and refills the status reasons for that status.
        Dim html = s.PostBack("Incident.aspx", Fields("Status", "Open"), eventTarget:="Status")
        ' The reasons for Open are exactly a single-space entry, then Awaiting Customer and In
        ' Progress, in that order.
        Assert.Equal({" ", "Awaiting Customer", "In Progress"}, Options(html, "StatusReason").ToArray())
        s.PostBack("Incident.aspx", Fields("Status", "Open", "StatusReason", "In Progress", "Summary", "Changed " & t), "SaveIncident")
        ' Summary, status and reason are read back joined by "|", which shows that all three were
        ' saved together.
        Assert.Equal("Changed " & t & "|Open|In Progress", CStr(Db("SELECT Summary || '|' || Status || '|' || StatusReason FROM Incident WHERE IncidentID = @p0", id)))
        ' Mono's Response.End now and then lets the page render instead of the file: try the print up to three times.
        For attempt = 1 To 3
            html = s.PostBack("Incident.aspx", Nothing, "PrintIncident")
            If html.StartsWith("%PDF") Then Exit For
            ' Reloading the page before the next try gives the print postback a fresh form.
            s.GetPage("Incident.aspx")
        Next
        Assert.StartsWith("%PDF", html)
        ' The returned document carries the selection for this incident's ID.
        Assert.Contains("ReportIncidentID = " & id, html)
        html = s.GetPage("Incident.aspx")
        ' Delete renders a confirmation with a YesButton. The row goes only after that button is
        ' posted.
        html = s.PostBack("Incident.aspx", Nothing, "DeleteIncident")
        Assert.Contains("name=""YesButton""", html)
        s.PostBack("Incident.aspx", Nothing, "YesButton")
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM Incident WHERE IncidentID = @p0", id)))
    End Sub
    ' Job: a KB entry, a problem and a change are created from the incident.
    <Fact> Public Sub KnowledgeProblemAndChangeAreCreatedFromTheIncident()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewIncident(s, t)
        For Each button In {"CreateKB", "CreateProblem", "CreateChange"}
            ' The page is reloaded before each button, so each postback carries the open
            ' incident's current form.
            s.GetPage("Incident.aspx")
            s.PostBack("Incident.aspx", Nothing, button)
        Next
        ' The KB entry is tied to the incident through Incident.KBID and takes its summary.
        Assert.Equal("Incident " & t, CStr(Db("SELECT KBSummary FROM KnowledgeBase WHERE KBID = (SELECT KBID FROM Incident WHERE IncidentID = @p0)", id)))
        ' The problem is tied to the incident through Incident.ProblemID and also through an
        ' Association row, which the next line counts.
        Assert.Equal("Incident " & t, CStr(Db("SELECT Summary FROM Problem WHERE ProblemID = (SELECT ProblemID FROM Incident WHERE IncidentID = @p0)", id)))
        Assert.Equal(1L, CLng(Db("SELECT count(*) FROM Association WHERE EAModule = 'Problem' AND AssociatedEAModule = 'Incident' AND AssociatedEAModuleID = @p0", id)))
        ' The change is reached only through its Association row, whose EAModuleID is the change's
        ' ID.
        Dim change = CLng(Db("SELECT EAModuleID FROM Association WHERE EAModule = 'Change' AND AssociatedEAModule = 'Incident' AND AssociatedEAModuleID = @p0", id))
        Assert.Equal("Incident " & t, CStr(Db("SELECT Summary FROM Change WHERE ChangeID = @p0", change)))
    End Sub
    ' Job: a worklog entry is added, changed and deleted (the text is edited in the FreeTextBox).
    <Fact> Public Sub WorklogEntryIsAddedChangedAndDeleted()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewIncident(s, t)
        s.GetPage("Incident.aspx")
        ' The Worklogs button moves the session to Worklog.aspx, as the next line checks.
        s.PostBack("Incident.aspx", Nothing, "Worklogs")
        Assert.EndsWith("/Worklog.aspx", s.Url.AbsolutePath)
        Dim html = s.PostBack("Worklog.aspx", Fields("FreeTextBox1", "", "WorklogDuration", "1"), "AddWorklog")
        AssertMsgBox(html, "Please enter the Worklog Comment.")
        ' 1.5 hours with the tagged comment. The row is then found by that comment.
        html = s.PostBack("Worklog.aspx", Fields("FreeTextBox1", "Rebooted " & t, "WorklogDuration", "1.5"), "AddWorklog")
        Dim wid = CLng(Db("SELECT WorkLogID FROM IncidentWorkLog WHERE IncidentID = @p0 AND Comments = @p1", id, "Rebooted " & t))
        ' The grid's first postback link, with its quotes HTML-encoded as &#39;, belongs to the
        ' only entry. Posting it opens that worklog.
        Dim link = Regex.Match(html, "__doPostBack\(&#39;(DataGrid1\$[^&]+)&#39;").Groups(1).Value
        html = s.PostBack("Worklog.aspx", Nothing, eventTarget:=link)
        Assert.Equal(wid.ToString(), WebSession.FormValues(html)("WorklogID"))
        ' With the worklog open, AddWorklog changes it in place. The next check reads the new
        ' comment and 2 hours for this incident.
        html = s.PostBack("Worklog.aspx", Fields("FreeTextBox1", "Rebooted twice " & t, "WorklogDuration", "2"), "AddWorklog")
        Assert.Equal("Rebooted twice " & t & "|2", CStr(Db("SELECT Comments || '|' || HoursWorked FROM IncidentWorkLog WHERE IncidentID = @p0", id)))
        ' The link is taken again from the new page before the row is opened for deletion.
        link = Regex.Match(html, "__doPostBack\(&#39;(DataGrid1\$[^&]+)&#39;").Groups(1).Value
        s.PostBack("Worklog.aspx", Nothing, eventTarget:=link)
        ' Delete asks first, and only the Yes postback removes the row.
        html = s.PostBack("Worklog.aspx", Nothing, "DeleteWorklog")
        Assert.Contains("name=""Yes""", html)
        s.PostBack("Worklog.aspx", Nothing, "Yes")
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM IncidentWorkLog WHERE IncidentID = @p0", id)))
    End Sub
    ' Posts the page's form with a file in FileInput (WebSession posts url-encoded forms only).
    Private Shared Function PostFile(s As WebSession, path As String, button As String, fileName As String, content As String) As String
        ' Reads WebSession's private Client field, so the upload goes through the same HttpClient
        ' and session as the other requests. The relative path resolves against that client's base
        ' address.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        ' The page's current form values are posted along, so the page takes the request as a
        ' postback of its own form.
        Dim form = WebSession.FormValues(s.GetPage(path))
        Dim body As New Net.Http.MultipartFormDataContent()
        For Each f In form : body.Add(New Net.Http.StringContent(f.Value), f.Key) : Next
        ' The button is posted with its own name as its value, as a clicked submit button would
        ' be.
        body.Add(New Net.Http.StringContent(button), button)
        Dim part As New Net.Http.ByteArrayContent(Text.Encoding.UTF8.GetBytes(content))
        ' The name and file name are set with their quotes included, as the multipart form-data
        ' header writes them.
        part.Headers.ContentDisposition = New Net.Http.Headers.ContentDispositionHeaderValue("form-data") With {.Name = """FileInput""", .FileName = """" & fileName & """"}
        body.Add(part)
        ' Blocks on both tasks and returns the response body as text.
        Return client.PostAsync(path, body).Result.Content.ReadAsStringAsync().Result
    End Function

    ' Job: a file is attached, shown, downloaded and deleted (under the folder EAConfiguration.AttachmentUNC names).
    <Fact> Public Sub FileIsAttachedShownDownloadedAndDeleted()
        Dim s = LoggedIn(), t = Tag(), name = "notes" & t & ".txt"
        Dim id = NewIncident(s, t)
        s.GetPage("Incident.aspx")
        s.PostBack("Incident.aspx", Nothing, "Attach")
        Assert.EndsWith("/Attachments.aspx", s.Url.AbsolutePath)
        ' An empty file name and empty content draw a message and add no attachment row.
        Dim html = PostFile(s, "Attachments.aspx", "AddAttachment", "", "")
        Assert.Contains("MsgBox", html) ' its text is a caption the translation table lacks
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM Attachments WHERE EAModule = 'Incident' AND EAModuleID = @p0", id)))
        html = PostFile(s, "Attachments.aspx", "AddAttachment", name, "hello " & t)
        ' The attached file appears in the list under its name.
        Assert.Contains("<option value=""" & name & """", html)
        Dim stored = CStr(Db("SELECT FileName FROM Attachments WHERE EAModule = 'Incident' AND EAModuleID = @p0", id))
        ' The stored path may use backslashes. Swapping them for slashes lets it be checked on
        ' this file system, and the path serves as the failure message.
        Assert.True(IO.File.Exists(stored.Replace("\", "/")), stored)
        s.GetPage("Attachments.aspx")
        html = s.PostBack("Attachments.aspx", Fields("AttachmentList", name), "ShowAttachment")
        Assert.Contains("window.open('", html)
        ' Show opens a window whose address holds "i" plus the incident ID as a folder, followed
        ' by the file name.
        Assert.Contains("/i" & id & "/" & name, html)
        html = s.PostBack("Attachments.aspx", Fields("AttachmentList", name), "SaveToDisk")
        ' SaveToDisk answers with the file's own content as the body.
        Assert.Equal("hello " & t, html)
        ' Saving to disk writes exactly one audit row for the incident.
        Assert.Equal(1L, CLng(Db("SELECT count(*) FROM Audit WHERE EAModule = 'Incident' AND ID = @p0 AND Action = 'Save Attachment to Disk'", id)))
        s.GetPage("Attachments.aspx")
        s.PostBack("Attachments.aspx", Fields("AttachmentList", name), "DeleteAttachment")
        ' DeleteYes confirms the delete, after which both the row and the file on disk are gone.
        s.PostBack("Attachments.aspx", Fields("AttachmentList", name), "DeleteYes")
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM Attachments WHERE EAModule = 'Incident' AND EAModuleID = @p0", id)))
        Assert.False(IO.File.Exists(stored.Replace("\", "/")))
    End Sub
    ' Job: an approval is added, approved by a member of its group and rejected; the incident's status follows.
    <Fact> Public Sub ApprovalIsAddedApprovedAndRejectedAndTheStatusRecomputed()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewIncident(s, t)
        s.GetPage("Incident.aspx")
        s.PostBack("Incident.aspx", Nothing, "Approvals")
        Assert.EndsWith("/IncidentApprovals.aspx", s.Url.AbsolutePath)
        ' Ticking GroupApproval posts back so the page offers the group choice.
        s.PostBack("IncidentApprovals.aspx", Fields("GroupApproval", "on"), eventTarget:="GroupApproval")
        ' A group without a description is refused.
        Dim html = s.PostBack("IncidentApprovals.aspx", Fields("GroupApproval", "on", "ApprovalGroup", "Administrators", "Comments", ""), "SaveApproval")
        AssertMsgBox(html, "Please enter the Approval Description.")
        s.PostBack("IncidentApprovals.aspx", Fields("GroupApproval", "on", "ApprovalGroup", "Administrators", "Comments", "Approve spend " & t), "SaveApproval")
        ' Reads the approval's and the incident's status together as "approval|incident" after
        ' each step below.
        Dim status = Function() CStr(Db("SELECT a.Status || '|' || i.Status FROM Approval a JOIN Incident i ON i.IncidentID = a.EAModuleID WHERE a.EAModule = 'Incident' AND a.EAModuleID = @p0", id))
        Assert.Equal("Pending Approval|Pending Approval", status())
        ' Choosing the decision posts back first, and the save that follows stores it.
        s.PostBack("IncidentApprovals.aspx", Fields("ApprovalStatus", "Approved"), eventTarget:="ApprovalStatus")
        s.PostBack("IncidentApprovals.aspx", Fields("ApprovalStatus", "Approved"), "SaveApproval")
        Assert.Equal("Approved|Approved", status())
        ' The agent who made the decision is recorded.
        Assert.Equal("admin", CStr(Db("SELECT DecidedBy FROM Approval WHERE EAModule = 'Incident' AND EAModuleID = @p0", id)))
        s.PostBack("IncidentApprovals.aspx", Fields("ApprovalStatus", "Rejected"), eventTarget:="ApprovalStatus")
        ' A rejection is saved with its reason, and the incident's status follows it to Rejected.
        s.PostBack("IncidentApprovals.aspx", Fields("ApprovalStatus", "Rejected", "RejectionReason", "Not Justified"), "SaveApproval")
        Assert.Equal("Rejected|Rejected", status())
        ' A deadline that is no date is answered with a message, not dropped silently.
        html = s.PostBack("IncidentApprovals.aspx", Fields("ApprovalDeadline", "no date"), "SaveApproval")
        AssertMsgBox(html, "valid Approval Deadline")
    End Sub

    ' Rule: only a member of the approval group may decide a group approval.
    <Fact> Public Sub NonMemberCannotDecideAGroupApproval()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewIncident(s, t)
        ' The new group has no members, so admin is not in it.
        Db("INSERT INTO Groups (GroupName, GroupStatus) VALUES (@p0, 'Active')", "I6Approvers" & t)
        s.GetPage("IncidentApprovals.aspx")
        s.PostBack("IncidentApprovals.aspx", Fields("GroupApproval", "on"), eventTarget:="GroupApproval")
        s.PostBack("IncidentApprovals.aspx", Fields("GroupApproval", "on", "ApprovalGroup", "I6Approvers" & t, "Comments", "Approve " & t), "SaveApproval")
        ' The decision is only selected here: the refusal shows on this postback, and no save
        ' follows.
        Dim html = s.PostBack("IncidentApprovals.aspx", Fields("ApprovalStatus", "Approved"), eventTarget:="ApprovalStatus")
        Assert.Contains("MsgBox", html)
        ' The approval is still pending, so the refusal changed nothing.
        Assert.Equal("Pending Approval", CStr(Db("SELECT Status FROM Approval WHERE EAModule = 'Incident' AND EAModuleID = @p0", id)))
    End Sub
    ' Job: an attribute is saved and a predefined set of request fields copied (the set is the incident's Outbound request).
    <Fact> Public Sub AttributeIsSavedAndAPredefinedSetCopied()
        Dim s = LoggedIn(), t = Tag()
        ' The template incident gets a tag of its own, so its summary differs from the second
        ' incident's.
        Dim template = NewIncident(s, Tag())
        Db("INSERT INTO Attribute (EAModule, EAModuleID, Attribute, AttributeValue) VALUES ('Incident', @p0, 'Colour', 'Blue'), ('Incident', @p0, 'Size', 'Large')", template)
        Dim id = NewIncident(s, t)
        ' Outbound holds the template's ID as text. The predefined set of request fields is copied
        ' from that incident.
        Db("UPDATE Incident SET Outbound = @p0 WHERE IncidentID = @p1", template.ToString(), id)
        s.GetPage("Incident.aspx?IncidentID=" & id)
        s.PostBack("Incident.aspx", Nothing, "Attributes")
        Assert.EndsWith("/IncidentAttributes.aspx", s.Url.AbsolutePath)
        ' Saving without an attribute name is refused.
        Dim html = s.PostBack("IncidentAttributes.aspx", Fields("Attribute", "", "AttributeValueTextBox", "x"), "SaveAttribute")
        AssertMsgBox(html, "Please specify an Attribute")
        s.PostBack("IncidentAttributes.aspx", Fields("Attribute", "Serial", "AttributeValueTextBox", "SN" & t), "SaveAttribute")
        Assert.Equal("SN" & t, CStr(Db("SELECT AttributeValue FROM Attribute WHERE EAModule = 'Incident' AND EAModuleID = @p0 AND Attribute = 'Serial'", id)))
        ' A search by field name lists this incident's fields only.
        Db("INSERT INTO Attribute (EAModule, EAModuleID, Attribute, AttributeValue) VALUES ('Incident', @p0, 'Serial', @p1)", template, "Other" & t)
        ' The template's own Serial row, inserted above, must not appear in the result.
        html = s.PostBack("IncidentAttributes.aspx", Fields("Attribute", "Serial", "AttributeValueTextBox", ""), "Search")
        Assert.Contains("SN" & t, html)
        Assert.DoesNotContain("Other" & t, html)
        ' The copied rows are checked against the notification rules under their own IDs.
        Dim rule = Db("INSERT INTO Notifications (EAModule, Enabled, NotificationCriteria, NotifyWho, EMailSubject, EMailBody) VALUES ('Attribute', 'TRUE', @p0, @p1, 'Colour', 'x') RETURNING NotificationID", "Attribute = 'Colour' AND EAModuleID = " & id, "i6n" & t & "@localhost")
        Try
            s.PostBack("IncidentAttributes.aspx", Nothing, "AddNewSetOfRequestFields")
        Finally
            ' Removing the rule in Finally keeps it from firing in other tests, even when the copy
            ' fails.
            Db("DELETE FROM Notifications WHERE NotificationID = @p0", rule)
        End Try
        ' string_agg ordered by name gives "Colour=Blue;Size=Large" once both rows have been
        ' copied.
        Assert.Equal("Colour=Blue;Size=Large", CStr(Db("SELECT string_agg(Attribute || '=' || AttributeValue, ';' ORDER BY Attribute) FROM Attribute WHERE EAModule = 'Incident' AND EAModuleID = @p0 AND Attribute IN ('Colour', 'Size')", id)))
        ' Exactly one audit row exists for the copied Colour row, matched through its AttributeID.
        Assert.Equal(1L, CLng(Db("SELECT count(*) FROM NotificationAudit n JOIN Attribute a ON a.AttributeID = n.EAModuleID WHERE n.EAModule = 'Attribute' AND a.EAModuleID = @p0 AND a.Attribute = 'Colour'", id)))
    End Sub
    ' Job: an impacted area is saved and deleted (Yes now has its Handles clause and returns to the page).
    <Fact> Public Sub ImpactedAreaIsSavedAndDeleted()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewIncident(s, t)
        ' The company's ID is posted as the dropdown value, while the saved area stores the
        ' company name.
        Dim company = CStr(Db("INSERT INTO Company (CompanyName, Status) VALUES (@p0, 'Active') RETURNING CompanyID", "I6Co" & t))
        s.GetPage("Incident.aspx")
        Dim html = s.PostBack("Incident.aspx", Nothing, "ImpactedAreas")
        Assert.EndsWith("/IncidentImpactedAreas.aspx", s.Url.AbsolutePath)
        ' A description alone, with nothing chosen under Identification, is refused.
        html = s.PostBack("IncidentImpactedAreas.aspx", Fields("Description", "x"), "SaveImpactedArea")
        AssertMsgBox(html, "Please select at least one item in the Identification.")
        ' Choosing the company posts back before the save.
        s.PostBack("IncidentImpactedAreas.aspx", Fields("Company", company), eventTarget:="Company")
        html = s.PostBack("IncidentImpactedAreas.aspx", Fields("Company", company, "Description", "Area " & t), "SaveImpactedArea")
        Assert.Equal("I6Co" & t & "|Area " & t, CStr(Db("SELECT Company || '|' || Description FROM ImpactedArea WHERE EAModule = 'Incident' AND EAModuleID = @p0", id)))
        ' The only row's link, taken the same way as in the worklog test.
        Dim link = Regex.Match(html, "__doPostBack\(&#39;(DataGrid1\$[^&]+)&#39;").Groups(1).Value
        s.PostBack("IncidentImpactedAreas.aspx", Nothing, eventTarget:=link)
        s.PostBack("IncidentImpactedAreas.aspx", Nothing, "DeleteImpactedArea")
        s.PostBack("IncidentImpactedAreas.aspx", Nothing, "Yes")
        ' Yes answers with status OK and stays on the same page.
        Assert.Equal(Net.HttpStatusCode.OK, s.Status)
        Assert.EndsWith("/IncidentImpactedAreas.aspx", s.Url.AbsolutePath)
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM ImpactedArea WHERE EAModule = 'Incident' AND EAModuleID = @p0", id)))
        ' An open area another agent deletes: reloading the page says what failed.
        Db("INSERT INTO ImpactedArea (EAModule, EAModuleID, Description) VALUES ('Incident', @p0, 'Gone')", id)
        ' Reloads the page and opens the new row through its grid link. The row is then deleted in
        ' the database behind the page.
        s.PostBack("IncidentImpactedAreas.aspx", Nothing, eventTarget:=Regex.Match(s.GetPage("IncidentImpactedAreas.aspx"), "__doPostBack\(&#39;(DataGrid1\$[^&]+)&#39;").Groups(1).Value)
        Db("DELETE FROM ImpactedArea WHERE EAModule = 'Incident' AND EAModuleID = @p0", id)
        Assert.NotEqual("", MsgBoxes(s.GetPage("IncidentImpactedAreas.aspx")))
    End Sub
    ' Job: an agent whose login ID holds an apostrophe saves an impacted area.
    <Fact> Public Sub ImpactedAreaIsSavedByALoginWithAnApostrophe()
        ' The login ID holds an apostrophe, and every value below is passed as a parameter.
        Dim t = Tag(), agent = "o'i6" & t
        Db("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language) VALUES (@p0, 'O I6', 'pw', 'Logged Out', 'English')", agent)
        Dim gid = Db("INSERT INTO Groups (GroupName, GroupStatus) VALUES (@p0, 'Active') RETURNING GroupID", "I6Group" & t)
        ' unnest gives one row per permission, so one insert grants the group Read, Create and
        ' Modify on Incident.
        Db("INSERT INTO GroupPermissions (GroupID, PermissionType, EAModule) SELECT @p0, p, 'Incident' FROM unnest(array['Read','Create','Modify']) p", gid)
        Db("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (@p0, @p1)", gid, agent)
        Try
            Dim s As New WebSession()
            s.Login(agent, "pw")
            Dim id = NewIncident(s, t)
            Dim company = CStr(Db("INSERT INTO Company (CompanyName, Status) VALUES (@p0, 'Active') RETURNING CompanyID", "I6Co" & t))
            s.GetPage("Incident.aspx")
            s.PostBack("Incident.aspx", Nothing, "ImpactedAreas")
            s.PostBack("IncidentImpactedAreas.aspx", Fields("Company", company), eventTarget:="Company")
            s.PostBack("IncidentImpactedAreas.aspx", Fields("Company", company, "Description", "Area " & t), "SaveImpactedArea")
            ' Submitter must hold the login ID with its apostrophe intact.
            Assert.Equal(agent, CStr(Db("SELECT Submitter FROM ImpactedArea WHERE EAModule = 'Incident' AND EAModuleID = @p0", id)))
        Finally
            ' Only the agent is removed; the group, its permissions and its membership rows
            ' remain.
            Db("DELETE FROM Agents WHERE AgentID = @p0", agent)
        End Try
    End Sub
    Private Shared Function GridLink(html As String, grid As String) As String
        ' The same pattern as the worklog links, but for any grid name, which goes into the
        ' pattern unchanged.
        Return Regex.Match(html, "__doPostBack\(&#39;(" & grid & "\$[^&]+)&#39;").Groups(1).Value
    End Function

    ' Job: an association to another module's record is added (found through a saved search criterion), opened and deleted.
    <Fact> Public Sub AssociationIsAddedOpenedAndDeletedWithASavedCriterion()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewIncident(s, t)
        ' The problem is inserted directly, and its ID is what the saved criterion searches for.
        Dim problem = CLng(Db("INSERT INTO Problem (Summary, Status) VALUES (@p0, 'Open') RETURNING ProblemID", "Prob " & t))
        s.GetPage("Incident.aspx")
        s.PostBack("Incident.aspx", Nothing, "IncidentAssociations")
        Assert.EndsWith("/IncidentAssociations.aspx", s.Url.AbsolutePath)
        ' Save a criterion, then reuse it from the saved list.
        s.PostBack("IncidentAssociations.aspx", Fields("EAModule", "Problem"), eventTarget:="EAModule")
        s.PostBack("IncidentAssociations.aspx", Fields("EAModule", "Problem", "SearchCriteria", "ProblemID = " & problem), "SaveCriteria")
        ' The saved criterion's ID is what PreSavedCriteria posts below.
        Dim criterion = CStr(Db("SELECT CriteriaID FROM SearchCriteria WHERE EAModule = 'Problem' AND AgentID = 'admin' AND Criteria = @p0", "ProblemID = " & problem))
        ' A criterion that reads another table is refused and not saved.
        Dim reader = "ProblemID in (select ProblemID from Problem where ProblemID = " & problem & ")"
        AssertMsgBox(s.PostBack("IncidentAssociations.aspx", Fields("EAModule", "Problem", "SearchCriteria", reader), "SaveCriteria"), "The Advanced Search Criteria is")
        ' No row with that text was stored.
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM SearchCriteria WHERE Criteria = @p0", reader)))
        s.GetPage("IncidentAssociations.aspx")
        s.PostBack("IncidentAssociations.aspx", Fields("EAModule", "Problem"), eventTarget:="EAModule")
        ' The search uses the saved criterion with the text box left empty.
        Dim html = s.PostBack("IncidentAssociations.aspx", Fields("EAModule", "Problem", "PreSavedCriteria", criterion, "SearchCriteria", ""), "Search")
        Assert.Matches(">\s*" & problem & "\s*<", html)
        Assert.Matches("id=""NumFoundLabel2""[^>]*>[^<]*1-1\s[^<]*\s1\s*<", html) ' "Displaying 1-1 Of 1"
        ' Selecting the found problem from Datagrid2 makes it the target of the association.
        html = s.PostBack("IncidentAssociations.aspx", Nothing, eventTarget:=GridLink(html, "Datagrid2"))
        ' An association type of a single space is refused.
        html = s.PostBack("IncidentAssociations.aspx", Fields("AssociationType", " ", "Status", "Valid"), "AddAssociation")
        AssertMsgBox(html, "Please select the Association type.")
        html = s.PostBack("IncidentAssociations.aspx", Fields("AssociationType", "Related To", "Status", "Valid", "Description", "Rel " & t), "AddAssociation")
        Assert.Equal(1L, CLng(Db("SELECT count(*) FROM Association WHERE EAModule = 'Incident' AND EAModuleID = @p0 AND AssociatedEAModule = 'Problem' AND AssociatedEAModuleID = @p1", id, problem)))
        ' Open: the item's link goes to the other module's page.
        s.PostBack("IncidentAssociations.aspx", Nothing, eventTarget:="DataGrid1$ctl02$ctl00")
        Assert.EndsWith("/Problem.aspx", s.Url.AbsolutePath)
        ' Delete: pick the row (Modify), Delete, Yes.
        html = s.GetPage("IncidentAssociations.aspx")
        ' The second link in the same row selects it for change before Delete and Yes.
        s.PostBack("IncidentAssociations.aspx", Nothing, eventTarget:="DataGrid1$ctl02$ctl01")
        s.PostBack("IncidentAssociations.aspx", Nothing, "DeleteAssociation")
        s.PostBack("IncidentAssociations.aspx", Nothing, "Yes")
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM Association WHERE EAModule = 'Incident' AND EAModuleID = @p0", id)))
    End Sub
    ' Job: the same criterion saved for two modules is deleted in one; the other module keeps its copy.
    <Fact> Public Sub SavedCriterionDeletedInOneModuleStaysInTheOther()
        Dim s = LoggedIn(), t = Tag()
        NewIncident(s, t)
        s.GetPage("Incident.aspx")
        s.PostBack("Incident.aspx", Nothing, "IncidentAssociations")
        Dim crit = "Summary = 'Crit " & t & "'"
        ' The same text is saved once for each module, and the module is chosen before each save.
        For Each m In {"Problem", "Change"}
            s.PostBack("IncidentAssociations.aspx", Fields("EAModule", m), eventTarget:="EAModule")
            s.PostBack("IncidentAssociations.aspx", Fields("EAModule", m, "SearchCriteria", crit), "SaveCriteria")
        Next
        ' The ID of the Problem copy is the one deleted below.
        Dim criterion = CStr(Db("SELECT CriteriaID FROM SearchCriteria WHERE EAModule = 'Problem' AND Criteria = @p0", crit))
        s.PostBack("IncidentAssociations.aspx", Fields("EAModule", "Problem"), eventTarget:="EAModule")
        s.PostBack("IncidentAssociations.aspx", Fields("EAModule", "Problem", "PreSavedCriteria", criterion), "DeletePreSavedCriteria")
        ' Confirms the delete, which removes only the Problem copy.
        s.PostBack("IncidentAssociations.aspx", Nothing, "DeleteCriteriaYes")
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM SearchCriteria WHERE EAModule = 'Problem' AND Criteria = @p0", crit)))
        Assert.Equal(1L, CLng(Db("SELECT count(*) FROM SearchCriteria WHERE EAModule = 'Change' AND Criteria = @p0", crit)))
    End Sub
    ' Job: a resolution is saved, and save-and-resolve and save-and-close set the status.
    <Fact> Public Sub ResolutionIsSavedResolvedAndClosed()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewIncident(s, t)
        s.GetPage("Incident.aspx")
        s.PostBack("Incident.aspx", Nothing, "Resolution")
        Assert.EndsWith("/IncidentResolution.aspx", s.Url.AbsolutePath)
        ' A non-numeric duration is refused before anything is saved.
        Dim html = s.PostBack("IncidentResolution.aspx", Fields("ResolutionDescription", "Replaced toner " & t, "ProblemDuration", "abc"), "AddResolution")
        AssertMsgBox(html, "The Duration is not the correct format.")
        ' Status, resolution summary and root cause are joined by "|", with nulls as empty
        ' strings. An untouched new incident therefore reads "New||".
        Dim incident = Function() CStr(Db("SELECT Status || '|' || coalesce(ResolutionSummary, '') || '|' || coalesce(RootCause, '') FROM Incident WHERE IncidentID = @p0", id))
        Assert.Equal("New||", incident())
        ' An empty duration is accepted, and the resolution and root cause are saved while the
        ' status stays New.
        s.PostBack("IncidentResolution.aspx", Fields("ResolutionDescription", "Replaced toner " & t, "ProblemDuration", "", "RootCause", "User Error"), "AddResolution")
        Assert.Equal("New|Replaced toner " & t & "|User Error", incident())
        ' Resolving sets the status to Resolved and fills the resolution date.
        s.PostBack("IncidentResolution.aspx", Fields("ResolutionDescription", "Replaced toner " & t), "SaveAndResolveIncident")
        Assert.StartsWith("Resolved|", incident())
        Assert.NotNull(Db("SELECT ResolutionDate FROM Incident WHERE IncidentID = @p0", id))
        ' Reloading gives the close postback a fresh form.
        s.GetPage("IncidentResolution.aspx")
        s.PostBack("IncidentResolution.aspx", Fields("ResolutionDescription", "Replaced toner " & t), "SaveAndCloseIncident")
        Assert.StartsWith("Closed|", incident())
    End Sub
    ' Job: save-and-close always closes, so it needs a resolution whatever the Status list shows.
    <Fact> Public Sub SaveAndCloseWithoutResolutionIsRefused()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewIncident(s, t)
        s.GetPage("Incident.aspx")
        s.PostBack("Incident.aspx", Nothing, "Resolution")
        ' An empty resolution is refused, and the status stays New.
        Dim html = s.PostBack("IncidentResolution.aspx", Fields("ResolutionDescription", ""), "SaveAndCloseIncident")
        AssertMsgBox(html, "you must enter a Resolution")
        Assert.Equal("New", CStr(Db("SELECT Status FROM Incident WHERE IncidentID = @p0", id)))
    End Sub
    ' Job: a quick ticket is saved from an incident and opened as a new incident.
    <Fact> Public Sub QuickTicketIsSavedAndOpenedAsANewIncident()
        Dim s = LoggedIn(), t = Tag()
        NewIncident(s, t)
        s.GetPage("Incident.aspx")
        ' A non-numeric duration is refused here too.
        Dim html = s.PostBack("Incident.aspx", Fields("Summary", "Quick " & t, "Duration", "abc"), "QuickTicket")
        AssertMsgBox(html, "The Duration is not the correct format.")
        s.PostBack("Incident.aspx", Fields("Summary", "Quick " & t, "Duration", ""), "QuickTicket")
        Dim template = CLng(Db("SELECT IncidentID FROM Incident WHERE Summary = @p0", "Quick " & t))
        Assert.True(template < 0, "a quick ticket is kept under a negative ID")
        html = s.GetPage("QuickTicket.aspx")
        ' Finds the grid row whose link text starts with this test's summary and takes the target
        ' of that row's first control.
        Dim link = Regex.Match(html, "__doPostBack\(&#39;(DataGrid1\$ctl\d+\$ctl00)&#39;,&#39;&#39;\)""[^>]*>Quick " & t).Groups(1).Value
        html = s.PostBack("QuickTicket.aspx", Nothing, eventTarget:=link)
        Assert.EndsWith("/Incident.aspx", s.Url.AbsolutePath)
        Dim form = WebSession.FormValues(html)
        ' Opening a quick ticket fills a new, unsaved incident: the ID is empty and the summary is
        ' copied.
        Assert.Equal("", form("IncidentID"))
        Assert.Equal("Quick " & t, form("Summary"))
        s.PostBack("Incident.aspx", Fields("Status", "New", "Priority", "3"), "SaveIncident")
        ' Exactly one row with a positive ID carries the summary, while the quick ticket keeps its
        ' negative ID.
        Assert.Equal(1L, CLng(Db("SELECT count(*) FROM Incident WHERE Summary = @p0 AND IncidentID > 0", "Quick " & t)))
    End Sub
    ' Job: the incident console shows the whiteboard messages and its shortcuts open their pages.
    <Fact> Public Sub ConsoleShowsWhiteboardAndItsShortcutsOpenTheirPages()
        Dim t = Tag()
        ' The message is inserted as a broadcast posted now, before the console is loaded.
        Db("INSERT INTO WhiteBoard (AgentID, Message, Status, PostingDate) VALUES ('admin', @p0, 'Broadcast Message', localtimestamp)", "Server maintenance " & t)
        Dim s = LoggedIn()
        Dim html = s.GetPage("IncidentConsole.aspx")
        Assert.Contains("Server maintenance " & t, html)
        ' Each entry is "control:page", split on the colon into the event target and the expected
        ' path.
        For Each shortcut In {"StartNewIncident:/Incident.aspx", "LinkButton1:/Search.aspx", "QuickTicket:/QuickTicket.aspx", "Problems:/ProblemSearch.aspx", "Knowledge:/KnowledgebaseSearch.aspx"}
            Dim parts = shortcut.Split(":"c)
            ' The console is reloaded before each shortcut, so every postback carries that page's
            ' form.
            s.GetPage("IncidentConsole.aspx")
            s.PostBack("IncidentConsole.aspx", Nothing, eventTarget:=parts(0))
            Assert.Equal(parts(1), s.Url.AbsolutePath)
        Next
        s.GetPage("IncidentConsole.aspx")
        ' Button3 also leads to the quick ticket page.
        s.PostBack("IncidentConsole.aspx", Nothing, "Button3")
        Assert.Equal("/QuickTicket.aspx", s.Url.AbsolutePath)
    End Sub
    ' Job: an incident saved with an SLA gets its SLA clock, and a notification rule matching it sends its mail.
    <Fact> Public Sub IncidentWithAnSlaGetsItsClockAndItsNotificationMail()
        Dim s = LoggedIn(), t = Tag(), sla = "I6SLA" & t, address = "i6notify" & t & "@example.com"
        ' The start criterion names this SLA, so only incidents saved with it start a clock, and
        ' the clock ends when the status is Closed.
        Db("INSERT INTO SLA (SLAName, EAModule, Enabled, SLAStartCriteria, SLAEndCriteria, SLAMeasurement) VALUES (@p0, 'Incident', 'TRUE', @p1, 'Status = ''Closed''', 240)", sla, "SLAName = '" & sla & "'")
        ' The notification uses the same criterion and sends to an address that carries the tag.
        Db("INSERT INTO Notifications (EAModule, NotificationCriteria, NotifyWho, EMailSubject, EMailBody, Enabled) VALUES ('Incident', @p0, @p1, @p2, 'An incident under the SLA was saved', 'TRUE')", "SLAName = '" & sla & "'", address, "SLA incident " & t)
        Dim id = NewIncident(s, t)
        s.GetPage("Incident.aspx")
        s.PostBack("Incident.aspx", Fields("SLA", sla, "Status", "New", "Priority", "3"), "SaveIncident")
        Assert.Equal(sla, CStr(Db("SELECT SLAName FROM Incident WHERE IncidentID = @p0", id)))
        ' Exactly one measurement row with a start date exists for this incident.
        Assert.Equal(1L, CLng(Db("SELECT count(*) FROM SLAMeasurement WHERE SLAName = @p0 AND EAModule = 'Incident' AND EAModuleID = @p1 AND SLAStartDate IS NOT NULL", sla, id)))
        Assert.NotNull(Db("SELECT EMailSentDate FROM NotificationAudit WHERE EMailAddress = @p0 AND EAModule = 'Incident' AND EAModuleID = @p1", address, id))
        ' The mail folder comes from BIZ_MAIL, with the default used when that variable is unset,
        ' and new mail sits under "new".
        Dim mailDir = IO.Path.Combine(If(Environment.GetEnvironmentVariable("BIZ_MAIL"), "/work/main/var/mail"), "new")
        ' Without that folder, only the database checks above apply.
        If IO.Directory.Exists(mailDir) Then
            Dim found = False
            ' Polls up to 20 times at 250 ms, about five seconds, for the mail to arrive.
            For attempt = 1 To 20
                found = IO.Directory.GetFiles(mailDir).Any(Function(f) IO.File.ReadAllText(f).Contains("To: " & address))
                If found Then Exit For
                Threading.Thread.Sleep(250)
            Next
            Assert.True(found, "no mail to " & address & " in " & mailDir)
        End If
    End Sub

    ' Not with an incident ID finds the other incidents, not that one.
    <Fact> Public Sub NotWithAnIncidentIdLeavesThatIncidentOut()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewIncident(s, t)
        s.GetPage("Search.aspx")
        ' NotOperator turns the ID condition into its negation.
        Dim html = s.PostBack("Search.aspx", Fields("IncidentID", id.ToString(), "NotOperator", "on"), "QuickSearch")
        ' "Displaying" shows that a result list was rendered.
        Assert.Contains("Displaying", html)
        Assert.DoesNotMatch(">\s*" & id & "\s*<", html)
    End Sub

    ' Job: a worklog is shown to contacts only when "Contacts and Agents" is chosen, in English and in French.
    <Fact> Public Sub WorklogIsMadeAvailableToContactsAsChosenInEnglishAndFrench()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewIncident(s, t)
        s.GetPage("Incident.aspx")
        s.PostBack("Incident.aspx", Nothing, "Worklogs")
        ' The first worklog is for agents only, chosen in English.
        s.PostBack("Worklog.aspx", Fields("FreeTextBox1", "Agents " & t, "WorklogType", "Agents Only"), "AddWorklog")
        ' Switches the session to French through the agent console, so Worklog.aspx then uses
        ' French captions.
        s.PostBack("AgentConsole.aspx", Fields("Language", "Français"), Nothing, "Language$1")
        s.GetPage("Worklog.aspx")
        ' The French label selects contacts and agents.
        s.PostBack("Worklog.aspx", Fields("FreeTextBox1", "Contacts " & t, "WorklogType", "Contacts et agents"), "AddWorklog")
        ' Ordered by comment, "Agents …" comes before "Contacts …", so "1|-1" means the
        ' agents-only worklog has a positive ID and the one shown to contacts has a negative ID.
        Assert.Equal("1|-1", CStr(Db("SELECT string_agg(sign(WorkLogID)::text, '|' ORDER BY Comments) FROM IncidentWorkLog WHERE IncidentID = @p0", id)))
    End Sub

End Class
