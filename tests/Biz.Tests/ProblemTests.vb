Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Problems and known errors: one test a job, then the rules they rest on.</summary>
Public Class ProblemTests

    ''' <summary>
    ''' Builds a form-field map from alternating names and values. F("Status", "New", "Priority",
    ''' "3") gives Status=New and Priority=3. The loop stops at Length-2, so with an odd count the
    ''' last name has no value and is dropped. A name given twice keeps its later value, and F()
    ''' with no arguments gives an empty map.
    ''' </summary>
    Private Shared Function F(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 2 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    Private Shared Function Message(html As String) As String
        ' Returns the text of the first MsgBox call in the page. For MsgBox "  Please enter a
        ' Summary." the group runs from after the opening quote to the next double quote and is
        ' trimmed to Please enter a Summary. With no MsgBox in the page the group is unmatched and
        ' its Value is empty, so an assert on the message fails with an empty actual value rather
        ' than throwing.
        Dim m = Regex.Match(html, "MsgBox\s*""\s*([^""]*)").Groups(1).Value.Trim()
        Return m
    End Function

    ' The tests' own agent, a member of Administrators, so that other parts' tests changing admin's settings
    ' (its language, say) do not reach these sessions.
    Private Const Agent As String = "i7tester"

    ''' <summary>
    ''' Makes sure the test agent exists, has a known password and English as its language, and is
    ''' in group 1, then logs in. Each step either checks first or overwrites, so an agent left by
    ''' an earlier run is handled the same as a new one.
    ''' </summary>
    Private Shared Function Login() As WebSession
        ' Db returns the count as text, so "0" means the agent row is absent.
        If Db("SELECT count(*) FROM Agents WHERE AgentID = @p0", Agent) = "0" Then
            Db("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language, EMailAddress, AgentStatus) VALUES (@p0, 'Problem tester', 'i7', 'Logged Out', 'English', 'i7tester@localhost', 'Available') RETURNING 1", Agent)
        End If
        ' Runs on every login, so a password or language changed since the last run is set back
        ' before the session starts.
        Db("UPDATE Agents SET AgentPassword = 'i7', Language = 'English' WHERE AgentID = @p0 RETURNING 1", Agent)
        ' The membership row is added only when absent, so repeated logins never create a second
        ' GroupMembers row.
        If Db("SELECT count(*) FROM GroupMembers WHERE GroupID = 1 AND AgentID = @p0", Agent) = "0" Then
            Db("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (1, @p0) RETURNING 1", Agent)
        End If
        ' A login that could not read its settings (another part's test holding the shared EAConfiguration
        ' row, say) has no display language; such a session is dropped and the login made again.
        For attempt = 1 To 3
            ' A fresh session on each attempt, so a session whose login missed its settings is
            ' dropped instead of reused.
            Dim s As New WebSession()
            ' A browser sends the page it came from; the search pages keep Request.UrlReferrer on first load.
            Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
            client.DefaultRequestHeaders.Referrer = New Uri(WebSession.BaseUrl & "Console.aspx")
            s.Login(Agent, "i7")
            ' The label text on the Problem page is the sign that the session has its display
            ' language. On the third attempt the session is returned even without it, so the test
            ' goes on and fails at its own asserts.
            If s.GetPage("Problem.aspx").Contains("id=""ProblemLabel"">Problem<") OrElse attempt = 3 Then Return s
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Ticks is a long digit string; Substring(8) drops its first eight digits and keeps the
    ''' fast-changing tail. For example 123456789012345678 gives 9012345678. Summaries, names and
    ''' criteria built with it stay distinct between calls and between runs.
    ''' </summary>
    Private Shared Function Stamp() As String
        Return DateTime.Now.Ticks.ToString().Substring(8)
    End Function

    Private Shared Function Db(sql As String, ParamArray args() As Object) As String
        Return Convert.ToString(WebSession.DbScalar(sql, args))
    End Function

    ''' <summary>A new problem through the page: reproducible, categorised, assigned; its ID.</summary>
    Private Shared Function CreateProblem(s As WebSession, summary As String) As Integer
        ' The page is loaded before any postback, as a browser would load it.
        s.GetPage("Problem.aspx")
        ' Starts a new problem so the save below adds a row. The tests that call this helper twice
        ' in one session count on getting two separate IDs.
        s.PostBack("Problem.aspx", F(), "StartNewProblem")
        ' Each postback names its own control as the event target, one field at a time, so that
        ' field's change handling runs before the next field is set. The order is kept:
        ' reproducible, then product, version and group.
        s.PostBack("Problem.aspx", F("YesReproduce", "on"), Nothing, "YesReproduce")
        s.PostBack("Problem.aspx", F("Product", "Printer"), Nothing, "Product")
        s.PostBack("Problem.aspx", F("Version", "LaserJet 4"), Nothing, "Version")
        s.PostBack("Problem.aspx", F("AssignedToGroup", "Administrators"), Nothing, "AssignedToGroup")
        Dim html = s.PostBack("Problem.aspx", F("FirstName", "Pat", "LastName", "Tester", "Phone", "555-1234", "Status", "New",
                                               "Priority", "3", "Summary", summary, "AssignedTo", "admin"), "SaveIncident")
        ' The new ID is found by its summary. Callers put Stamp digits in each summary, so
        ' max(ProblemID) finds this call's row even when earlier runs left other problems.
        Return CInt(Db("SELECT max(ProblemID) FROM Problem WHERE Summary = @p0", summary))
    End Function

    ''' <summary>Finds problems through the problem search (advanced criteria) and opens the first row.</summary>
    Private Shared Function SearchAndOpenProblem(s As WebSession, criteria As String) As String
        ' Runs the advanced criteria through QuickSearch; criteria is query text such as Summary =
        ' 'x' or ProblemID = 42.
        s.GetPage("ProblemSearch.aspx")
        Dim html = s.PostBack("ProblemSearch.aspx", F("AdvancedSearchCriteria", criteria), "QuickSearch")
        For i = 1 To 2 ' a first click on results older than the last save refreshes them
            ' DataGrid1$ctl02$ctl00 is the first control of the grid's first data row. The loop
            ' clicks it at most twice and stops as soon as the session's URL is on Problem.aspx.
            ' The HTML of the last click is returned whether or not it navigated.
            html = s.PostBack("ProblemSearch.aspx", Nothing, Nothing, "DataGrid1$ctl02$ctl00")
            If s.Url.AbsolutePath.EndsWith("Problem.aspx") Then Exit For
        Next
        Return html
    End Function

    <Fact> Public Sub ProblemIsCreatedReproducibleCategorisedAssigned()
        Dim s = Login()
        s.GetPage("Problem.aspx")
        ' A save with an empty Summary must be refused with its message before any problem is
        ' made.
        Dim html = s.PostBack("Problem.aspx", F("FirstName", "Pat", "LastName", "Tester", "Phone", "555", "Status", "New", "Priority", "3", "Summary", ""), "SaveIncident")
        Assert.Equal("Please enter a Summary.", Message(html))
        ' A last name longer than its column is not saved, and the user is told.
        html = s.PostBack("Problem.aspx", F("FirstName", "Pat", "LastName", New String("T"c, 101), "Phone", "555", "Status", "New", "Priority", "3", "Summary", "Long name"), "SaveIncident")
        Assert.Contains("value too long", Message(html))
        ' The stamped summary is what CreateProblem uses to find the new ID, and what the column
        ' checks below rely on.
        Dim summary = "Printer jams " & Stamp()
        Dim id = CreateProblem(s, summary)
        Assert.True(id > 0)
        ' Each column is read back as text. The checkbox gives "True", Product is stored in Tier1
        ' and Version in Tier2, and group and agent come from the same form save.
        Assert.Equal("True", Db("SELECT Reproducible FROM Problem WHERE ProblemID = @p0", id))
        Assert.Equal("Printer", Db("SELECT Tier1 FROM Problem WHERE ProblemID = @p0", id))
        Assert.Equal("LaserJet 4", Db("SELECT Tier2 FROM Problem WHERE ProblemID = @p0", id))
        Assert.Equal("Administrators", Db("SELECT AssignedToGroup FROM Problem WHERE ProblemID = @p0", id))
        Assert.Equal("admin", Db("SELECT AssignedTo FROM Problem WHERE ProblemID = @p0", id))
    End Sub

    <Fact> Public Sub Rule_StatusReasonKeepsOneBlankChoiceOverPostbacks()
        Dim s = Login()
        ' The page is loaded fresh so the StatusReason list starts from its first render.
        s.GetPage("Problem.aspx")
        s.PostBack("Problem.aspx", F("YesReproduce", "on"), Nothing, "YesReproduce")
        ' A second postback from the same checkbox. A list that added its blank choice on each
        ' postback would now show two.
        Dim html = s.PostBack("Problem.aspx", F(), Nothing, "YesReproduce")
        ' Singleline lets .*? cross line breaks, so the capture is the whole inner text of the
        ' StatusReason select, up to its first </select>.
        Dim list = Regex.Match(html, "<select[^>]*id=""StatusReason""[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        ' Counts options whose value is empty or only whitespace; exactly one must be left.
        Assert.Equal(1, Regex.Matches(list, "<option[^>]*value=""\s*"">").Count)
    End Sub


    <Fact> Public Sub ProblemIsFoundChangedPrintedAndDeletedAfterYes()
        Dim s = Login()
        Dim summary = "Scanner fails " & Stamp()
        Dim id = CreateProblem(s, summary)
        ' Clears the group directly in the database, so the record opens later with no group for
        ' the assignee-list check.
        Db("UPDATE Problem SET AssignedToGroup = NULL WHERE ProblemID = @p0 RETURNING 1", id)
        s.GetPage("ProblemSearch.aspx")
        ' A Start Date that cannot be parsed must stop the search with the date-format message.
        Dim html = s.PostBack("ProblemSearch.aspx", F("SDate", "not a date"), "QuickSearch")
        Assert.Contains("The Start Date is not a correct Date / Time format", Message(html))
        ' After the open-problems link, a search of one's own keeps its results over the next postbacks.
        s.PostBack("ProblemSearch.aspx", Nothing, Nothing, "LinkButton2")
        ' The summary is quoted inside the criteria text. Its Stamp digits make it match only this
        ' problem, so the first row is the one just made.
        html = SearchAndOpenProblem(s, "Summary = '" & summary & "'")
        ' The opened page shows "Problem <id>", which proves the first result was this problem.
        Assert.Contains("Problem " & id, html)
        ' With no group the assignee list still offers every agent.
        Assert.Contains(">" & Agent & "<", Regex.Match(html, "name=""AssignedTo"".*?</select>", RegexOptions.Singleline).Value)
        ' A fractional Sequence is refused, and the message names the Sequence field.
        html = s.PostBack("Problem.aspx", F("Sequence", "1.5"), "SaveIncident")
        Assert.Contains("Sequence", Message(html))
        ' Sequence is sent empty so that this save passes validation. The new summary and status
        ' are then read back as one "summary|Open" string.
        s.PostBack("Problem.aspx", F("Sequence", "", "Summary", summary & " changed", "Status", "Open"), "SaveIncident")
        Assert.Equal(summary & " changed|Open", Db("SELECT Summary || '|' || Status FROM Problem WHERE ProblemID = @p0", id))
        ' PrintIncident returns the file as the response body; %PDF is how every PDF file begins.
        html = s.PostBack("Problem.aspx", Nothing, "PrintIncident")
        Assert.StartsWith("%PDF", html)
        s.GetPage("Problem.aspx")
        ' Delete asks first. NoButton must leave the row (count 1) and YesButton must remove it
        ' (count 0).
        s.PostBack("Problem.aspx", Nothing, "DeleteIncident")
        s.PostBack("Problem.aspx", Nothing, "NoButton")
        Assert.Equal("1", Db("SELECT count(*) FROM Problem WHERE ProblemID = @p0", id))
        s.PostBack("Problem.aspx", Nothing, "DeleteIncident")
        s.PostBack("Problem.aspx", Nothing, "YesButton")
        Assert.Equal("0", Db("SELECT count(*) FROM Problem WHERE ProblemID = @p0", id))
    End Sub

    <Fact> Public Sub ResultClickedAfterSavingAProblemInTheSameSessionOpensIt()
        Dim s = Login()
        CreateProblem(s, "Plotter stalls " & Stamp())
        ' The search page is loaded and searched before the second save, so its grid is built
        ' before that save.
        s.GetPage("ProblemSearch.aspx")
        s.PostBack("ProblemSearch.aspx", F(), "QuickSearch")
        ' The pause puts the next save clearly later than the search results, so the grid is older
        ' than the session's last save when the row is clicked.
        Threading.Thread.Sleep(1500)
        ' The same person saves another problem (in another tab) before picking a result.
        CreateProblem(s, "Plotter jams " & Stamp())
        ' One click only, without the helper's retry loop: the first click on a stale grid must
        ' still open the record.
        s.PostBack("ProblemSearch.aspx", Nothing, Nothing, "DataGrid1$ctl02$ctl00")
        Assert.EndsWith("/Problem.aspx", s.Url.AbsolutePath)
    End Sub


    <Fact> Public Sub KnownErrorFromProblemFoundBySavedCriterionChangedPrintedDeleted()
        Dim s = Login()
        Dim summary = "Toner smears " & Stamp()
        Dim pid = CreateProblem(s, summary)
        s.GetPage("Problem.aspx")
        ' Creating a known error from the open problem stores the new KnownErrorID on the problem
        ' row, which is read next.
        Dim html = s.PostBack("Problem.aspx", Nothing, "CreateKnownError")
        Dim keid = CInt(Db("SELECT KnownErrorID FROM Problem WHERE ProblemID = @p0", pid))
        ' The known error takes the problem's summary.
        Assert.Equal(summary, Db("SELECT Summary FROM KnownError WHERE KnownErrorID = @p0", keid))
        ' Clears the known error's group so the assignee list can be checked with no group.
        Db("UPDATE KnownError SET AssignedToGroup = NULL WHERE KnownErrorID = @p0 RETURNING 1", keid)
        s.GetPage("KnownErrorSearch.aspx")
        ' An unknown column name in the criteria must be refused at save time with the
        ' invalid-criteria message.
        html = s.PostBack("KnownErrorSearch.aspx", F("AdvancedSearchCriteria", "Summry = 1"), "SaveCriteria")
        Assert.Contains("The Advanced Search Criteria is invalid", Message(html))
        Dim criterion = "Summary = '" & summary & "'"
        s.PostBack("KnownErrorSearch.aspx", F("AdvancedSearchCriteria", criterion), "SaveCriteria")
        ' Counting on EAModule 'KnownError' and the exact text shows the criterion was saved once,
        ' and under the known error module.
        Assert.Equal("1", Db("SELECT count(*) FROM SearchCriteria WHERE EAModule = 'KnownError' AND Criteria = @p0", criterion))
        ' Clear empties the form so the search below runs only from the saved criterion chosen in
        ' PreSavedCriteria.
        s.PostBack("KnownErrorSearch.aspx", Nothing, "ClearButton")
        html = s.PostBack("KnownErrorSearch.aspx", F("PreSavedCriteria", criterion), "QuickSearch")
        ' "Displaying 1-1 of 1" shows the saved criterion matched exactly this known error.
        Assert.Contains("Displaying 1-1 of 1", html)
        For i = 1 To 2
            ' Same two-click rule as SearchAndOpenProblem, here on the known error grid and page.
            html = s.PostBack("KnownErrorSearch.aspx", Nothing, Nothing, "DataGrid1$ctl02$ctl00")
            If s.Url.AbsolutePath.EndsWith("KnownError.aspx") Then Exit For
        Next
        Assert.EndsWith("KnownError.aspx", s.Url.AbsolutePath)
        ' With no group the assignee list still offers every agent.
        Assert.Contains(">" & Agent & "<", Regex.Match(html, "name=""AssignedTo"".*?</select>", RegexOptions.Singleline).Value)
        ' An empty Summary is refused on the known error page too.
        html = s.PostBack("KnownError.aspx", F("Summary", ""), "SaveIncident")
        Assert.Equal("Please enter a Summary.", Message(html))
        ' The summary and status are read back from KnownError together as one "summary|Open"
        ' string.
        s.PostBack("KnownError.aspx", F("Summary", summary & " changed", "Status", "Open"), "SaveIncident")
        Assert.Equal(summary & " changed|Open", Db("SELECT Summary || '|' || Status FROM KnownError WHERE KnownErrorID = @p0", keid))
        html = s.PostBack("KnownError.aspx", Nothing, "PrintIncident")
        Assert.StartsWith("%PDF", html)
        ' Knowledge created with the known error ID box left empty: the entry is made and the button says so.
        s.GetPage("KnownError.aspx")
        ' KnownErrorDBID is posted empty to cover the case where that box is blank.
        html = s.PostBack("KnownError.aspx", F("KnownErrorDBID", ""), "CreateKB")
        ' The knowledge entry takes the changed summary, which is unique by its Stamp digits, and
        ' max picks its KBID.
        Dim kbid = Db("SELECT max(KBID) FROM KnowledgeBase WHERE KBSummary = @p0", summary & " changed")
        ' The button's caption carries the new KB number, e.g. value="KB 17 Created!".
        Assert.Contains("value=""KB " & kbid & " Created!""", html)
        s.GetPage("KnownError.aspx")
        ' Same No-then-Yes delete check as the problem page, against KnownError.
        s.PostBack("KnownError.aspx", Nothing, "DeleteIncident")
        s.PostBack("KnownError.aspx", Nothing, "NoButton")
        Assert.Equal("1", Db("SELECT count(*) FROM KnownError WHERE KnownErrorID = @p0", keid))
        s.PostBack("KnownError.aspx", Nothing, "DeleteIncident")
        s.PostBack("KnownError.aspx", Nothing, "YesButton")
        Assert.Equal("0", Db("SELECT count(*) FROM KnownError WHERE KnownErrorID = @p0", keid))
    End Sub

    ''' <summary>A known error search criterion deleted: the agent's incident criterion of the same text stays.</summary>
    <Fact> Public Sub Rule_KnownErrorSearchCriterionDeleteKeepsTheIncidentOne()
        Dim s = Login()
        Dim criterion = "Summary = 'Twin " & Stamp() & "'"
        ' An Incident criterion with the same text is inserted for this agent directly, so it
        ' exists before the known error one.
        Db("INSERT INTO SearchCriteria (AgentID, EAModule, Criteria) VALUES (@p0, 'Incident', @p1) RETURNING 1", Agent, criterion)
        s.GetPage("KnownErrorSearch.aspx")
        s.PostBack("KnownErrorSearch.aspx", F("AdvancedSearchCriteria", criterion), "SaveCriteria")
        ' Two rows share the text after the save: the Incident one and the new KnownError one.
        Assert.Equal("2", Db("SELECT count(*) FROM SearchCriteria WHERE Criteria = @p0", criterion))
        ' Delete asks for confirmation; Yes carries the same picked criterion text.
        s.PostBack("KnownErrorSearch.aspx", F("PreSavedCriteria", criterion), "DeletePreSavedCriteria")
        s.PostBack("KnownErrorSearch.aspx", F("PreSavedCriteria", criterion), "Yes")
        ' string_agg over the rows left must be exactly "Incident": the known error row is gone
        ' and the incident row stays.
        Assert.Equal("Incident", Db("SELECT string_agg(EAModule, '|') FROM SearchCriteria WHERE Criteria = @p0", criterion))
    End Sub

    <Fact> Public Sub Rule_KnownErrorFromProblemKeepsItsUrgencyAndCreateDate()
        Dim s = Login()
        Dim pid = CreateProblem(s, "Fuser hot " & Stamp())
        s.GetPage("Problem.aspx")
        ' Urgency High is posted with the same request that creates the known error, so it must
        ' reach the new row.
        s.PostBack("Problem.aspx", F("Urgency", "High"), "CreateKnownError")
        Dim keid = CInt(Db("SELECT KnownErrorID FROM Problem WHERE ProblemID = @p0", pid))
        ' A PostgreSQL boolean concatenated to text prints as true or false, so "High|true" means
        ' the urgency was copied and CreateDate is set.
        Assert.Equal("High|true", Db("SELECT Urgency || '|' || (CreateDate IS NOT NULL) FROM KnownError WHERE KnownErrorID = @p0", keid))
    End Sub


    ''' <summary>A known error created from a new problem, opened; its ID.</summary>
    Private Shared Function CreateKnownError(s As WebSession, summary As String) As Integer
        ' The known error starts from a fresh problem, which becomes the session's open problem.
        Dim pid = CreateProblem(s, summary)
        s.GetPage("Problem.aspx")
        ' The same button is posted twice before the ID is read. The ID comes from the problem's
        ' KnownErrorID column, not from the page either click returns.
        s.PostBack("Problem.aspx", Nothing, "CreateKnownError")
        s.PostBack("Problem.aspx", Nothing, "CreateKnownError")
        Return CInt(Db("SELECT KnownErrorID FROM Problem WHERE ProblemID = @p0", pid))
    End Function

    ''' <summary>An incident logged through the Incident page for a new contact; its ID (it stays the session's incident).</summary>
    Private Shared Function CreateIncident(s As WebSession, summary As String) As Integer
        ' A stamped contact ID, so each call makes a new contact without clashing with rows left
        ' by earlier runs.
        Dim contact = "i7c" & Stamp()
        Db("INSERT INTO Contact (ContactID, FirstName, LastName, Phone, EMail, CompanyName) VALUES (@p0, 'Ann', 'Lee', '555-0101', 'ann@example.com', '') RETURNING 1", contact)
        ' FormValues reads the page's form fields. If an incident is already loaded, a new one is
        ' started so the save adds a row instead of changing that one.
        If WebSession.FormValues(s.GetPage("Incident.aspx"))("IncidentID") <> "" Then s.PostBack("Incident.aspx", Nothing, "StartNewIncident")
        ' Picking the contact through its own postback fills the contact fields before the save.
        s.PostBack("Incident.aspx", F("ContactID", contact), Nothing, "ContactID")
        s.PostBack("Incident.aspx", F("Status", "New", "Priority", "3", "Summary", summary), "SaveIncident")
        ' The new incident's ID is found by its stamped summary.
        Return CInt(Db("SELECT max(IncidentID) FROM Incident WHERE Summary = @p0", summary))
    End Function

    <Fact> Public Sub ProblemFromIncidentRelatedIncidentsResolvedWithIt()
        Dim s = Login()
        Dim t = Stamp()
        Dim a = CreateIncident(s, "Paper feed A " & t)
        s.GetPage("Incident.aspx")
        ' Creating a problem from the open incident links them through Incident.ProblemID.
        s.PostBack("Incident.aspx", Nothing, "CreateProblem")
        Dim pid = CInt(Db("SELECT ProblemID FROM Incident WHERE IncidentID = @p0", a))
        Assert.Equal("Paper feed A " & t, Db("SELECT Summary FROM Problem WHERE ProblemID = @p0", pid))
        ' Opening the problem by its ID makes it the session's problem again before the second
        ' incident is logged.
        SearchAndOpenProblem(s, "ProblemID = " & pid)
        ' The agent then works another incident and comes back to the problem, which offers to relate it.
        Dim b = CreateIncident(s, "Paper feed B " & t)
        Dim html = s.GetPage("Problem.aspx")
        ' Incident b is the session's current incident, so the problem page offers to relate it by
        ' its ID.
        Assert.Contains("Relate Incident " & b, html)
        html = s.PostBack("Problem.aspx", Nothing, "RelateIncident")
        Assert.Equal("The Incident has been related to this Problem successfully.", Message(html))
        ' A second relate of the same incident is refused with the already-related message.
        html = s.PostBack("Problem.aspx", Nothing, "RelateIncident")
        Assert.Equal("This Incident has already been Related to this Problem.", Message(html))
        html = s.PostBack("Problem.aspx", Nothing, "ResolveRelatedIncidents")
        ' Two of two: incident a, which the problem came from, and incident b, just related.
        Assert.Equal("2 of 2 Related Incidents have been Resolved.", Message(html))
        ' string_agg over both IDs must read Resolved|Resolved.
        Assert.Equal("Resolved|Resolved", Db("SELECT string_agg(Status, '|') FROM Incident WHERE IncidentID IN (@p0, @p1)", a, b))
        ' Incident b must have exactly one work log entry after being resolved this way.
        Assert.Equal("1", Db("SELECT count(*) FROM IncidentWorkLog WHERE IncidentID = @p0", b))
    End Sub

    <Theory>
    <InlineData("Problem")>
    <InlineData("KnownError")>
    Public Sub AssociationAddedOpenedDeleted(record As String)
        Dim s = Login()
        ' The problem to associate to is made first. The next line then makes the record under
        ' test, which becomes the session's open record.
        Dim other = CreateProblem(s, "Associated " & Stamp())
        Dim id = If(record = "Problem", CreateProblem(s, "Associating " & Stamp()), CreateKnownError(s, "Associating " & Stamp()))
        Dim page = record & "Associations.aspx"
        s.GetPage(page)
        ' An empty EAModuleID is refused even with AssociatedID filled.
        Dim html = s.PostBack(page, F("AssociatedEAModule", "Problem", "AssociatedID", "1", "EAModuleID", ""), "AddAssociation")
        Assert.Equal("Please enter the Associated EAModule ID. Use the Search function to select an Item.", Message(html))
        ' Here EAModuleID and AssociatedID both carry the other problem's ID.
        html = s.PostBack(page, F("AssociatedEAModule", "Problem", "AssociatedID", other.ToString(), "EAModuleID", other.ToString(),
                                  "AssociationType", "Related To", "Status", "Valid", "Description", "same cause"), "AddAssociation")
        Assert.Contains("Displaying 1-1 of 1", html)
        ' The row stores the record under test as EAModule/EAModuleID and the other problem as
        ' AssociatedEAModuleID.
        Assert.Equal("1", Db("SELECT count(*) FROM Association WHERE EAModule = @p0 AND EAModuleID = @p1 AND AssociatedEAModuleID = @p2", record, id, other))
        ' ctl01 is the first data row's second control; clicking it selects the association so
        ' Delete applies to it.
        s.PostBack(page, Nothing, Nothing, "DataGrid1$ctl02$ctl01")
        s.PostBack(page, Nothing, "DeleteAssociation")
        ' After Yes, no association of this record may remain.
        s.PostBack(page, Nothing, "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM Association WHERE EAModule = @p0 AND EAModuleID = @p1", record, id))
        ' The association is added again so its first-row link can be followed.
        s.PostBack(page, F("AssociatedEAModule", "Problem", "AssociatedID", other.ToString(), "EAModuleID", other.ToString(),
                           "AssociationType", "Related To", "Status", "Valid"), "AddAssociation")
        ' ctl00 of the first row opens the associated problem, which becomes the session's
        ' problem.
        s.PostBack(page, Nothing, Nothing, "DataGrid1$ctl02$ctl00")
        Assert.EndsWith("Problem.aspx", s.Url.AbsolutePath)
        Assert.Contains("Problem " & other, s.GetPage("Problem.aspx"))
    End Sub


    ''' <summary>A pick in the tab's own search fills the record's ID and the picked one's, and Add saves with no typing.</summary>
    <Theory>
    <InlineData("Problem")>
    <InlineData("KnownError")>
    Public Sub Rule_AssociationSearchPickFillsTheIDs(record As String)
        Dim s = Login()
        Dim other = CreateProblem(s, "Picked " & Stamp())
        Dim id = If(record = "Problem", CreateProblem(s, "Picking " & Stamp()), CreateKnownError(s, "Picking " & Stamp()))
        Dim page = record & "Associations.aspx"
        s.GetPage(page)
        ' The EAModule list is set to Problem through its own postback before searching.
        s.PostBack(page, F("EAModule", "Problem"), Nothing, "EAModule")
        Dim html = s.PostBack(page, F("EAModule", "Problem", "SearchCriteria", "ProblemID = " & other), "Search")
        ' LinkTarget finds the postback target of the result link whose text is the other
        ' problem's ID; clicking it is the pick.
        html = s.PostBack(page, Nothing, Nothing, WebSession.LinkTarget(html, CStr(other)))
        ' After the pick, the AssociatedID box holds the record under test's own ID.
        Assert.Equal(CStr(id), WebSession.FormValues(html)("AssociatedID"))
        ' Only type and status are posted; both IDs come from the pick, and the row is checked in
        ' the database.
        s.PostBack(page, F("AssociationType", "Related To", "Status", "Valid"), "AddAssociation")
        Assert.Equal("1", Db("SELECT count(*) FROM Association WHERE EAModule = @p0 AND EAModuleID = @p1 AND AssociatedEAModuleID = @p2", record, id, other))
    End Sub

    ''' <summary>An association the known error made, opened again: its own ID in its box; Modify keeps the other's.</summary>
    <Fact> Public Sub Rule_OpenedKnownErrorAssociationKeepsBothIDs()
        Dim s = Login()
        Dim other = CreateProblem(s, "Linked " & Stamp())
        Dim id = CreateKnownError(s, "Linking " & Stamp())
        Const page = "KnownErrorAssociations.aspx"
        s.GetPage(page)
        ' Posted as the page fills it: AssociatedID is the known error's own ID and EAModuleID is
        ' the other problem's.
        s.PostBack(page, F("AssociatedEAModule", "Problem", "AssociatedID", id.ToString(), "EAModuleID", other.ToString(),
                           "AssociationType", "Related To", "Status", "Valid"), "AddAssociation")
        ' Opening the row again must put the known error's own ID back in AssociatedID.
        Assert.Equal(CStr(id), WebSession.FormValues(s.PostBack(page, Nothing, Nothing, "DataGrid1$ctl02$ctl01"))("AssociatedID"))
        ' With the row opened, Add posts only a new description, so the other problem's ID must
        ' come from the opened row.
        s.PostBack(page, F("Description", "same roller"), "AddAssociation")
        ' Read back as "otherID|same roller": the other ID is kept and the description is changed.
        Assert.Equal(other & "|same roller", Db("SELECT AssociatedEAModuleID || '|' || Description FROM Association WHERE EAModule = 'KnownError' AND EAModuleID = @p0", id))
    End Sub

    ''' <summary>An association the problem made, opened again: its own ID in its box; Modify keeps the other's.</summary>
    <Fact> Public Sub Rule_OpenedProblemAssociationKeepsBothIDs()
        Dim s = Login()
        Dim other = CreateProblem(s, "Linked " & Stamp())
        Dim id = CreateProblem(s, "Linking " & Stamp())
        Const page = "ProblemAssociations.aspx"
        s.GetPage(page)
        ' Same posting as the known error case, with the problem's own ID in AssociatedID.
        s.PostBack(page, F("AssociatedEAModule", "Problem", "AssociatedID", id.ToString(), "EAModuleID", other.ToString(),
                           "AssociationType", "Related To", "Status", "Valid"), "AddAssociation")
        ' The opened row must again carry the problem's own ID.
        Assert.Equal(CStr(id), WebSession.FormValues(s.PostBack(page, Nothing, Nothing, "DataGrid1$ctl02$ctl01"))("AssociatedID"))
        s.PostBack(page, F("Description", "same cause"), "AddAssociation")
        ' The row keeps the other problem's ID and takes the new description.
        Assert.Equal(other & "|same cause", Db("SELECT AssociatedEAModuleID || '|' || Description FROM Association WHERE EAModule = 'Problem' AND EAModuleID = @p0", id))
    End Sub

    ''' <summary>Of two saved criteria with one text (the agent's own, another agent's global one), Delete removes the one picked.</summary>
    <Fact> Public Sub Rule_AssociationCriterionDeleteRemovesOnlyThePickedOne()
        Dim s = Login()
        CreateProblem(s, "Criteria " & Stamp())
        Const page = "ProblemAssociations.aspx"
        Dim criterion = "Summary = 'Twin " & Stamp() & "'"
        s.GetPage(page)
        ' The Incident module is chosen first, so the saved criterion belongs to it.
        s.PostBack(page, F("EAModule", "Incident"), Nothing, "EAModule")
        s.PostBack(page, F("SearchCriteria", criterion), "SaveCriteria")
        ' The agent's own CriteriaID is read so that Delete can pick that row by ID instead of by
        ' text.
        Dim own = Db("SELECT CriteriaID FROM SearchCriteria WHERE AgentID = @p0 AND Criteria = @p1", Agent, criterion)
        ' A second row with the same text under AgentID 'Global' is inserted directly.
        Db("INSERT INTO SearchCriteria (AgentID, EAModule, Criteria) VALUES ('Global', 'Incident', @p0) RETURNING 1", criterion)
        ' Switching the module away and back reloads the saved-criteria list, which now has both
        ' rows.
        s.PostBack(page, F("EAModule", "Problem"), Nothing, "EAModule")
        s.PostBack(page, F("EAModule", "Incident"), Nothing, "EAModule")
        ' Delete and its confirmation both name the agent's own row by ID.
        s.PostBack(page, F("PreSavedCriteria", own), "DeletePreSavedCriteria")
        s.PostBack(page, F("PreSavedCriteria", own), "DeleteCriteriaYes")
        ' Only the Global row may remain.
        Assert.Equal("Global", Db("SELECT string_agg(AgentID, '|') FROM SearchCriteria WHERE Criteria = @p0", criterion))
    End Sub

    <Theory>
    <InlineData("Problem")>
    <InlineData("KnownError")>
    Public Sub WorklogAddedChangedDeleted(record As String)
        Dim s = Login()
        Dim id = If(record = "Problem", CreateProblem(s, "Worklogged " & Stamp()), CreateKnownError(s, "Worklogged " & Stamp()))
        Dim page = record & "Worklog.aspx"
        ' The table and key column come from the record name. For Problem the query is SELECT
        ' count(*) FROM ProblemWorkLog WHERE ProblemID = @p0.
        Dim count = "SELECT count(*) FROM " & record & "WorkLog WHERE " & record & "ID = @p0"
        s.GetPage(page)
        ' An empty comment is refused even with a duration filled.
        Dim html = s.PostBack(page, F("WorklogEntry", "", "WorklogDuration", "1"), "AddWorklog")
        Assert.Equal("Please enter the Worklog Comment.", Message(html))
        html = s.PostBack(page, F("WorklogEntry", "Replaced the roller", "WorklogDuration", "1.5"), "AddWorklog")
        Assert.Contains("Replaced the roller", html)
        ' Casting to text keeps the stored form, so 1.5 hours reads back as "1.5".
        Assert.Equal("1.5", Db("SELECT HoursWorked::text FROM " & record & "WorkLog WHERE " & record & "ID = @p0", id))
        ' Selecting the first row turns the next Add into a change of that entry.
        s.PostBack(page, Nothing, Nothing, "DataGrid1$ctl02$ctl00")
        ' Only the comment is posted, and the database must show the new comment on that same
        ' entry.
        html = s.PostBack(page, F("WorklogEntry", "Replaced the roller and cleaned"), "AddWorklog")
        Assert.Equal("Replaced the roller and cleaned", Db("SELECT Comments FROM " & record & "WorkLog WHERE " & record & "ID = @p0", id))
        s.PostBack(page, Nothing, Nothing, "DataGrid1$ctl02$ctl00")
        s.PostBack(page, Nothing, "DeleteWorklog")
        ' No leaves the entry (count 1); Yes below removes it (count 0).
        s.PostBack(page, Nothing, "No")
        Assert.Equal("1", Db(count, id))
        s.PostBack(page, Nothing, "DeleteWorklog")
        s.PostBack(page, Nothing, "Yes")
        Assert.Equal("0", Db(count, id))
    End Sub


    ''' <summary>Posts the page's form as multipart with one file (an empty part when content is Nothing), as a browser does.</summary>
    Private Shared Function PostFile(s As WebSession, page As String, html As String, fields As Dictionary(Of String, String), button As String,
                                     fileName As String, content As String) As String
        ' Posts through the session's own HttpClient, read from its private Client field. The
        ' request therefore goes out with the session's current page form, plus the file.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        ' Starts from every field of the given page HTML, so hidden fields the page needs are sent
        ' back too.
        Dim form = WebSession.FormValues(html)
        ' The event target and argument are cleared, and the button's name is sent with itself as
        ' value, as a submit click sends it. Values in fields then override the page's own.
        form("__EVENTTARGET") = "" : form("__EVENTARGUMENT") = "" : form(button) = button
        For Each kv In fields : form(kv.Key) = kv.Value : Next
        Using body As New Net.Http.MultipartFormDataContent()
            For Each kv In form : body.Add(New Net.Http.StringContent(kv.Value), kv.Key) : Next
            ' With content Nothing the file part is empty and its file name is empty too. This is
            ' what a browser sends when no file was chosen.
            Dim file As New Net.Http.ByteArrayContent(Text.Encoding.UTF8.GetBytes(If(content, "")))
            file.Headers.ContentType = New Net.Http.Headers.MediaTypeHeaderValue("text/plain")
            ' Name and file name are given in quotes, as a browser writes them in the multipart
            ' header.
            file.Headers.ContentDisposition = New Net.Http.Headers.ContentDispositionHeaderValue("form-data") With {
                .Name = """FileInput""", .FileName = """" & If(content Is Nothing, "", fileName) & """"}
            body.Add(file)
            ' Blocks on the post and on reading the body, and returns the page text; the body is
            ' read before Using disposes the content.
            Return client.PostAsync(page, body).Result.Content.ReadAsStringAsync().Result
        End Using
    End Function

    <Theory>
    <InlineData("Problem")>
    <InlineData("KnownError")>
    Public Sub AttachmentUploadedShownDownloadedDeleted(record As String)
        Dim s = Login()
        Dim id = If(record = "Problem", CreateProblem(s, "Attached " & Stamp()), CreateKnownError(s, "Attached " & Stamp()))
        Dim page = record & "Attachments.aspx"
        Dim name = "notes" & Stamp() & ".txt"
        Dim html = s.GetPage(page)
        ' The page's own HTML is passed so the form fields match the page just loaded. Nothing as
        ' content makes the no-file case.
        html = PostFile(s, page, html, F(), "AddAttachment", name, Nothing)
        Assert.Equal("Please select a file to attach by clicking the Browse button.", Message(html))
        ' A fresh page is loaded so the form posted with the real file is current.
        html = PostFile(s, page, s.GetPage(page), F(), "AddAttachment", name, "hello roller")
        ' The stamped file name appears as a list entry, and one attachment row exists for the
        ' record.
        Assert.Contains(">" & name & "<", html)
        Assert.Equal("1", Db("SELECT count(*) FROM Attachments WHERE EAModule = @p0 AND EAModuleID = @p1", record, id))
        html = s.GetPage(page)
        html = s.PostBack(page, F("AttachmentList", name), "ShowAttachment")
        ' ShowAttachment writes a window.open of /Attachments/ followed by the record name and ID,
        ' then the file name; for example Problem42/notes123.txt.
        Assert.Contains("window.open('/Attachments/" & record & id & "/" & name & "')", html)
        html = s.PostBack(page, F("AttachmentList", name), "SaveToDisk")
        ' SaveToDisk returns the file itself as the response body, which must equal the uploaded
        ' text.
        Assert.Equal("hello roller", html)
        s.GetPage(page)
        s.PostBack(page, F("AttachmentList", name), "DeleteAttachment")
        ' After DeleteYes the name is gone from the page and the row from the table.
        html = s.PostBack(page, F("AttachmentList", name), "DeleteYes")
        Assert.DoesNotContain(">" & name & "<", html)
        Assert.Equal("0", Db("SELECT count(*) FROM Attachments WHERE EAModule = @p0 AND EAModuleID = @p1", record, id))
    End Sub


    <Fact> Public Sub FinanceLineSavedAndRemoved()
        Dim s = Login()
        Dim id = CreateProblem(s, "Costed " & Stamp())
        Dim count = "SELECT count(*) FROM Finance WHERE EAModule = 'Problem' AND EAModuleID = @p0"
        s.GetPage("ProblemFinance.aspx")
        ' A save without a cost center code is refused with its message.
        Dim html = s.PostBack("ProblemFinance.aspx", F("CostCenterCode", "", "CostAmount", "10"), "SaveFinance")
        Assert.Equal("Please select a Cost Center Code.", Message(html))
        ' The code is picked through its own postback, and the name stored with the line is then
        ' "Service Desk".
        s.PostBack("ProblemFinance.aspx", F("CostCenterCode", "CC-100"), Nothing, "CostCenterCode")
        ' An amount too large for its column is not saved, and the user is told.
        html = s.PostBack("ProblemFinance.aspx", F("CostAmount", "10000000000000000", "Description", "huge roller", "CostCategory", "Hardware"), "SaveFinance")
        Assert.Contains("overflow", Message(html))
        ' The line is saved with a valid amount, description, category and date, and its
        ' description is listed in the grid.
        html = s.PostBack("ProblemFinance.aspx", F("CostAmount", "125.50", "Description", "new roller", "CostCategory", "Hardware", "CostDate", "12/1/2026"), "SaveFinance")
        Assert.Contains("new roller", html)
        ' Amount, code and the name that comes with the code are read back as one string:
        ' "125.50|CC-100|Service Desk".
        Assert.Equal("125.50|CC-100|Service Desk", Db("SELECT CostAmount || '|' || CostCenterCode || '|' || CostCenterName FROM Finance WHERE EAModule = 'Problem' AND EAModuleID = @p0", id))
        ' The first row is selected so Remove applies to it. No keeps the line (count 1) and Yes
        ' removes it (count 0).
        s.PostBack("ProblemFinance.aspx", Nothing, Nothing, "DataGrid1$ctl02$ctl00")
        s.PostBack("ProblemFinance.aspx", Nothing, "RemoveFinance")
        s.PostBack("ProblemFinance.aspx", Nothing, "No")
        Assert.Equal("1", Db(count, id))
        s.PostBack("ProblemFinance.aspx", Nothing, "RemoveFinance")
        s.PostBack("ProblemFinance.aspx", Nothing, "Yes")
        Assert.Equal("0", Db(count, id))
    End Sub

    ''' <summary>The finance grid left on its second page, then another problem's finance: that problem's line is listed.</summary>
    <Fact> Public Sub Rule_FinanceOfTheNextProblemListedAfterPagingAnother()
        Dim s = Login()
        Dim first = CreateProblem(s, "Costly " & Stamp())
        ' Twenty-one lines for the first problem, made directly, so the grid has a next page.
        For i = 1 To 21
            Db("INSERT INTO Finance (EAModule, EAModuleID, CostAmount, CostCenterName, Description) VALUES ('Problem', @p0, 1, 'Service Desk', @p1) RETURNING 1", first, "part " & i)
        Next
        Dim html = s.GetPage("ProblemFinance.aspx")
        ' LinkTarget finds the grid's next-page link, whose text is the escaped ">"; the page that
        ' follows lists "part 21".
        html = s.PostBack("ProblemFinance.aspx", Nothing, Nothing, WebSession.LinkTarget(html, "&gt;"))
        Assert.Contains("part 21", html)
        ' A second problem becomes the session's problem while its finance grid is still on its
        ' second page.
        Dim id = CreateProblem(s, "Costed once " & Stamp())
        Db("INSERT INTO Finance (EAModule, EAModuleID, CostAmount, CostCenterName, Description) VALUES ('Problem', @p0, 5, 'Service Desk', 'one roller') RETURNING 1", id)
        ' The new problem's single line must be listed.
        Assert.Contains("one roller", s.GetPage("ProblemFinance.aspx"))
    End Sub


    <Fact> Public Sub ImpactedAreaSavedAndDeleted()
        Dim s = Login()
        Dim id = CreateProblem(s, "Impacting " & Stamp())
        Dim count = "SELECT count(*) FROM ImpactedArea WHERE EAModule = 'Problem' AND EAModuleID = @p0"
        s.GetPage("ProblemImpactedAreas.aspx")
        ' Delete with no area selected is refused with the select-an-area message.
        Dim html = s.PostBack("ProblemImpactedAreas.aspx", Nothing, "DeleteImpactedArea")
        Assert.Equal("Please select an Impacted Area.", Message(html))
        ' Saving adds an area with this status and description, shown in the grid and stored for
        ' the problem.
        html = s.PostBack("ProblemImpactedAreas.aspx", F("Status", "Impacted", "Description", "Floor 2 printers"), "SaveImpactedArea")
        Assert.Contains("Floor 2 printers", html)
        Assert.Equal("Impacted|Floor 2 printers", Db("SELECT Status || '|' || Description FROM ImpactedArea WHERE EAModule = 'Problem' AND EAModuleID = @p0", id))
        ' The first row is selected before Delete. No keeps it (count 1) and Yes removes it.
        s.PostBack("ProblemImpactedAreas.aspx", Nothing, Nothing, "DataGrid1$ctl02$ctl00")
        s.PostBack("ProblemImpactedAreas.aspx", Nothing, "DeleteImpactedArea")
        s.PostBack("ProblemImpactedAreas.aspx", Nothing, "No")
        Assert.Equal("1", Db(count, id))
        s.PostBack("ProblemImpactedAreas.aspx", Nothing, "DeleteImpactedArea")
        html = s.PostBack("ProblemImpactedAreas.aspx", Nothing, "Yes")
        ' The confirmed delete must return HTTP 200, not an error page, before the count drops to
        ' 0.
        Assert.Equal(Net.HttpStatusCode.OK, s.Status)
        Assert.Equal("0", Db(count, id))
    End Sub


    <Theory>
    <InlineData("Problem")>
    <InlineData("KnownError")>
    Public Sub ResolutionSavedAndWiped(record As String)
        Dim s = Login()
        Dim id = If(record = "Problem", CreateProblem(s, "Resolving " & Stamp()), CreateKnownError(s, "Resolving " & Stamp()))
        Dim page = record & "Resolution.aspx"
        ' Each column is coalesced to "" and joined by "|", so a fully wiped record reads "||||"
        ' and a null is never lost in the join.
        Dim resolution = "SELECT coalesce(ResolutionSummary, '') || '|' || coalesce(WorkAround, '') || '|' || coalesce(RootCause, '') || '|' || coalesce(ClosureSource, '') || '|' || coalesce(CallDuration::text, '') FROM " & record & " WHERE " & record & "ID = @p0"
        s.GetPage(page)
        ' Both duration field names are posted, so one request suits ProblemResolution and
        ' KnownErrorResolution. "abc" is refused as not a number.
        Dim html = s.PostBack(page, F("ProblemDuration", "abc", "KnownErrorDuration", "abc"), "AddResolution")
        Assert.Equal("The Duration is not the correct format. Please enter a number.", Message(html))
        s.PostBack(page, F("ProblemDuration", "2.5", "KnownErrorDuration", "2.5", "ResolutionDescription", "Replaced the roller", "WorkAround", "Use tray 2",
                           "RootCause", "Hardware", "ClosureSource", "Permanent Fix"), "AddResolution")
        ' All five values come back in order, and the duration as text is "2.5".
        Assert.Equal("Replaced the roller|Use tray 2|Hardware|Permanent Fix|2.5", Db(resolution, id))
        ' DeleteWorklog on this page wipes the resolution. No must keep it and Yes must clear all
        ' five values.
        s.PostBack(page, Nothing, "DeleteWorklog")
        s.PostBack(page, Nothing, "No")
        Assert.StartsWith("Replaced the roller", Db(resolution, id))
        s.PostBack(page, Nothing, "DeleteWorklog")
        s.PostBack(page, Nothing, "Yes")
        Assert.Equal("||||", Db(resolution, id))
    End Sub

    <Fact> Public Sub ResolutionSavedAfterAVisitElsewhereKeepsTheNewValues()
        Dim s = Login()
        Dim id = CreateProblem(s, "Revisited " & Stamp())
        s.GetPage("ProblemResolution.aspx")
        ' A duration is saved first, so there is a stored value to clear.
        s.PostBack("ProblemResolution.aspx", F("ProblemDuration", "2.5"), "AddResolution")
        ' The Worklogs button leaves the resolution page, and the next GetPage comes back to it.
        s.PostBack("ProblemResolution.aspx", Nothing, "Worklogs")
        s.GetPage("ProblemResolution.aspx")
        ' The duration is posted empty, and the returned form must show it empty, not the old 2.5.
        Dim html = s.PostBack("ProblemResolution.aspx", F("ProblemDuration", ""), "AddResolution")
        Assert.Equal("", WebSession.FormValues(html)("ProblemDuration"))
        ' A second save with no posted fields must keep the empty value, leaving CallDuration
        ' null.
        s.PostBack("ProblemResolution.aspx", Nothing, "AddResolution")
        Assert.Equal("", Db("SELECT coalesce(CallDuration::text, '') FROM Problem WHERE ProblemID = @p0", id))
    End Sub


    <Fact> Public Sub ProblemAuditShowsTheChangesMade()
        Dim s = Login()
        Dim summary = "Audited " & Stamp()
        Dim id = CreateProblem(s, summary)
        s.GetPage("Problem.aspx")
        ' Summary and status are changed in one save, which makes one audit row for each field.
        s.PostBack("Problem.aspx", F("Summary", summary & " changed", "Status", "Open"), "SaveIncident")
        Dim html = s.GetPage("ProblemAudit.aspx")
        ' Each audit row is field, agent, old value, new value. The field cell may end in a link
        ' close tag, hence (</a>)?. The stamped summary holds only letters, spaces and digits, so
        ' it is taken literally in the pattern.
        Assert.Matches("Summary(</a>)?</td><td>" & Agent & "</td><td>" & summary & "</td><td>" & summary & " changed</td>", html)
        Assert.Matches("Status(</a>)?</td><td>" & Agent & "</td><td>New</td><td>Open</td>", html)
    End Sub

    <Fact> Public Sub Rule_AuditButtonOnTheProblemAuditStaysOnIt()
        Dim s = Login()
        CreateProblem(s, "Audit tab " & Stamp())
        s.GetPage("ProblemAudit.aspx")
        ' On the audit page itself, the Audit button must leave the session on ProblemAudit.aspx.
        s.PostBack("ProblemAudit.aspx", Nothing, "Audit")
        Assert.EndsWith("ProblemAudit.aspx", s.Url.AbsolutePath)
    End Sub

    <Fact> Public Sub KnownErrorAuditShowsFieldNotificationAndEscalationViews()
        Dim s = Login()
        Dim summary = "Audited KE " & Stamp()
        Dim id = CreateKnownError(s, summary)
        ' A notification whose criteria match the changed summary is made, so the save below sets
        ' it off.
        Db("INSERT INTO Notifications (EAModule, NotificationCriteria, NotifyWho, EMailSubject, EMailBody, Enabled) VALUES ('KnownError', @p0, 'admin', 'Known error changed', 'It changed', 'True') RETURNING NotificationID",
           "Summary = '" & summary & " changed'")
        ' The notification is deleted in Finally even if the save throws, so it cannot go on
        ' matching outside this test.
        Try
            s.PostBack("KnownError.aspx", F("Summary", summary & " changed", "Status", "Open"), "SaveIncident")
        Finally
            Db("DELETE FROM Notifications WHERE NotificationCriteria = @p0 RETURNING 1", "Summary = '" & summary & " changed'")
        End Try
        ' The escalation monitor (another part) records an escalation of the known error.
        Db("INSERT INTO EscalationAudit (EscalationID, EscalationStartDate, EscalationDate, EAModule, EAModuleID) VALUES (4242, localtimestamp, localtimestamp, 'KnownError', @p0) RETURNING 1", id)
        Dim html = s.GetPage("KnownErrorAudit.aspx")
        Assert.Matches("Summary(</a>)?</td><td>" & Agent & "</td><td>" & summary & "</td><td>" & summary & " changed</td>", html)
        html = s.PostBack("KnownErrorAudit.aspx", Nothing, "ShowNotificationAudit")
        ' The notification view lists the recipient's address, and exactly one NotificationAudit
        ' row exists for this known error.
        Assert.Contains("admin@", html)
        Assert.Equal("1", Db("SELECT count(*) FROM NotificationAudit WHERE EAModule = 'KnownError' AND EAModuleID = @p0", id))
        html = s.PostBack("KnownErrorAudit.aspx", Nothing, "ShowEscalationAudit")
        ' The escalation view shows the inserted escalation ID, and switching back to the field
        ' view shows the changed summary again.
        Assert.Contains("4242", html)
        html = s.PostBack("KnownErrorAudit.aspx", Nothing, "ShowFieldAudit")
        Assert.Contains(summary & " changed", html)
    End Sub

    ' Rules the jobs rest on.

    <Fact> Public Sub Rule_SavingAProblemRecordsItsNewContactOnce()
        Dim s = Login()
        Dim last = "Contact" & Stamp()
        ' Two problems are saved for the same new person, each after starting a new problem.
        For i = 1 To 2
            s.GetPage("Problem.aspx")
            s.PostBack("Problem.aspx", F(), "StartNewProblem")
            s.PostBack("Problem.aspx", F("FirstName", "Kim", "LastName", last, "Phone", "555-0199", "Status", "New", "Priority", "2", "Summary", "Contact rule " & i), "SaveIncident")
        Next
        ' Both problems are stored, but only one Contact row is made for the last name.
        Assert.Equal("2", Db("SELECT count(*) FROM Problem WHERE LastName = @p0", last))
        Assert.Equal("1", Db("SELECT count(*) FROM Contact WHERE LastName = @p0", last))
        ' The contact's ID is the first name, a space and the last name: Kim Contact followed by
        ' the Stamp digits.
        Assert.Equal("Kim " & last, Db("SELECT ContactID FROM Contact WHERE LastName = @p0", last))
    End Sub

    <Fact> Public Sub Rule_PickingAContactFillsTheProblemForm()
        Dim s = Login()
        Dim contact = "i7p" & Stamp()
        ' The contact is made directly, with a city, so the pick can be checked on every copied
        ' field.
        Db("INSERT INTO Contact (ContactID, FirstName, LastName, Phone, EMail, City, CompanyName) VALUES (@p0, 'Robin', 'Pick', '555-0177', 'robin@example.com', 'Springfield', '') RETURNING 1", contact)
        s.GetPage("Problem.aspx")
        ' Picking the contact through its own postback returns a form whose name, phone and city
        ' come from the contact row.
        Dim form = WebSession.FormValues(s.PostBack("Problem.aspx", F("ContactID", contact), Nothing, "ContactID"))
        Assert.Equal("Robin|Pick|555-0177|Springfield", form("FirstName") & "|" & form("LastName") & "|" & form("Phone") & "|" & form("City"))
    End Sub

    <Fact> Public Sub Rule_KnownErrorAgentStaysPickedWhenTheGroupChanges()
        Dim s = Login()
        s.GetPage("KnownError.aspx")
        ' Agent and group are posted together, with the group change as the event. The agent
        ' chosen before must still be selected.
        Dim html = s.PostBack("KnownError.aspx", F("AssignedTo", Agent, "AssignedToGroup", "Administrators"), Nothing, "AssignedToGroup")
        Assert.Equal(Agent, WebSession.FormValues(html)("AssignedTo"))
    End Sub

    ' With agent assignment on, a product change that rebuilds the agent list (the kept agent, then the
    ' blank) keeps the agent already chosen instead of selecting the blank.
    <Fact> Public Sub Rule_ProblemAgentStaysPickedWhenTheProductChanges()
        ' Stamped product and group names, so this test's category and group clash with no
        ' existing row.
        Dim t = Stamp(), product = "S71P" & t, group = "S71G" & t
        Db("INSERT INTO Categorizations (Product, Version, Platform, DB, EAModule) VALUES (@p0, '1.0', 'Linux', 'PG', 'Problem') RETURNING 1", product)
        ' The new group's ID comes back from RETURNING and is used to add the agent to it.
        Dim gid = Db("INSERT INTO Groups (GroupName, GroupStatus) VALUES (@p0, 'Active') RETURNING GroupID", group)
        Db("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (@p0, @p1) RETURNING 1", CInt(gid), Agent)
        ' The current settings are read as "groups|agents" and split, so the Finally block can
        ' restore them.
        Dim old = Db("SELECT GroupAssignments || '|' || AgentAssignments FROM EAConfiguration WHERE ConfigurationID = 1").Split("|"c)
        Dim s As WebSession
        Try
            ' Both assignments are turned on only around Login, which reads its settings then.
            ' Finally restores them even if login fails, so other tests see the old values.
            Db("UPDATE EAConfiguration SET GroupAssignments = 'Enabled', AgentAssignments = 'Enabled' WHERE ConfigurationID = 1 RETURNING 1")
            s = Login()
        Finally
            Db("UPDATE EAConfiguration SET GroupAssignments = @p0, AgentAssignments = @p1 WHERE ConfigurationID = 1 RETURNING 1", old(0), old(1))
        End Try
        ' No GetPage first: Login already loaded Problem.aspx, and this postback picks the new
        ' group.
        s.PostBack("Problem.aspx", F("AssignedToGroup", group), Nothing, "AssignedToGroup")
        ' The agent and a new product are posted with the product change as the event. The agent
        ' chosen before must remain selected.
        Dim html = s.PostBack("Problem.aspx", F("AssignedTo", Agent, "Product", product), Nothing, "Product")
        Assert.Equal(Agent, WebSession.FormValues(html)("AssignedTo"))
    End Sub

    <Fact> Public Sub Rule_ProblemWithStatusResolvedGetsItsResolutionDate()
        Dim s = Login()
        Dim id = CreateProblem(s, "Resolved rule " & Stamp())
        s.GetPage("Problem.aspx")
        ' Only Status is posted, as Resolved, on the problem just created.
        s.PostBack("Problem.aspx", F("Status", "Resolved"), "SaveIncident")
        ' Resolved must set both ResolutionDate and CallDuration on the saved row.
        Assert.Equal("1", Db("SELECT count(*) FROM Problem WHERE ProblemID = @p0 AND ResolutionDate IS NOT NULL AND CallDuration IS NOT NULL", id))
    End Sub

End Class
