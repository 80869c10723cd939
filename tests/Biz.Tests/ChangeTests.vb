Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Changes and tasks, their tabs, the change console, change and task search, risk levels.</summary>
Public Class ChangeTests

#Region " Helpers "

    ''' <summary>
    ''' Finds the first input tag carrying this exact name, in any attribute position, and returns
    ''' its HTML-decoded value. It returns "" when there is no such tag or the tag has no value
    ''' attribute, so a value written as a&amp;amp;b comes back as a&amp;b.
    ''' </summary>
    Private Shared Function Field(html As String, name As String) As String
        ' Regex.Escape keeps names such as RequestType$1 literal, so the $ and other pattern
        ' characters are not read as regex syntax.
        Dim tag = Regex.Match(html, "<input\b[^>]*\bname=""" & Regex.Escape(name) & """[^>]*>").Value
        ' Only a double-quoted value attribute is recognised. A value holding a literal double
        ' quote stops at that quote.
        Dim m = Regex.Match(tag, "\bvalue=""([^""]*)""")
        Return If(m.Success, Net.WebUtility.HtmlDecode(m.Groups(1).Value), "")
    End Function

    ''' <summary>
    ''' Returns the visible texts, not the value attributes, of the options in the first select with
    ''' this name. Callers that need an option's value read it separately with their own regex.
    ''' </summary>
    Private Shared Function Options(html As String, name As String) As List(Of String)
        ' Singleline lets .*? run across line breaks, and the lazy match stops at the first
        ' </select>. When no select matches, Groups(1).Value is "", so the result is an empty list
        ' rather than an error.
        Dim m = Regex.Match(html, "<select\b[^>]*\bname=""" & Regex.Escape(name) & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
        ' Captures only the plain text between an option's > and </option>. An option whose text
        ' contains markup is not listed.
        Return Regex.Matches(m.Groups(1).Value, ">([^<]*)</option>").Cast(Of Match)().Select(Function(o) Net.WebUtility.HtmlDecode(o.Groups(1).Value)).ToList()
    End Function

    ''' <summary>The text of the page's MsgBox, "" when none.</summary>
    Private Shared Function Message(html As String) As String
        ' Takes the text between the first pair of double quotes after MsgBox and trims it. A
        ' message with an embedded quote is cut at that quote, and a page without MsgBox gives "".
        Return Regex.Match(html, "MsgBox\s+""\s*([^""]*)""").Groups(1).Value.Trim()
    End Function

    ''' <summary>The first value of a query as text, "" for NULL or no row.</summary>
    Private Shared Function Scalar(sql As String, ParamArray args() As Object) As String
        ' Both Nothing (no row) and DBNull collapse to "", so tests assert "" for a cleared column
        ' and for a missing row alike. Numbers come back as text, for example a count of zero as
        ' "0".
        Dim v = WebSession.DbScalar(sql, args)
        Return If(v Is Nothing OrElse IsDBNull(v), "", CStr(v))
    End Function

    ''' <summary>
    ''' A logged-in session that, like a browser, sends a Referer (the tab pages read
    ''' Request.UrlReferrer on first load).
    ''' The tests log in as their own agent, a member of Administrators, so that other parts' tests
    ''' logging admin out do not end these sessions.
    ''' </summary>
    Private Const Agent As String = "i8agent"

    ''' <summary>
    ''' Makes sure the test agent exists and belongs to Administrators, then tries up to three fresh
    ''' logins. Every test starts from the session this returns.
    ''' </summary>
    Private Shared Function LoggedIn() As WebSession
        ' INSERT ... SELECT ... WHERE NOT EXISTS is a no-op when the agent row is already there,
        ' so reruns reuse it. The password written here must match the one given to Login below.
        WebSession.DbScalar("INSERT INTO Agents (AgentID, AgentPassword, Name, FirstName, LastName, Language, EMailAddress) " &
            "SELECT @p0, 'i8pass', 'I8 Agent', 'I8', 'Agent', 'English', 'i8agent@example.com' WHERE NOT EXISTS (SELECT 1 FROM Agents WHERE AgentID = @p0)", Agent)
        ' ON CONFLICT DO NOTHING skips the insert when it would break a unique constraint, so
        ' repeated runs do not fail. If no group named Administrators exists, the SELECT yields no
        ' row and nothing is added.
        WebSession.DbScalar("INSERT INTO GroupMembers (GroupID, AgentID) SELECT GroupID, @p0 FROM Groups WHERE GroupName = 'Administrators' ON CONFLICT DO NOTHING", Agent)
        ' Mono's fastcgi host now and then answers the login's redirect with a 500 ("Unable to reset
        ' abort because no abort was requested") and the session keeps nothing: log in afresh then.
        For attempt = 1 To 3
            ' A new WebSession per attempt means a failed attempt's cookies and state are not
            ' carried into the next one.
            Dim s As New WebSession()
            ' WebSession exposes its HttpClient only as the non-public instance field Client, so
            ' it is read by reflection. If that field were renamed, GetField would return Nothing
            ' and the GetValue call would throw.
            Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
            ' Headers set on DefaultRequestHeaders go out with every later request of this
            ' session. Console.aspx is resolved relative to BaseUrl by normal Uri rules, so a base
            ' ending in /app/ gives /app/Console.aspx, while a base ending in /app without the
            ' slash gives /Console.aspx.
            client.DefaultRequestHeaders.Referrer = New Uri(New Uri(WebSession.BaseUrl), "Console.aspx")
            s.Login(Agent, "i8pass")
            ' Success needs both a 200 status and a final URL that is not the login page. A
            ' redirect back to Login.aspx counts as a failed attempt and leads to another try.
            If s.Status = Net.HttpStatusCode.OK AndAlso Not s.Url.AbsolutePath.EndsWith("Login.aspx") Then Return s
        Next
        ' Reached only after three failed attempts. The XunitException is reported as an ordinary
        ' test failure naming the agent.
        Throw New Xunit.Sdk.XunitException("Could not log in as " & Agent)
    End Function

    ''' <summary>The postback target of the first link (grid cell, LinkButton) showing this text.</summary>
    Private Shared Function LinkTarget(html As String, text As String) As String
        ' Matches anchors whose __doPostBack call has a first argument (the target) and an empty
        ' second argument, with each quote written either as ' or as &#39;. Group 1 is the target,
        ' which may not contain ' or &. Group 2 is the inner HTML up to the first </a>.
        For Each m As Match In Regex.Matches(html, "__doPostBack\((?:'|&#39;)([^'&]*)(?:'|&#39;),(?:'|&#39;)(?:'|&#39;)\)""[^>]*>(.*?)</a>", RegexOptions.Singleline)
            ' Inner tags are stripped and the text trimmed before an exact comparison. So
            ' <span>42</span> matches "42", but a search for "4" does not. The first matching link
            ' wins.
            If Regex.Replace(m.Groups(2).Value, "<[^>]+>", "").Trim() = text Then Return m.Groups(1).Value
        Next
        ' Throwing instead of returning "" makes a missing row fail the test here, with the link
        ' text in the message.
        Throw New Xunit.Sdk.XunitException("No link '" & text & "' on the page")
    End Function

    ''' <summary>
    ''' Reads the arguments as name, value, name, value. The loop bound Length - 2 drops an odd
    ''' trailing name, so Fields("A", "1", "B") gives just A=1. A repeated name keeps its last value
    ''' because the indexer overwrites, and no arguments give an empty dictionary.
    ''' </summary>
    Private Shared Function Fields(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 2 Step 2
            d(pairs(i)) = pairs(i + 1)
        Next
        Return d
    End Function

    ''' <summary>Opens a change from the change search by its ID (Change.aspx, record locked).</summary>
    Private Shared Function OpenChange(s As WebSession, id As Integer) As String
        ' Loads the search page first so the following postback is made from that page.
        s.GetPage("ChangeSearch.aspx")
        ' The ChangeIDLookup button with a ChangeID field opens that change. The caller then gets
        ' the change page's HTML from the GetPage below.
        s.PostBack("ChangeSearch.aspx", Fields("ChangeID", CStr(id)), "ChangeIDLookup")
        Return s.GetPage("Change.aspx")
    End Function

    ''' <summary>A new task, saved from the Task page reached by the change's Create Task button; returns its ID.</summary>
    Private Shared Function NewTask(s As WebSession, changeId As Integer, summary As String) As Integer
        ' A task is created from the change's Create Task button, so the change must be open
        ' first. The Task page is reached from there, and that is where the save is posted.
        OpenChange(s, changeId)
        s.PostBack("Change.aspx", Nothing, "CreateTask")
        Dim html = s.PostBack("Task.aspx", TaskFields(changeId, summary), "SaveTask")
        ' After a save, the hidden DBID input holds the new task's ID. If the save was refused,
        ' the field is "" and CInt throws, which fails the test at this point.
        Return CInt(Field(html, "DBID"))
    End Function

    ''' <summary>
    ''' Valid task data assigned to the test agent, with ChangeRequestID naming the parent change.
    ''' Tests copy this dictionary and spoil one key to provoke a validation message.
    ''' </summary>
    Private Shared Function TaskFields(changeId As Integer, summary As String) As Dictionary(Of String, String)
        Return Fields("FirstName", "Ann", "LastName", "Lee", "Phone", "555-0101", "EMail", "ann@example.com", "Status", "New",
                      "Summary", summary, "ChangeRequestID", CStr(changeId), "Implementor", Agent, "StartDate", "12/20/2026 10:00:00 PM")
    End Function

    ''' <summary>
    ''' Appends the first 8 hex digits of a new GUID (the "N" format has no hyphens), for example
    ''' "Child task 1a2b3c4d". This lets each test find its own rows in a shared database. The
    ''' result contains no single quote, so tests can splice it into quoted search criteria as it
    ''' is.
    ''' </summary>
    Private Shared Function Unique(prefix As String) As String
        Return prefix & " " & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>A new change, categorised (product, version, platform) and scheduled, saved from the Change page; returns its ID.</summary>
    Private Shared Function NewChange(s As WebSession, summary As String) As Integer
        ' Starts from a blank change page before the category lists are posted.
        s.GetPage("Change.aspx")
        ' Product, Version and Platform are each posted as the event target of their own list, one
        ' after another in this order, as a user picking them would do. The save below then sends
        ' the full field set. Product ends up in the Tier1 column, as the test at 203 checks.
        s.PostBack("Change.aspx", New Dictionary(Of String, String) From {{"Product", "Email Service"}}, eventTarget:="Product")
        s.PostBack("Change.aspx", New Dictionary(Of String, String) From {{"Version", "2.0"}}, eventTarget:="Version")
        s.PostBack("Change.aspx", New Dictionary(Of String, String) From {{"Platform", "Linux"}}, eventTarget:="Platform")
        ' Saves with the complete field set from ChangeFields. The HTML returned is the saved
        ' change page.
        Dim html = s.PostBack("Change.aspx", ChangeFields(summary), "SaveChange")
        ' The ChangeID input on the saved page holds the new ID. It is "" if the save was refused,
        ' and then CInt throws.
        Return CInt(Field(html, "ChangeID"))
    End Function

    ''' <summary>
    ''' Valid change data: the planned end is ninety minutes after the planned start, with priority
    ''' 2, low risk and minor impact, assigned to the test agent. Callers copy it and replace one
    ''' key to test a single validation rule.
    ''' </summary>
    Private Shared Function ChangeFields(summary As String) As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {
            {"FirstName", "Ann"}, {"LastName", "Lee"}, {"Phone", "555-0101"}, {"EMail", "ann@example.com"},
            {"Status", "New"}, {"Summary", summary}, {"Priority", "2"}, {"Risk", "Low"}, {"Impact", "Minor"}, {"AssignedTo", Agent},
            {"PlannedStartDate", "12/20/2026 10:00:00 PM"}, {"PlannedEndDate", "12/20/2026 11:30:00 PM"}}
    End Function

    ''' <summary>The postback target of a link in the change console's grid row of this change and comment.</summary>
    Private Shared Function ConsoleLink(html As String, changeId As Integer, comment As String, text As String) As String
        ' Takes the grid table whose id is exactly Datagrid1 (the task search at 739 uses
        ' DataGrid1). Each row's cells are reduced to trimmed plain text. The lazy match ends at
        ' the first </table>, so a table nested inside the grid would cut it short.
        Dim grid = Regex.Match(html, "<table[^>]*id=""Datagrid1"".*?</table>", RegexOptions.Singleline).Value
        For Each tr As Match In Regex.Matches(grid, "<tr.*?</tr>", RegexOptions.Singleline)
            Dim cells = Regex.Matches(tr.Value, "<td[^>]*>(.*?)</td>", RegexOptions.Singleline).Cast(Of Match)().Select(Function(c) Regex.Replace(c.Groups(1).Value, "<[^>]+>", "").Trim()).ToList()
            ' A row qualifies when it has more than three cells, with the change ID in the second
            ' cell and the comment in the third. The link is then looked up only inside that row,
            ' so an Approve? link from another approval's row is never picked.
            If cells.Count > 3 AndAlso cells(1) = CStr(changeId) AndAlso cells(2) = comment Then Return LinkTarget(tr.Value, text)
        Next
        Throw New Xunit.Sdk.XunitException("No console row for change " & changeId & ", " & comment)
    End Function

    ''' <summary>Posts the page's form with a file in the FileInput field and the clicked button (multipart, as a browser).</summary>
    Private Shared Function Upload(s As WebSession, page As String, fileName As String, content As String, button As String) As Net.Http.HttpResponseMessage
        ' Fetches the page to gather its current form values. It then rebuilds them as a multipart
        ' post with the clicked button and a FileInput part, and sends it through the session's
        ' own HttpClient.
        Dim html = s.GetPage(page)
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        Using form As New Net.Http.MultipartFormDataContent()
            ' Every current form value becomes its own string part under its field name.
            For Each f In WebSession.FormValues(html)
                form.Add(New Net.Http.StringContent(f.Value), f.Key)
            Next
            ' ASP.NET treats a submit button as clicked when its name is present in the posted
            ' form, so the button's name also serves as its value.
            form.Add(New Net.Http.StringContent(button), button)
            ' The content is sent as UTF-8 bytes labelled text/plain. This lets the download step
            ' compare the body directly with the uploaded string.
            Dim file As New Net.Http.ByteArrayContent(Text.Encoding.UTF8.GetBytes(content))
            file.Headers.ContentType = New Net.Http.Headers.MediaTypeHeaderValue("text/plain")
            ' The Add overload that takes a file name rejects an empty or blank name. So for the
            ' no-file case the Content-Disposition header is written by hand with filename="",
            ' which is what a browser sends when no file is chosen.
            If fileName = "" Then
                ' TryAddWithoutValidation stores the header text as given, without parsing it.
                file.Headers.TryAddWithoutValidation("Content-Disposition", "form-data; name=""FileInput""; filename=""""")
                form.Add(file)
            Else
                form.Add(file, "FileInput", fileName)
            End If
            ' The page is a relative address, so it resolves against the client's BaseAddress.
            ' Result blocks until the response arrives, before the Using block disposes the form.
            ' The raw response is returned, and callers read its content themselves.
            Return client.PostAsync(page, form).Result
        End Using
    End Function

    ''' <summary>Attachment upload (and the no-file mistake), show, download and delete on an attachments page.</summary>
    Private Shared Sub AttachmentRoundTrip(s As WebSession, page As String, folder As String)
        ' Spaces become hyphens, giving for example plan-1a2b3c4d.txt, so the name can appear as
        ' it is in the window.open path checked below.
        Dim name = Unique("plan").Replace(" ", "-") & ".txt"
        ' A post with an empty file name and no content must be refused with the page's message.
        ' Nothing should be attached.
        Assert.Contains("Please select a file to attach", Message(Upload(s, page, "", "", "AddAttachment").Content.ReadAsStringAsync().Result))
        Dim html = Upload(s, page, name, "Rollout plan v1", "AddAttachment").Content.ReadAsStringAsync().Result
        ' After a real upload, the attachment list's option texts include the file name.
        Assert.Contains(name, Options(html, "AttachmentList"))
        ' The upload went out through the raw client rather than PostBack, so the page is loaded
        ' again through the session before PostBack is used.
        s.GetPage(page)
        Dim shown = s.PostBack(page, Fields("AttachmentList", name), "ShowAttachment")
        ' Show writes a window.open script for /Attachments/<folder>/<name>. The folder is the
        ' module name joined to the record ID, for example "Change" & 57 gives Change57.
        Assert.Contains("window.open('/Attachments/" & folder & "/" & name & "')", shown)
        Dim download = s.PostBack(page, Fields("AttachmentList", name), "SaveToDisk")
        ' SaveToDisk answers with the file itself rather than a page, so the whole response body
        ' equals the uploaded text.
        Assert.Equal("Rollout plan v1", download)
        ' The previous response was the file, not the page, so the page is loaded again before the
        ' delete postbacks.
        s.GetPage(page)
        ' Delete only asks for confirmation. The attachment stays until DeleteYes is posted on the
        ' next line.
        Assert.Contains("Are you sure?", s.PostBack(page, Fields("AttachmentList", name), "DeleteAttachment"))
        html = s.PostBack(page, Fields("AttachmentList", name), "DeleteYes")
        Assert.DoesNotContain(name, Options(html, "AttachmentList"))
    End Sub

    ''' <summary>
    ''' Association add (search the Change module, pick the result, which fills the record's own ID),
    ''' open (the linked change) and delete on an associations page; page is where to come back to.
    ''' </summary>
    Private Shared Sub AssociationRoundTrip(s As WebSession, page As String, ownId As Integer, linkedChange As Integer, back As Func(Of String))
        ' Choosing the Change module is its own postback, made before the search that uses it.
        s.PostBack(page, Fields("EAModule", "Change"), eventTarget:="EAModule")
        ' The criterion selects exactly the linked change by ID.
        Dim found = s.PostBack(page, Fields("EAModule", "Change", "SearchCriteria", "ChangeID = " & linkedChange), "Search")
        ' Clicking the result whose link text is the linked change's ID picks it. The returned
        ' page's AssociatedID must then hold the owning record's ID.
        Assert.Equal(CStr(ownId), Field(s.PostBack(page, Nothing, eventTarget:=LinkTarget(found, CStr(linkedChange))), "AssociatedID"))
        ' Saves the association, and the returned page lists it. That list is used below to find
        ' the link that opens the linked change.
        Dim listed = s.PostBack(page, Fields("Status", "Valid", "AssociationType", "Related To", "Description", "Same mail cluster"), "AddAssociation")
        ' The owning module is taken from the page name, so ChangeAssociations.aspx gives Change
        ' and TaskAssociations.aspx gives Task. This must match the EAModule value the page
        ' stores.
        Dim owner = page.Replace("Associations.aspx", "")
        Dim id = Scalar("SELECT AssociationID FROM Association WHERE EAModule = @p0 AND EAModuleID = @p1 AND AssociatedEAModule = 'Change' AND AssociatedEAModuleID = @p2", owner, ownId, linkedChange)
        ' An empty ID here means no association row was written.
        Assert.NotEqual("", id)

        ' Open: the linked change comes up.
        Dim opened = s.PostBack(page, Nothing, eventTarget:=LinkTarget(listed, "Change"))
        ' Opening an association moves the session to Change.aspx, so the associations list has to
        ' be reached again through back before the row can be deleted.
        Assert.EndsWith("/Change.aspx", s.Url.AbsolutePath)
        ' The opened page's ChangeID input confirms it shows the linked change, not the owning
        ' record.
        Assert.Equal(CStr(linkedChange), Field(opened, "ChangeID"))

        ' Delete after Yes.
        listed = back()
        ' back() returns a fresh associations list. The Modify link selects the row, and
        ' DeleteAssociation then asks for confirmation before Yes removes it.
        s.PostBack(page, Nothing, eventTarget:=LinkTarget(listed, "Modify"))
        Assert.Contains("Are you sure?", s.PostBack(page, Nothing, "DeleteAssociation"))
        s.PostBack(page, Nothing, "Yes")
        ' Scalar returns text, so the ID is converted back to a number for the parameter.
        Assert.Equal("0", Scalar("SELECT count(*) FROM Association WHERE AssociationID = @p0", CInt(id)))
    End Sub

#End Region

#Region " Jobs "

    <Fact> Public Sub ChangeIsCreatedFoundChangedPrintedAndDeleted()
        Dim s = LoggedIn()
        Dim summary = Unique("Upgrade mail server")

        ' The harmless mistake: an end date that is no date.
        s.GetPage("Change.aspx")
        ' A valid field set with only the planned end date spoiled, so the refusal can only be
        ' about that field.
        Dim bad = ChangeFields(summary)
        bad("PlannedEndDate") = "not a date"
        ' The save is refused and the page shows the date message. The valid change is created
        ' afterwards on a fresh page.
        Assert.Contains("Planned End Date is not a correct Date", Message(s.PostBack("Change.aspx", bad, "SaveChange")))

        Dim id = NewChange(s, summary)
        Assert.True(id > 0)
        ' The Product picked in NewChange ends up in the Tier1 column.
        Assert.Equal("Email Service", Scalar("SELECT Tier1 FROM Change WHERE ChangeID = @p0", id))
        Assert.NotEqual("", Scalar("SELECT PlannedStartDate FROM Change WHERE ChangeID = @p0", id))

        ' Found by the search, by ID and under my changes.
        s.GetPage("ChangeSearch.aspx")
        ' The quick search with a ChangeID must find exactly one row, shown as "Displaying 1-1 of
        ' 1".
        Dim found = s.PostBack("ChangeSearch.aspx", New Dictionary(Of String, String) From {{"ChangeID", CStr(id)}}, "QuickSearch")
        Assert.Contains("Displaying 1-1 of 1", found)
        s.PostBack("ChangeSearch.aspx", New Dictionary(Of String, String) From {{"ChangeID", CStr(id)}}, "ChangeIDLookup")
        ' ChangeIDLookup navigates the session to Change.aspx. Its ChangeID field is checked
        ' below.
        Assert.EndsWith("/Change.aspx", s.Url.AbsolutePath)
        Dim page = s.GetPage("Change.aspx")
        Assert.Equal(CStr(id), Field(page, "ChangeID"))
        s.GetPage("ChangeSearch.aspx")
        ' Posted with LinkButton2 as the target. The change ID must appear as the full text of
        ' some element in the returned page.
        Dim mine = s.PostBack("ChangeSearch.aspx", Nothing, eventTarget:="LinkButton2")
        Assert.Contains(">" & id & "<", mine)

        ' Changed.
        s.GetPage("Change.aspx")
        ' Only the new summary is posted, and the database row must take it.
        s.PostBack("Change.aspx", New Dictionary(Of String, String) From {{"Summary", summary & " (changed)"}}, "SaveChange")
        Assert.Equal(summary & " (changed)", Scalar("SELECT Summary FROM Change WHERE ChangeID = @p0", id))

        ' Printed: the Crystal stand-in's PDF names the change.
        s.GetPage("Change.aspx")
        ' An empty field set, as opposed to Nothing, is passed to the print postback.
        Dim pdf = s.PostBack("Change.aspx", New Dictionary(Of String, String), "PrintChange")
        ' The response must start with %PDF, the signature of a PDF file, and its body must carry
        ' the change's ID.
        Assert.StartsWith("%PDF", pdf)
        Assert.Contains("ReportChangeID = " & id, pdf)

        ' Deleted after Yes.
        s.GetPage("Change.aspx")
        ' Delete first shows the confirmation, and only YesButton removes the row.
        Dim asked = s.PostBack("Change.aspx", Nothing, "DeleteChange")
        Assert.Contains("Are you sure?", asked)
        s.PostBack("Change.aspx", Nothing, "YesButton")
        Assert.Equal("0", Scalar("SELECT count(*) FROM Change WHERE ChangeID = @p0", id))
    End Sub

    <Fact> Public Sub OlderSearchResultsStillOpenAChangeAfterMyOwnSave()
        Dim s = LoggedIn()
        ' The change is created, then searched for, then saved again by the same agent.
        Dim id = NewChange(s, Unique("Own save"))
        s.GetPage("ChangeSearch.aspx")
        Dim found = s.PostBack("ChangeSearch.aspx", Fields("ChangeID", CStr(id)), "QuickSearch")
        ' My own save after the search: the results are older than the last change, but not stale to me.
        Threading.Thread.Sleep(1500)
        s.GetPage("Change.aspx")
        s.PostBack("Change.aspx", Fields("Summary", "Own save (changed)"), "SaveChange")
        ' The link is taken from the HTML of the earlier search and posted without reloading the
        ' search. It must still open the change.
        Dim opened = s.PostBack("ChangeSearch.aspx", Nothing, eventTarget:=LinkTarget(found, CStr(id)))
        Assert.EndsWith("/Change.aspx", s.Url.AbsolutePath)
        Assert.Equal(CStr(id), Field(opened, "ChangeID"))
    End Sub

    <Fact> Public Sub TaskIsCreatedUnderItsChangeFoundChangedOpenedUnlinkedAndDeleted()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Parent change"))
        Dim summary = Unique("Child task")

        ' The harmless mistake: a start date that is no date.
        OpenChange(s, changeId)
        ' Create Task moves to the Task page, where the spoiled field set is posted.
        s.PostBack("Change.aspx", Nothing, "CreateTask")
        Dim bad = TaskFields(changeId, summary)
        bad("StartDate") = "soon"
        ' The start date "soon" is refused with the page's message, and no task is saved.
        Assert.Contains("Start Date is not a correct Date", Message(s.PostBack("Task.aspx", bad, "SaveTask")))

        Dim id = NewTask(s, changeId, summary)
        Assert.True(id > 0)
        ' The task's parent is recorded as module plus ID, for example "Change 57".
        Assert.Equal("Change " & changeId, Scalar("SELECT EAModule || ' ' || EAModuleID FROM Task WHERE TaskID = @p0", id))

        ' Found by the task search and opened from it; changed.
        s.GetPage("TaskSearch.aspx")
        ' The unique summary contains no quote, so it can be placed inside the quoted criterion as
        ' it is.
        Dim found = s.PostBack("TaskSearch.aspx", Fields("AdvancedSearchCriteria", "Summary = '" & summary & "'"), "QuickSearch")
        Assert.Contains("Displaying 1-1 of 1", found)
        ' The task is opened from the search result whose link text is its ID. The Task page's
        ' DBID input then holds that ID.
        Dim task = s.PostBack("TaskSearch.aspx", Nothing, eventTarget:=LinkTarget(found, CStr(id)))
        Assert.Equal(CStr(id), Field(task, "DBID"))
        ' Saving with just a new summary must update the existing task rather than create a new
        ' one.
        s.PostBack("Task.aspx", Fields("Summary", summary & " (changed)"), "SaveTask")
        Assert.Equal(summary & " (changed)", Scalar("SELECT Summary FROM Task WHERE TaskID = @p0", id))

        ' Opened from its change's Tasks tab.
        OpenChange(s, changeId)
        ' The Tasks tab of the reopened change lists the task, and its ID link opens it.
        Dim tasks = s.PostBack("Change.aspx", Nothing, "TasksButton")
        task = s.PostBack("ChangeTasks.aspx", Nothing, eventTarget:=LinkTarget(tasks, CStr(id)))
        Assert.Equal(CStr(id), Field(task, "DBID"))

        ' Unlinked from its change (TaskChange: pick the row, Remove, Yes).
        Dim parent = s.PostBack("Task.aspx", Nothing, "ChangeButton")
        s.PostBack("TaskChange.aspx", Nothing, eventTarget:=LinkTarget(parent, "Remove"))
        s.PostBack("TaskChange.aspx", Nothing, "RemoveTask")
        s.PostBack("TaskChange.aspx", Nothing, "Yes")
        ' After unlinking, EAModuleID is NULL, which Scalar reports as "".
        Assert.Equal("", Scalar("SELECT EAModuleID FROM Task WHERE TaskID = @p0", id))

        ' Deleted after Yes.
        s.GetPage("TaskSearch.aspx")
        ' The session is on TaskChange.aspx, so the task is found again by ID before it is opened
        ' and deleted.
        found = s.PostBack("TaskSearch.aspx", Fields("AdvancedSearchCriteria", "TaskID = " & id), "QuickSearch")
        s.PostBack("TaskSearch.aspx", Nothing, eventTarget:=LinkTarget(found, CStr(id)))
        Assert.Contains("Are you sure?", s.PostBack("Task.aspx", Nothing, "DeleteTask"))
        ' Only YesDeleteTaskButton removes the task. DeleteTask just asks for confirmation.
        s.PostBack("Task.aspx", Nothing, "YesDeleteTaskButton")
        Assert.Equal("0", Scalar("SELECT count(*) FROM Task WHERE TaskID = @p0", id))
    End Sub

    <Fact> Public Sub TheTasksTabListsTheTasksWhenTheBrowserSendsNoReferrer()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("No referrer change"))
        Dim summary = Unique("No referrer task")
        NewTask(s, changeId, summary)
        ' The change is opened while the Referer header is still set, so only the request below
        ' goes without it.
        OpenChange(s, changeId)
        ' The same reflection read as in LoggedIn reaches the session's client.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        ' Clearing DefaultRequestHeaders.Referrer removes the Referer from all later requests of
        ' this session.
        client.DefaultRequestHeaders.Referrer = Nothing
        ' The Tasks tab must list the task even on a first load with no Referer.
        Assert.Contains(summary, s.GetPage("ChangeTasks.aspx"))
    End Sub

    <Fact> Public Sub ApprovalsAreAddedDecidedFromTheConsoleAndDeleted()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Change to approve"))
        OpenChange(s, changeId)
        ' The Approvals button of the open change leads to ChangeApprovals.aspx.
        s.PostBack("Change.aspx", Nothing, "ApprovalsButton")

        ' The harmless mistake: no description.
        s.PostBack("ChangeApprovals.aspx", Fields("IndividualApprover", "on"), eventTarget:="IndividualApprover")
        ' An approver with no Comments is refused with the description message, so Comments is
        ' what the page treats as the approval description.
        Assert.Contains("Please enter the Approval Description", Message(s.PostBack("ChangeApprovals.aspx", Fields("IndividualApprover", "on", "ApproverName", Agent), "SaveApproval")))

        ' One for an individual, one for a group.
        s.PostBack("ChangeApprovals.aspx", Fields("IndividualApprover", "on", "ApproverName", Agent, "Comments", "CAB sign-off", "Sequence", "1"), "SaveApproval")
        ' ClearApproval empties the form so the second approval is saved as a new row, not as an
        ' update of the first.
        s.PostBack("ChangeApprovals.aspx", Nothing, "ClearApproval")
        s.PostBack("ChangeApprovals.aspx", Fields("GroupApproval", "on"), eventTarget:="GroupApproval")
        Dim listed = s.PostBack("ChangeApprovals.aspx", Fields("GroupApproval", "on", "ApprovalGroup", "Administrators", "Comments", "Group review", "Sequence", "2"), "SaveApproval")
        ' The concatenation gives, for example, "Individual i8agent Pending Approval". Each new
        ' approval starts as Pending Approval.
        Assert.Equal("Individual " & Agent & " Pending Approval", Scalar("SELECT ApprovalType || ' ' || ApproverName || ' ' || Status FROM Approval WHERE EAModule = 'Change' AND EAModuleID = @p0 AND Comments = 'CAB sign-off'", changeId))
        Assert.Equal("Group Administrators Pending Approval", Scalar("SELECT ApprovalType || ' ' || ApprovalGroup || ' ' || Status FROM Approval WHERE EAModule = 'Change' AND EAModuleID = @p0 AND Comments = 'Group review'", changeId))

        ' Decided from the change console: approve one, reject the other.
        s.GetPage("ChangeConsole.aspx")
        ' The console lists pending approvals only after PendingApprovalsButton is posted.
        Dim pending = s.PostBack("ChangeConsole.aspx", Nothing, "PendingApprovalsButton")
        ' Approving returns a refreshed grid with new postback links, so the Reject? link is taken
        ' from that returned page and not from the earlier one.
        pending = s.PostBack("ChangeConsole.aspx", Nothing, eventTarget:=ConsoleLink(pending, changeId, "CAB sign-off", "Approve?"))
        s.PostBack("ChangeConsole.aspx", Nothing, eventTarget:=ConsoleLink(pending, changeId, "Group review", "Reject?"))
        ' DecidedBy records the logged-in agent who approved.
        Assert.Equal("Approved " & Agent, Scalar("SELECT Status || ' ' || DecidedBy FROM Approval WHERE EAModuleID = @p0 AND Comments = 'CAB sign-off'", changeId))
        Assert.Equal("Rejected", Scalar("SELECT Status FROM Approval WHERE EAModuleID = @p0 AND Comments = 'Group review'", changeId))
        ' With one approval approved and one rejected, the change's ApprovalStatus becomes
        ' Rejected.
        Assert.Equal("Rejected", Scalar("SELECT ApprovalStatus FROM Change WHERE ChangeID = @p0", changeId))

        ' Deleted after Yes.
        Dim approvalId = Scalar("SELECT ApprovalID FROM Approval WHERE EAModuleID = @p0 AND Comments = 'CAB sign-off'", changeId)
        OpenChange(s, changeId)
        listed = s.PostBack("Change.aspx", Nothing, "ApprovalsButton")
        ' The approvals list shows each approval's ID as its link text, and picking it fills DBID.
        Dim chosen = s.PostBack("ChangeApprovals.aspx", Nothing, eventTarget:=LinkTarget(listed, approvalId))
        Assert.Equal(approvalId, Field(chosen, "DBID"))
        Assert.Contains("Are you sure?", s.PostBack("ChangeApprovals.aspx", Nothing, "DeleteApproval"))
        ' Only Yes deletes. DeleteApproval just asks for confirmation.
        s.PostBack("ChangeApprovals.aspx", Nothing, "Yes")
        Assert.Equal("0", Scalar("SELECT count(*) FROM Approval WHERE ApprovalID = @p0", CInt(approvalId)))
    End Sub

    <Fact> Public Sub ANewApprovalKeepsItsCreateDate()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Dated approval"))
        OpenChange(s, changeId)
        s.PostBack("Change.aspx", Nothing, "ApprovalsButton")
        s.PostBack("ChangeApprovals.aspx", Fields("IndividualApprover", "on"), eventTarget:="IndividualApprover")
        s.PostBack("ChangeApprovals.aspx", Fields("IndividualApprover", "on", "ApproverName", Agent, "Comments", "Dated", "Sequence", "1"), "SaveApproval")
        ' Exactly one approval row with these comments must carry a CreateDate.
        Assert.Equal("1", Scalar("SELECT count(*) FROM Approval WHERE EAModuleID = @p0 AND Comments = 'Dated' AND CreateDate IS NOT NULL", changeId))
    End Sub

    ''' <summary>Worklog add (with the missing-comment mistake), change and delete on a worklog tab page.</summary>
    Private Shared Sub WorklogRoundTrip(s As WebSession, page As String, table As String, idColumn As String, parentColumn As String, parentId As Integer)
        ' An empty WorklogEntry is refused with the comment message, even when a duration is
        ' given.
        Assert.Contains("Please enter the Worklog Comment", Message(s.PostBack(page, Fields("WorklogEntry", "", "WorklogDuration", "1.5"), "AddWorklog")))
        Dim listed = s.PostBack(page, Fields("WorklogEntry", "Prepared server", "WorklogDuration", "1.5", "WorklogDate", "12/14/2026 9:00:00 AM"), "AddWorklog")
        ' The parent record is new, so the highest ID under it is the entry just added. The table
        ' and column names arrive as arguments and are joined into the query text.
        Dim id = Scalar("SELECT max(" & idColumn & ") FROM " & table & " WHERE " & parentColumn & " = @p0", parentId)
        ' HoursWorked comes back with two decimals, so a duration of 1.5 reads "Prepared server
        ' 1.50".
        Assert.Equal("Prepared server 1.50", Scalar("SELECT Comments || ' ' || HoursWorked FROM " & table & " WHERE " & idColumn & " = @p0", CInt(id)))
        ' Clicking the entry's ID link selects it. The following AddWorklog then updates that same
        ' row, which the next assertion checks by ID.
        s.PostBack(page, Nothing, eventTarget:=LinkTarget(listed, id))
        listed = s.PostBack(page, Fields("WorklogEntry", "Prepared server and database"), "AddWorklog")
        Assert.Equal("Prepared server and database", Scalar("SELECT Comments FROM " & table & " WHERE " & idColumn & " = @p0", CInt(id)))
        ' The entry is selected again from the refreshed list before it is deleted.
        s.PostBack(page, Nothing, eventTarget:=LinkTarget(listed, id))
        Assert.Contains("Are you sure?", s.PostBack(page, Nothing, "DeleteWorklog"))
        s.PostBack(page, Nothing, "Yes")
        ' Only Yes deletes the entry. DeleteWorklog just asks for confirmation.
        Assert.Equal("0", Scalar("SELECT count(*) FROM " & table & " WHERE " & idColumn & " = @p0", CInt(id)))
    End Sub

    <Fact> Public Sub WorklogsAreAddedChangedAndDeletedOnChangeAndTask()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Worklog change"))
        OpenChange(s, changeId)
        ' The change was just opened, so its Worklogs button leads to ChangeWorklog.aspx.
        s.PostBack("Change.aspx", Nothing, "Worklogs")
        WorklogRoundTrip(s, "ChangeWorklog.aspx", "ChangeWorkLog", "ChangeWorkLogID", "ChangeID", changeId)

        ' NewTask leaves the session on the saved task. That is why the Task page's Worklog button
        ' can be posted right away.
        Dim taskId = NewTask(s, changeId, Unique("Worklog task"))
        s.PostBack("Task.aspx", Nothing, "Worklog")
        WorklogRoundTrip(s, "TaskWorklog.aspx", "TaskWorkLog", "TaskWorkLogID", "TaskID", taskId)
    End Sub

    <Fact> Public Sub AttributesAreSavedSearchedAndDeletedAndTheChangeAuditShowsThem()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Attribute change"))
        OpenChange(s, changeId)
        ' The Attributes button of the open change leads to ChangeAttributes.aspx.
        s.PostBack("Change.aspx", Nothing, "Attributes")

        ' The harmless mistake: no attribute named or picked.
        Assert.Contains("Please specify an Attribute", Message(s.PostBack("ChangeAttributes.aspx", Fields("Attribute", ""), "SaveAttribute")))

        ' A predefined name and value picked from the lists, and one typed in.
        Dim page = s.PostBack("ChangeAttributes.aspx", Fields("AttributesList", "Environment"), eventTarget:="AttributesList")
        Assert.Contains("Production", Options(page, "ValuesList"))
        ' Options gives texts only, so the option value behind "Production" is read from the HTML
        ' for the next postback.
        Dim value = Regex.Match(page, "<option value=""([^""]*)"">Production<").Groups(1).Value
        page = s.PostBack("ChangeAttributes.aspx", Fields("ValuesList", value), eventTarget:="ValuesList")
        ' Picking from ValuesList copies the text into AttributeValueTextBox.
        Assert.Equal("Production", Field(page, "AttributeValueTextBox"))
        ' Save with no overrides, so the picked name and value are stored as they stand on the
        ' page.
        s.PostBack("ChangeAttributes.aspx", Nothing, "SaveAttribute")
        ' AttributesList set to " " clears the picked name, so the typed Attribute name is used
        ' instead.
        s.PostBack("ChangeAttributes.aspx", Fields("AttributesList", " ", "Attribute", "Backout Plan", "AttributeValueTextBox", "Restore VM snapshot"), "SaveAttribute")
        Assert.Equal("Production", Scalar("SELECT AttributeValue FROM Attribute WHERE EAModule = 'Change' AND EAModuleID = @p0 AND Attribute = 'Environment'", changeId))
        Dim id = Scalar("SELECT AttributeID FROM Attribute WHERE EAModule = 'Change' AND EAModuleID = @p0 AND Attribute = 'Backout Plan'", changeId)
        Assert.NotEqual("", id)

        ' Searched: only the matching attribute is listed.
        Dim found = s.PostBack("ChangeAttributes.aspx", Fields("Attribute", "Backout", "AttributeValueTextBox", ""), "Search")
        Assert.Contains(">" & id & "<", found)
        Assert.DoesNotContain("<td>Production</td>", found)

        ' Deleted after Yes.
        Dim chosen = s.PostBack("ChangeAttributes.aspx", Nothing, eventTarget:=LinkTarget(found, id))
        Assert.Equal(id, Field(chosen, "DBID"))
        Assert.Contains("Are you sure?", s.PostBack("ChangeAttributes.aspx", Nothing, "DeleteAttribute"))
        s.PostBack("ChangeAttributes.aspx", Nothing, "Yes")
        Assert.Equal("0", Scalar("SELECT count(*) FROM Attribute WHERE AttributeID = @p0", CInt(id)))

        ' The change's audit page shows what was done.
        Dim audit = s.PostBack("ChangeAttributes.aspx", Nothing, "Audit")
        Assert.EndsWith("/ChangeAudit.aspx", s.Url.AbsolutePath)
        Assert.Contains("Backout Plan", audit)
        Assert.Contains("Restore VM snapshot", audit)
        Assert.Contains("Environment", audit)
    End Sub

    <Fact> Public Sub APredefinedSetOfRequestFieldsIsAddedToAChange()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Set change"))
        ' A change request template with a custom field, made on the template page.
        Dim summary = Unique("Set template")
        s.GetPage("PreDefinedServiceRequest.aspx")
        ' StartNewIncident begins a blank template on the predefined request page.
        s.PostBack("PreDefinedServiceRequest.aspx", Nothing, "StartNewIncident")
        ' The fourth argument is RequestType$1, the UniqueID of the list's item at index 1.
        ' Posting it sets the template's type to Change.
        s.PostBack("PreDefinedServiceRequest.aspx", Fields("RequestType", "Change"), Nothing, "RequestType$1")
        s.PostBack("PreDefinedServiceRequest.aspx", Fields("Summary", summary), "SaveIncident")
        ' The template's own custom field, Rack with value R12, is what the change is expected to
        ' receive later.
        s.PostBack("PreDefinedServiceRequest.aspx", Fields("RequestField", "Rack", "RequestFieldValue", "R12"), "SaveAttribute")
        ' Templates are stored as changes with a negative ChangeID, which lets this query find the
        ' one just saved. CInt throws if none was saved.
        Dim template = CInt(WebSession.DbScalar("SELECT ChangeID FROM Change WHERE Summary = @p0 AND ChangeID < 0", summary))
        ' The Finally block removes the template and its attributes even when an assertion fails,
        ' so templates do not pile up in later runs.
        Try
            ' The template picked on the service request page, then the change's Request Fields tab.
            Dim html = s.GetPage("SelectServiceRequest.aspx")
            ' The tempered pattern (?:(?!</tr>).)* stops the match from crossing a </tr>. The
            ' match therefore runs from one row's start to the template's summary, inside a single
            ' row.
            Dim row = Regex.Match(html, "<tr[^>]*>(?:(?!</tr>).)*" & Regex.Escape(summary), RegexOptions.Singleline).Value
            ' The first &#39;-quoted postback target in that row picks the template, and the
            ' session moves to ServiceRequest.aspx.
            s.PostBack("SelectServiceRequest.aspx", Nothing, Nothing, Regex.Match(row, "__doPostBack\(&#39;([^&]+)&#39;").Groups(1).Value)
            Assert.EndsWith("/ServiceRequest.aspx", s.Url.AbsolutePath)
            OpenChange(s, changeId)
            s.PostBack("Change.aspx", Nothing, "Attributes")
            ' AddNewSetOfRequestFields is posted after the template pick. The test expects it to
            ' copy the Rack field onto the change.
            s.PostBack("ChangeAttributes.aspx", Nothing, "AddNewSetOfRequestFields")
            Assert.Equal("R12", Scalar("SELECT AttributeValue FROM Attribute WHERE EAModule = 'Change' AND EAModuleID = @p0 AND Attribute = 'Rack'", changeId))
            ' Exactly one attribute on the change has a name containing "Next Set of Request
            ' Fields".
            Assert.Equal("1", Scalar("SELECT count(*) FROM Attribute WHERE EAModule = 'Change' AND EAModuleID = @p0 AND Attribute LIKE '%Next Set of Request Fields%'", changeId))
        Finally
            WebSession.DbScalar("DELETE FROM Attribute WHERE EAModule = 'Change' AND EAModuleID = @p0", template)
            WebSession.DbScalar("DELETE FROM Change WHERE ChangeID = @p0", template)
        End Try
    End Sub

    <Fact> Public Sub FinanceLinesAndImpactedAreasAreSavedAndDeleted()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Costed change"))
        OpenChange(s, changeId)

        ' Finance: the harmless mistake (an amount that is no number), a line saved, then deleted after Yes.
        Dim page = s.PostBack("Change.aspx", Nothing, "Finances")
        Assert.Contains("Hardware", Options(page, "CostCategory"))
        Dim line = Fields("Description", "New disks", "CostAmount", "1200.50", "CostDate", "12/14/2026", "CostCategory", "Hardware", "CostType", "Purchase",
                          "CostTerm", "One-Time", "BudgetCode", "BUD-100", "AccountingCode", "ACC-100", "CostCenterCode", "CC-10", "PONumber", "PO-77", "UnitPrice", "600.25", "Currency", "USD")
        ' The copy constructor gives an independent dictionary, so spoiling CostAmount leaves line
        ' valid for the real save.
        Dim bad = New Dictionary(Of String, String)(line)
        bad("CostAmount") = "lots"
        Assert.Contains("Cost Amount is not a Number", Message(s.PostBack("ChangeFinance.aspx", bad, "SaveFinance")))
        Dim listed = s.PostBack("ChangeFinance.aspx", line, "SaveFinance")
        ' Only one finance line exists for this change, so the query returns its ID.
        Dim financeId = Scalar("SELECT FinanceID FROM Finance WHERE EAModule = 'Change' AND EAModuleID = @p0", changeId)
        ' The amount reads back as 1200.50 in the concatenation.
        Assert.Equal("New disks 1200.50 Hardware", Scalar("SELECT Description || ' ' || CostAmount || ' ' || CostCategory FROM Finance WHERE FinanceID = @p0", CInt(financeId)))
        Assert.Equal(financeId, Field(s.PostBack("ChangeFinance.aspx", Nothing, eventTarget:=LinkTarget(listed, financeId)), "DBID"))
        ' RemoveFinance just asks for confirmation, and Yes deletes the line.
        Assert.Contains("Are you sure?", s.PostBack("ChangeFinance.aspx", Nothing, "RemoveFinance"))
        s.PostBack("ChangeFinance.aspx", Nothing, "Yes")
        Assert.Equal("0", Scalar("SELECT count(*) FROM Finance WHERE FinanceID = @p0", CInt(financeId)))
        ' A search on a cost date that is no date: the page, loaded again, says what failed.
        s.PostBack("ChangeFinance.aspx", Fields("CostDate", "someday"), "Search")
        Assert.NotEqual("", Message(s.GetPage("ChangeFinance.aspx")))

        ' Impacted area: the harmless mistake (nothing picked), an area saved, then deleted after Yes.
        WebSession.DbScalar("INSERT INTO Company (CompanyName) SELECT 'Acme Corp' WHERE NOT EXISTS (SELECT 1 FROM Company WHERE CompanyName = 'Acme Corp')")
        page = s.PostBack("ChangeFinance.aspx", Nothing, "ImpactedAreas")
        Assert.EndsWith("/ChangeImpactedAreas.aspx", s.Url.AbsolutePath)
        ' Saving with no company picked answers with a MsgBox script, so the check only needs the
        ' script tag.
        Assert.Contains("<script language=""vbscript"">MsgBox", s.PostBack("ChangeImpactedAreas.aspx", Fields("Description", "Nothing picked"), "SaveImpactedArea"))
        ' The company's option value is read from the HTML for the postback that picks it.
        Dim company = Regex.Match(page, "<option value=""([^""]*)"">Acme Corp<").Groups(1).Value
        ' Picking the company is its own postback, made before the save that includes it.
        s.PostBack("ChangeImpactedAreas.aspx", Fields("Company", company), eventTarget:="Company")
        listed = s.PostBack("ChangeImpactedAreas.aspx", Fields("Company", company, "Description", "Mail users", "Status", "Impacted"), "SaveImpactedArea")
        ' The only impacted area on this change is the one just saved.
        Dim areaId = Scalar("SELECT ImpactedAreaID FROM ImpactedArea WHERE EAModule = 'Change' AND EAModuleID = @p0", changeId)
        Assert.Equal("Acme Corp Mail users", Scalar("SELECT Company || ' ' || Description FROM ImpactedArea WHERE ImpactedAreaID = @p0", CInt(areaId)))
        Assert.Equal(areaId, Field(s.PostBack("ChangeImpactedAreas.aspx", Nothing, eventTarget:=LinkTarget(listed, areaId)), "DBID"))
        Assert.Contains("Are you sure?", s.PostBack("ChangeImpactedAreas.aspx", Nothing, "DeleteImpactedArea"))
        s.PostBack("ChangeImpactedAreas.aspx", Nothing, "Yes")
        Assert.Equal("0", Scalar("SELECT count(*) FROM ImpactedArea WHERE ImpactedAreaID = @p0", CInt(areaId)))
        ' An open area another agent deletes: reloading the page says what failed.
        areaId = CStr(WebSession.DbScalar("INSERT INTO ImpactedArea (EAModule, EAModuleID, Description) VALUES ('Change', @p0, 'Gone') RETURNING ImpactedAreaID", changeId))
        ' Selects the row from a freshly loaded list. The next line then removes that row directly
        ' in the database.
        s.PostBack("ChangeImpactedAreas.aspx", Nothing, eventTarget:=LinkTarget(s.GetPage("ChangeImpactedAreas.aspx"), areaId))
        WebSession.DbScalar("DELETE FROM ImpactedArea WHERE ImpactedAreaID = @p0", CInt(areaId))
        ' Reloading with the selected row gone must show a message instead of failing silently.
        Assert.NotEqual("", Message(s.GetPage("ChangeImpactedAreas.aspx")))
    End Sub

    <Fact> Public Sub AnAmountWithAThousandsSeparatorIsSavedWhole()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Separated change"))
        OpenChange(s, changeId)
        s.PostBack("Change.aspx", Nothing, "Finances")
        ' The amount is written with a comma as thousands separator.
        s.PostBack("ChangeFinance.aspx", Fields("Description", "Server", "CostAmount", "1,200.50", "CostDate", "12/14/2026", "CostCategory", "Hardware", "CostType", "Purchase",
                          "CostTerm", "One-Time", "BudgetCode", "BUD-100", "AccountingCode", "ACC-100", "CostCenterCode", "CC-10", "Currency", "USD"), "SaveFinance")
        ' Casting to text gives the stored numeric as the database writes it. 1,200.50 must arrive
        ' as 1200.50, not as 1 or 1.2.
        Assert.Equal("1200.50", Scalar("SELECT CostAmount::text FROM Finance WHERE EAModule = 'Change' AND EAModuleID = @p0", changeId))
    End Sub

    <Fact> Public Sub TheAttributesTabCountsImpactedAreasOnTheirOwnButton()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Impacting change"))
        ' An impacted area but no approval: the count is on the Impacted Areas button, not on Approvals.
        WebSession.DbScalar("INSERT INTO ImpactedArea (EAModule, EAModuleID, Description) VALUES ('Change', @p0, 'Counted')", changeId)
        ' And a finance line: its count is on the Finances button, not on Impacted Areas.
        WebSession.DbScalar("INSERT INTO Finance (EAModule, EAModuleID, Description) VALUES ('Change', @p0, 'Counted')", changeId)
        OpenChange(s, changeId)
        Dim page = s.PostBack("Change.aspx", Nothing, "Attributes")
        ' The count shows as the input value of the ImpactedAreas button, for example "1 Impacted
        ' Area". Approvals must not show it.
        Assert.Equal("1 Impacted Area", Field(page, "ImpactedAreas"))
        Assert.NotEqual("1 Impacted Area", Field(page, "Approvals"))
        ' The Finances button shows the finance line count in the same way.
        Assert.Equal("1 Finance", Field(page, "Finances"))
    End Sub

    <Fact> Public Sub AttachmentsAreUploadedShownDownloadedAndDeletedAndTheAuditsShowThem()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Attachment change"))
        OpenChange(s, changeId)
        s.PostBack("Change.aspx", Nothing, "Attachments")
        ' The attachment folder is the module name joined to the change ID.
        AttachmentRoundTrip(s, "ChangeAttachments.aspx", "Change" & changeId)
        ' After the round trip no attachment row is left for the change.
        Assert.Equal("0", Scalar("SELECT count(*) FROM Attachments WHERE EAModule = 'Change' AND EAModuleID = @p0", changeId))
        ' The Audit button of the attachments page shows a Change Attachment entry.
        Assert.Contains("Change Attachment", s.PostBack("ChangeAttachments.aspx", Nothing, "Audit"))

        Dim taskId = NewTask(s, changeId, Unique("Attachment task"))
        s.PostBack("Task.aspx", Nothing, "AttachmentsButton")
        ' The same round trip runs on the task's attachments page, with a folder named after the
        ' task.
        AttachmentRoundTrip(s, "TaskAttachments.aspx", "Task" & taskId)
        Assert.Equal("0", Scalar("SELECT count(*) FROM Attachments WHERE EAModule = 'Task' AND EAModuleID = @p0", taskId))
        Dim audit = s.PostBack("TaskAttachments.aspx", Nothing, "Audit")
        ' The task's Audit button moves to TaskAudit.aspx, which shows a Task Attachment entry.
        Assert.EndsWith("/TaskAudit.aspx", s.Url.AbsolutePath)
        Assert.Contains("Task Attachment", audit)
    End Sub

    <Fact> Public Sub AssociationsAreAddedOpenedAndDeletedOnChangeAndTask()
        ' The change to be linked is made in a separate session, so s then creates and opens its
        ' own change.
        Dim other = LoggedIn()
        Dim linked = NewChange(other, Unique("Linked change"))

        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Associated change"))
        OpenChange(s, changeId)
        s.PostBack("Change.aspx", Nothing, "Associations")
        ' The back function reopens the change and returns its associations list.
        AssociationRoundTrip(s, "ChangeAssociations.aspx", changeId, linked,
                             Function()
                                 OpenChange(s, changeId)
                                 Return s.PostBack("Change.aspx", Nothing, "Associations")
                             End Function)

        Dim taskId = NewTask(s, changeId, Unique("Associated task"))
        s.PostBack("Task.aspx", Nothing, "Associations")
        ' The task variant finds the task by ID in the task search and opens it before returning
        ' its associations list.
        AssociationRoundTrip(s, "TaskAssociations.aspx", taskId, linked,
                             Function()
                                 s.GetPage("TaskSearch.aspx")
                                 Dim found = s.PostBack("TaskSearch.aspx", Fields("AdvancedSearchCriteria", "TaskID = " & taskId), "QuickSearch")
                                 s.PostBack("TaskSearch.aspx", Nothing, eventTarget:=LinkTarget(found, CStr(taskId)))
                                 Return s.PostBack("Task.aspx", Nothing, "Associations")
                             End Function)
    End Sub

    <Fact> Public Sub RiskLevelRuleIsSavedWithItsCriteriaCheckedAndDeleted()
        Dim s = LoggedIn()
        s.GetPage("PreDefinedRiskLevel.aspx")
        ' A criterion with a doubled = is refused as invalid, and the lead time is never looked
        ' at.
        Assert.Contains("Risk Level Criteria is not valid", Message(s.PostBack("PreDefinedRiskLevel.aspx", Fields("RiskLevelCriteria", "Risk = = 'High'", "LeadTime", "60"), "SaveRisk")))
        ' A valid criterion with a non-numeric lead time is refused with the whole-number message.
        Assert.Contains("Lead Time as a whole number", Message(s.PostBack("PreDefinedRiskLevel.aspx", Fields("RiskLevelCriteria", "Risk = 'High'", "LeadTime", "soon"), "SaveRisk")))

        ' The unique summary clause keeps this rule apart from rules saved by earlier runs.
        Dim criteria = "Risk = 'High' and Summary = '" & Unique("risky") & "'"
        Dim saved = s.PostBack("PreDefinedRiskLevel.aspx", Fields("RiskLevelCriteria", criteria, "LeadTime", "120"), "SaveRisk")
        Dim id = Field(saved, "DBID")
        ' Criteria and lead time are stored as given, read back as the criteria text followed by "
        ' 120".
        Assert.Equal(criteria & " 120", Scalar("SELECT RiskCriteria || ' ' || LeadTime FROM PreDefinedRisk WHERE PreDefinedRiskID = @p0", CInt(id)))

        Dim listed = s.GetPage("PreDefinedRiskLevel.aspx")
        ' The rule's ID link on the reloaded page selects it, and DBID confirms the selection.
        Assert.Equal(id, Field(s.PostBack("PreDefinedRiskLevel.aspx", Nothing, eventTarget:=LinkTarget(listed, id)), "DBID"))
        Assert.Contains("Are you sure?", s.PostBack("PreDefinedRiskLevel.aspx", Nothing, "DeleteRisk"))
        s.PostBack("PreDefinedRiskLevel.aspx", Nothing, "Yes")
        ' Only Yes deletes the rule. DeleteRisk just asks for confirmation.
        Assert.Equal("0", Scalar("SELECT count(*) FROM PreDefinedRisk WHERE PreDefinedRiskID = @p0", CInt(id)))
    End Sub

#End Region

#Region " Rules the jobs rest on "

    <Fact> Public Sub ApprovalStatusRollsUpToTheChangeAndTheConsoleListsOnlyMine()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Roll-up change"))
        OpenChange(s, changeId)
        s.PostBack("Change.aspx", Nothing, "ApprovalsButton")
        s.PostBack("ChangeApprovals.aspx", Fields("IndividualApprover", "on"), eventTarget:="IndividualApprover")
        ' Two individual approvals are saved: one for the test agent and one for admin.
        s.PostBack("ChangeApprovals.aspx", Fields("IndividualApprover", "on", "ApproverName", Agent, "Comments", "Mine", "Sequence", "1"), "SaveApproval")
        ' ClearApproval and a fresh IndividualApprover postback make the second save a new row.
        s.PostBack("ChangeApprovals.aspx", Nothing, "ClearApproval")
        s.PostBack("ChangeApprovals.aspx", Fields("IndividualApprover", "on"), eventTarget:="IndividualApprover")
        s.PostBack("ChangeApprovals.aspx", Fields("IndividualApprover", "on", "ApproverName", "admin", "Comments", "Someone else's", "Sequence", "2"), "SaveApproval")
        ' While any approval is pending, the change's ApprovalStatus is Pending Approval.
        Assert.Equal("Pending Approval", Scalar("SELECT ApprovalStatus FROM Change WHERE ChangeID = @p0", changeId))

        s.GetPage("ChangeConsole.aspx")
        Dim pending = s.PostBack("ChangeConsole.aspx", Nothing, "PendingApprovalsButton")
        ' The console lists only approvals addressed to the logged-in agent, so admin's approval
        ' is absent.
        Assert.Contains("Mine", pending)
        Assert.DoesNotContain("Someone else", pending)

        ' One of two approved: the change stays pending; both approved: the change is approved.
        s.PostBack("ChangeConsole.aspx", Nothing, eventTarget:=ConsoleLink(pending, changeId, "Mine", "Approve?"))
        ' One of the two approvals is approved, so the change stays Pending Approval.
        Assert.Equal("Pending Approval", Scalar("SELECT ApprovalStatus FROM Change WHERE ChangeID = @p0", changeId))
        ' Reassigns the second approval to the test agent directly in the database, so the console
        ' will list it. The doubled '' is the SQL escape for the apostrophe in the comment.
        WebSession.DbScalar("UPDATE Approval SET ApproverName = @p0 WHERE EAModuleID = @p1 AND Comments = 'Someone else''s'", Agent, changeId)
        ' The pending list is reloaded so it includes the reassigned approval.
        pending = s.PostBack("ChangeConsole.aspx", Nothing, "PendingApprovalsButton")
        s.PostBack("ChangeConsole.aspx", Nothing, eventTarget:=ConsoleLink(pending, changeId, "Someone else's", "Approve?"))
        ' Once both approvals are approved, the change becomes Approved.
        Assert.Equal("Approved", Scalar("SELECT ApprovalStatus FROM Change WHERE ChangeID = @p0", changeId))
    End Sub

    <Fact> Public Sub SearchesRejectBadInputAndDuplicatesAreRefused()
        Dim s = LoggedIn()
        s.GetPage("ChangeSearch.aspx")
        ' A ChangeID that is not all digits, such as 12a, is refused before any search runs.
        Assert.Contains("ChangeID is not a Numeric", Message(s.PostBack("ChangeSearch.aspx", Fields("ChangeID", "12a"), "QuickSearch")))
        ' ChangeID is posted as "" so the advanced criterion is what gets checked. A malformed
        ' comparison is refused.
        Assert.Contains("Advanced Search Criteria is invalid", Message(s.PostBack("ChangeSearch.aspx", Fields("ChangeID", "", "AdvancedSearchCriteria", "Summary = = 'x'"), "QuickSearch")))
        ' A subquery in the criterion is refused as invalid, just as a syntax error is.
        Assert.Contains("Advanced Search Criteria is invalid", Message(s.PostBack("ChangeSearch.aspx", Fields("ChangeID", "", "AdvancedSearchCriteria", "ContactID in (select AgentID from Agents)"), "QuickSearch")))
        s.GetPage("TaskSearch.aspx")
        ' The task search refuses a criterion that names a column it does not have.
        Assert.Contains("Advanced Search Criteria is invalid", Message(s.PostBack("TaskSearch.aspx", Fields("AdvancedSearchCriteria", "Summery = 'x'"), "QuickSearch")))

        ' The same attribute twice on one change, the same file twice on one change.
        Dim changeId = NewChange(s, Unique("Duplicate change"))
        OpenChange(s, changeId)
        s.PostBack("Change.aspx", Nothing, "Attributes")
        ' AttributesList " " makes the typed name Window count. It is saved once with the value
        ' Sunday.
        s.PostBack("ChangeAttributes.aspx", Fields("AttributesList", " ", "Attribute", "Window", "AttributeValueTextBox", "Sunday"), "SaveAttribute")
        s.GetPage("ChangeAttributes.aspx")
        ' A second Window attribute on the same change is refused, even with a different value.
        Assert.Contains("This Attribute already exists", Message(s.PostBack("ChangeAttributes.aspx", Fields("AttributesList", " ", "Attribute", "Window", "AttributeValueTextBox", "Monday"), "SaveAttribute")))
        s.PostBack("ChangeAttributes.aspx", Nothing, "Attachments")
        Dim name = Unique("twice").Replace(" ", "-") & ".txt"
        ' The same file name is uploaded twice to one change. The second upload is refused
        ' whatever its content.
        Upload(s, "ChangeAttachments.aspx", name, "one", "AddAttachment")
        Dim again = Upload(s, "ChangeAttachments.aspx", name, "two", "AddAttachment").Content.ReadAsStringAsync().Result
        Assert.Contains("A file by this name is already attached to the Change", Message(again))
    End Sub

    <Fact> Public Sub DeletingAChangeRemovesItsTasksWorklogsAndApprovals()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Cascade change"))
        Dim taskId = NewTask(s, changeId, Unique("Cascade task"))
        OpenChange(s, changeId)
        s.PostBack("Change.aspx", Nothing, "Worklogs")
        ' One worklog and one approval are added, and the next assertions confirm both exist
        ' before the delete.
        s.PostBack("ChangeWorklog.aspx", Fields("WorklogEntry", "Work", "WorklogDuration", "1"), "AddWorklog")
        ' The worklog page's ApprovalsButton leads to ChangeApprovals.aspx.
        s.PostBack("ChangeWorklog.aspx", Nothing, "ApprovalsButton")
        s.PostBack("ChangeApprovals.aspx", Fields("IndividualApprover", "on"), eventTarget:="IndividualApprover")
        s.PostBack("ChangeApprovals.aspx", Fields("IndividualApprover", "on", "ApproverName", Agent, "Comments", "Cascade", "Sequence", "1"), "SaveApproval")
        Assert.Equal("1", Scalar("SELECT count(*) FROM ChangeWorkLog WHERE ChangeID = @p0", changeId))
        Assert.Equal("1", Scalar("SELECT count(*) FROM Approval WHERE EAModule = 'Change' AND EAModuleID = @p0", changeId))

        OpenChange(s, changeId)
        s.PostBack("Change.aspx", Nothing, "DeleteChange")
        ' Deleting the change after Yes must also remove its task, worklog and approval rows.
        s.PostBack("Change.aspx", Nothing, "YesButton")
        Assert.Equal("0", Scalar("SELECT count(*) FROM Change WHERE ChangeID = @p0", changeId))
        Assert.Equal("0", Scalar("SELECT count(*) FROM Task WHERE TaskID = @p0", taskId))
        Assert.Equal("0", Scalar("SELECT count(*) FROM ChangeWorkLog WHERE ChangeID = @p0", changeId))
        Assert.Equal("0", Scalar("SELECT count(*) FROM Approval WHERE EAModule = 'Change' AND EAModuleID = @p0", changeId))
    End Sub

    ' Starting a new task keeps the change request that was picked in the list.
    <Fact> Public Sub StartingANewTaskKeepsThePickedChangeRequestInTheList()
        Dim s = LoggedIn()
        ' Takes the last option text of the ChangeRequestID list. If the list were empty, Last
        ' would throw.
        Dim picked = Options(s.GetPage("Task.aspx"), "ChangeRequestID").Last()
        Assert.NotEqual("", picked.Trim())
        ' StartNewTask is posted with that change request picked. The returned page's list must
        ' still contain it.
        Dim html = s.PostBack("Task.aspx", Fields("ChangeRequestID", picked), "StartNewTask")
        Assert.Contains(picked, Options(html, "ChangeRequestID"))
    End Sub

#End Region

    ' A search on the attributes tab lists only the open change's own attributes.
    <Fact> Public Sub AnAttributeSearchListsOnlyThisChangesAttributes()
        Dim s = LoggedIn()
        ' Both the attribute name and the other value are unique, so only the inserted row could
        ' match them.
        Dim name = Unique("Rack"), otherValue = Unique("OtherValue")
        Dim changeId = NewChange(s, Unique("Searched change"))
        ' An incident's attribute under the same number and name.
        WebSession.DbScalar("INSERT INTO Attribute (EAModule, EAModuleID, Attribute, AttributeValue) VALUES ('Incident', @p0, @p1, @p2)", changeId, name, otherValue)
        OpenChange(s, changeId)
        s.PostBack("Change.aspx", Nothing, "Attributes")
        ' Searching on the change's attributes tab by that name must not bring up the incident's
        ' value.
        Dim found = s.PostBack("ChangeAttributes.aspx", Fields("Attribute", name, "AttributeValueTextBox", ""), "Search")
        Assert.DoesNotContain(otherValue, found)
    End Sub

    ' The asset picked on a task (from its contact's assets) is the one saved.
    <Fact> Public Sub TheAssetPickedOnATaskIsSaved()
        Dim s = LoggedIn()
        ' The contact ID is a fixed prefix plus 8 hex digits of a new GUID, so each run has its
        ' own contact.
        Dim contact = "i39c" & Guid.NewGuid().ToString("N").Substring(0, 8), asset = Unique("Laptop")
        WebSession.DbScalar("INSERT INTO Contact (ContactID, FirstName, LastName, Phone, EMail, CompanyName) VALUES (@p0, 'Ann', 'Lee', '555-0101', 'ann@example.com', '')", contact)
        ' @p0 fills both Asset and AssetName, and the contact owns the asset.
        WebSession.DbScalar("INSERT INTO Asset (Asset, AssetName, Owner) VALUES (@p0, @p0, @p1)", asset, contact)
        Dim changeId = NewChange(s, Unique("Asset change"))
        OpenChange(s, changeId)
        s.PostBack("Change.aspx", Nothing, "CreateTask")
        ' Choosing the contact is a postback that fills AssetDropDownList with that contact's
        ' assets. The new asset must be among them.
        Assert.Contains(asset, Options(s.PostBack("Task.aspx", Fields("ContactID", contact), eventTarget:="ContactID"), "AssetDropDownList"))
        Dim f = TaskFields(changeId, Unique("Asset task"))
        f("AssetDropDownList") = asset
        Dim id = CInt(Field(s.PostBack("Task.aspx", f, "SaveTask"), "DBID"))
        ' TaskAssetID stores the picked asset's Asset value.
        Assert.Equal(asset, Scalar("SELECT TaskAssetID FROM Task WHERE TaskID = @p0", id))
    End Sub

    ' A worklog picked after coming back to the task's worklogs is the one saved, not the one picked before leaving.
    <Fact> Public Sub TheWorklogPickedAfterComingBackIsTheOneSaved()
        Dim s = LoggedIn()
        ' NewTask leaves the session on the saved task, so its Worklog button is posted next.
        Dim taskId = NewTask(s, NewChange(s, Unique("Worklog pick change")), Unique("Worklog pick task"))
        s.PostBack("Task.aspx", Nothing, "Worklog")
        s.PostBack("TaskWorklog.aspx", Fields("WorklogEntry", "First entry", "WorklogDuration", "1"), "AddWorklog")
        Dim listed = s.PostBack("TaskWorklog.aspx", Fields("WorklogEntry", "Second entry", "WorklogDuration", "2"), "AddWorklog")
        ' The first entry has the lower ID and the second the higher one, as both belong only to
        ' this new task.
        Dim first = Scalar("SELECT min(TaskWorkLogID) FROM TaskWorkLog WHERE TaskID = @p0", taskId)
        Dim second = Scalar("SELECT max(TaskWorkLogID) FROM TaskWorkLog WHERE TaskID = @p0", taskId)
        ' Selects the first entry, then leaves through the Associations button.
        s.PostBack("TaskWorklog.aspx", Nothing, eventTarget:=LinkTarget(listed, first))
        s.PostBack("TaskWorklog.aspx", Nothing, "Associations")
        ' Comes back to the worklogs with a plain GET and selects the second entry from that list.
        listed = s.GetPage("TaskWorklog.aspx")
        s.PostBack("TaskWorklog.aspx", Nothing, eventTarget:=LinkTarget(listed, second))
        s.PostBack("TaskWorklog.aspx", Fields("WorklogEntry", "Second entry (changed)"), "AddWorklog")
        ' The save after returning must change only the second entry. The first entry's comment
        ' stays as written.
        Assert.Equal("First entry", Scalar("SELECT Comments FROM TaskWorkLog WHERE TaskWorkLogID = @p0", CInt(first)))
        Assert.Equal("Second entry (changed)", Scalar("SELECT Comments FROM TaskWorkLog WHERE TaskWorkLogID = @p0", CInt(second)))
    End Sub

    ' The task search's Start Date finds a task that starts later that day.
    <Fact> Public Sub TheTaskSearchFindsATaskByItsStartDay()
        Dim s = LoggedIn()
        Dim summary = Unique("Start day task")
        NewTask(s, NewChange(s, Unique("Start day change")), summary)
        s.GetPage("TaskSearch.aspx")
        ' SDate gives only the day. The task created by NewTask starts late that evening and must
        ' still match.
        Dim found = s.PostBack("TaskSearch.aspx", Fields("AdvancedSearchCriteria", "Summary = '" & summary & "'", "SDate", "12/20/2026"), "QuickSearch")
        Assert.Contains("Displaying 1-1 of 1", found)
    End Sub

    ' An agent who may read Change but lacks Global View finds his own and unassigned tasks, not another's.
    <Fact> Public Sub TheTaskSearchOfAnAgentWithoutGlobalViewListsHisOwnAndUnassignedTasks()
        Dim reader = "i8reader", summary = Unique("Reader task")
        ' The reader agent is deleted and inserted again, so each run starts from the same row and
        ' password.
        WebSession.DbScalar("DELETE FROM Agents WHERE AgentID = @p0", reader)
        WebSession.DbScalar("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language, EMailAddress) VALUES (@p0, @p0, 'pw', 'Logged Out', 'English', @p0 || '@localhost')", reader)
        WebSession.DbScalar("INSERT INTO Groups (GroupName, GroupStatus) SELECT 'I8 Change Readers', 'Active' WHERE NOT EXISTS (SELECT 1 FROM Groups WHERE GroupName = 'I8 Change Readers')")
        WebSession.DbScalar("INSERT INTO GroupMembers (GroupID, AgentID) SELECT GroupID, @p0 FROM Groups WHERE GroupName = 'I8 Change Readers' ON CONFLICT DO NOTHING", reader)
        ' The group is granted Read on Change and nothing more. This agent therefore has no Global
        ' View.
        WebSession.DbScalar("INSERT INTO GroupPermissions (GroupID, PermissionType, EAModule) SELECT GroupID, 'Read', 'Change' FROM Groups WHERE GroupName = 'I8 Change Readers' ON CONFLICT DO NOTHING")
        ' Three tasks share the unique summary prefix: one assigned to admin, one to the reader,
        ' and one with no assignee.
        WebSession.DbScalar("INSERT INTO Task (Summary, Status, AssignedTo) VALUES (@p0 || ' other', 'New', 'admin'), (@p0 || ' mine', 'New', @p1), (@p0 || ' open', 'New', NULL)", summary, reader)
        ' A plain login is used, without LoggedIn's retries or Referer header.
        Dim s As New WebSession()
        s.Login(reader, "pw")
        s.GetPage("TaskSearch.aspx")
        ' The like pattern ends in " %", so it matches all three tasks by their suffixes.
        Dim found = s.PostBack("TaskSearch.aspx", Fields("AdvancedSearchCriteria", "Summary like '" & summary & " %'"), "QuickSearch")
        ' The grid id here is DataGrid1, with a capital G, unlike the change console's Datagrid1.
        Dim grid = Regex.Match(found, "<table[^>]*id=""DataGrid1"".*?</table>", RegexOptions.Singleline).Value
        Assert.Contains(summary & " mine", grid)
        Assert.Contains(summary & " open", grid)
        ' Only the admin's task must be missing from the grid.
        Assert.DoesNotContain(summary & " other", grid)
    End Sub

    ' The change search's Start Date finds a change that starts later that day.
    <Fact> Public Sub TheChangeSearchFindsAChangeByItsStartDay()
        Dim s = LoggedIn()
        Dim summary = Unique("Start day change")
        NewChange(s, summary)
        s.GetPage("Change.aspx")
        ' NewChange leaves the session on the saved change. Setting ActualStartDate on it gives
        ' the start-day search a value to match.
        s.PostBack("Change.aspx", Fields("ActualStartDate", "12/20/2026 10:00:00 PM"), "SaveChange")
        s.GetPage("ChangeSearch.aspx")
        ' SDate gives only the day. The change's start time late that evening must still match.
        Dim found = s.PostBack("ChangeSearch.aspx", Fields("AdvancedSearchCriteria", "Summary = '" & summary & "'", "SDate", "12/20/2026"), "QuickSearch")
        Assert.Contains("Displaying 1-1 of 1", found)
    End Sub

    ' The change worklog picked after coming back is the one saved, not the one picked before.
    <Fact> Public Sub TheChangeWorklogPickedAfterComingBackIsTheOneSaved()
        Dim s = LoggedIn()
        Dim changeId = NewChange(s, Unique("Change worklog pick"))
        ' NewChange leaves the saved change open, so its Worklogs button works without reopening
        ' it.
        s.PostBack("Change.aspx", Nothing, "Worklogs")
        s.PostBack("ChangeWorklog.aspx", Fields("WorklogEntry", "First entry", "WorklogDuration", "1"), "AddWorklog")
        Dim listed = s.PostBack("ChangeWorklog.aspx", Fields("WorklogEntry", "Second entry", "WorklogDuration", "2"), "AddWorklog")
        Dim first = Scalar("SELECT min(ChangeWorkLogID) FROM ChangeWorkLog WHERE ChangeID = @p0", changeId)
        Dim second = Scalar("SELECT max(ChangeWorkLogID) FROM ChangeWorkLog WHERE ChangeID = @p0", changeId)
        ' Selects the first entry, then leaves through ApprovalsButton.
        s.PostBack("ChangeWorklog.aspx", Nothing, eventTarget:=LinkTarget(listed, first))
        s.PostBack("ChangeWorklog.aspx", Nothing, "ApprovalsButton")
        ' Comes back to the worklogs with a plain GET and selects the second entry from that list.
        listed = s.GetPage("ChangeWorklog.aspx")
        s.PostBack("ChangeWorklog.aspx", Nothing, eventTarget:=LinkTarget(listed, second))
        s.PostBack("ChangeWorklog.aspx", Fields("WorklogEntry", "Second entry (changed)"), "AddWorklog")
        ' The save after returning must change only the second entry. The first entry's comment
        ' stays as written.
        Assert.Equal("First entry", Scalar("SELECT Comments FROM ChangeWorkLog WHERE ChangeWorkLogID = @p0", CInt(first)))
        Assert.Equal("Second entry (changed)", Scalar("SELECT Comments FROM ChangeWorkLog WHERE ChangeWorkLogID = @p0", CInt(second)))
    End Sub

End Class
