Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Projects: one test a job, then the rules they rest on.</summary>
Public Class ProjectTests

    ''' <summary>
    ''' Turns alternating name/value strings into the form fields a postback sends. For example,
    ''' F("Name", "x", "Status", "Active") gives {Name: x, Status: Active}. A repeated name keeps
    ''' its last value, because the indexer overwrites. F() gives an empty dictionary, which the
    ''' tests pass when a postback adds no field of its own.
    ''' </summary>
    Private Shared Function F(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        ' The loop stops at Length - 2, so an odd count drops the last name. With five strings, i
        ' takes 0 and 2, and pairs(4) is never read.
        For i = 0 To pairs.Length - 2 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    ''' <summary>
    ''' Reads the text of the first MsgBox call in a returned page. The pattern captures everything
    ''' after the opening double quote up to the next one, then trims it. With no MsgBox,
    ''' Groups(1).Value is "", so Assert.Contains on it fails. A message that itself holds a double
    ''' quote is cut at that quote.
    ''' </summary>
    Private Shared Function Message(html As String) As String
        Return Regex.Match(html, "MsgBox\s*""\s*([^""]*)").Groups(1).Value.Trim()
    End Function

    ' The tests' own agent, a member of Administrators.
    Private Const Agent As String = "i14tester"
    ''' <summary>
    ''' The one company every CreateProject call files its project under. It is looked up by name
    ''' with min(CompanyID), so even several rows of this name resolve to a single ID.
    ''' </summary>
    Private Const Company As String = "I14 Works"

    Private Shared Function Login() As WebSession
        If Db("SELECT count(*) FROM Agents WHERE AgentID = @p0", Agent) = "0" Then
            ' RETURNING 1 gives the insert a single value to hand back, matching Db's scalar read.
            ' Every write in this class uses the same clause.
            Db("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language, EMailAddress, AgentStatus) VALUES (@p0, 'Project tester', 'i14', 'Logged Out', 'English', 'i14tester@localhost', 'Available') RETURNING 1", Agent)
        End If
        ' Runs on every call, so a password or language changed by anything else is reset to the
        ' password s.Login uses below. English matters because the tests match English message
        ' text such as "Please enter a Project Name".
        Db("UPDATE Agents SET AgentPassword = 'i14', Language = 'English' WHERE AgentID = @p0 RETURNING 1", Agent)
        If Db("SELECT count(*) FROM GroupMembers WHERE GroupID = 1 AND AgentID = @p0", Agent) = "0" Then
            Db("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (1, @p0) RETURNING 1", Agent)
        End If
        ' Up to three fresh sessions are tried. A session counts as ready when Project.aspx comes
        ' back with an element whose id is Name. The third attempt is returned whether or not that
        ' check passed, so a session that never got in fails the test at its later assertions.
        For attempt = 1 To 3
            Dim s As New WebSession()
            ' Takes WebSession's private instance field Client by reflection. If that field is
            ' renamed or made Shared, GetField returns Nothing and the GetValue call throws.
            Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
            ' Every later request on this client carries a Referer of BaseUrl followed by
            ' Console.aspx. The plain concatenation only forms that path if BaseUrl ends with a
            ' slash.
            client.DefaultRequestHeaders.Referrer = New Uri(WebSession.BaseUrl & "Console.aspx")
            s.Login(Agent, "i14")
            If s.GetPage("Project.aspx").Contains("id=""Name""") OrElse attempt = 3 Then Return s
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Ticks count 100-nanosecond units. Substring(8) drops the slow-moving leading digits and
    ''' keeps the fast-changing tail. For example, 123456789012345678 gives "9012345678". Two calls
    ''' within the same tick return the same stamp.
    ''' </summary>
    Private Shared Function Stamp() As String
        Return DateTime.Now.Ticks.ToString().Substring(8)
    End Function

    Private Shared Function Db(sql As String, ParamArray args() As Object) As String
        Return Convert.ToString(WebSession.DbScalar(sql, args))
    End Function

    ''' <summary>A new project through the page (company, steering group, players); its ID.</summary>
    Private Shared Function CreateProject(s As WebSession, name As String) As Integer
        If Db("SELECT count(*) FROM Company WHERE CompanyName = @p0", Company) = "0" Then
            Db("INSERT INTO Company (CompanyName) VALUES (@p0) RETURNING 1", Company)
        End If
        ' The page is fetched first; the postbacks that follow act on it.
        s.GetPage("Project.aspx")
        s.PostBack("Project.aspx", F(), "Clear")
        Dim html = s.PostBack("Project.aspx", F("Name", name, "Company", Db("SELECT min(CompanyID) FROM Company WHERE CompanyName = @p0", Company),
                                               "Status", "Active", "Priority", "2", "Location", "Room 1",
                                               "SteeringCommitteeList", "1", "ProjectPlayerList", "1"), "Save")
        ' max picks the newest project of this name. If the save was refused, there is no row, the
        ' query yields "", and CInt("") throws, so the calling test stops here.
        Return CInt(Db("SELECT max(ProjectID) FROM Project WHERE ProjectName = @p0", name))
    End Function

    ''' <summary>Opens a project the way the search page does.</summary>
    Private Shared Function OpenProject(s As WebSession, name As String) As String
        s.GetPage("ProjectSearch.aspx")
        Dim html = s.PostBack("ProjectSearch.aspx", F("ProjectName", name), "QuickSearch")
        Return s.PostBack("ProjectSearch.aspx", F(), Nothing, WebSession.LinkTarget(html, name))
    End Function

    <Fact> Public Sub ProjectIsCreatedFoundChangedAndDeleted()
        Dim s = Login()
        Dim name = "Prj" & Stamp()
        ' The assignee list holds the contacts.
        Db("INSERT INTO Contact (ContactID, FirstName, LastName) VALUES (@p0, 'Ann', 'Lee') RETURNING 1", name & "c")
        ' The contact is written straight to the database, and Project.aspx must list it as an
        ' option valued by its ContactID. It is deleted right after, so it does not remain in
        ' later lists.
        Assert.Contains("<option value=""" & name & "c"">", s.GetPage("Project.aspx"))
        Db("DELETE FROM Contact WHERE ContactID = @p0 RETURNING 1", name & "c")
        ' The harmless mistake: no name.
        s.GetPage("Project.aspx")
        ' Posting an empty Name must bring up the message, not a save; the project is created only
        ' on the next line.
        Assert.Contains("Please enter a Project Name", Message(s.PostBack("Project.aspx", F("Name", ""), "Save")))
        Dim id = CreateProject(s, name)
        Assert.True(id > 0)
        Assert.Equal(Company, Db("SELECT CompanyName FROM Project WHERE ProjectID = @p0", id))
        Assert.Equal("Administrators", Db("SELECT SteeringCommittee FROM Project WHERE ProjectID = @p0", id))
        Assert.Equal("1", Db("SELECT count(*) FROM Categorizations WHERE EAModule = 'Project' AND Product = @p0", name))

        ' Found by the search, sorted and paged: 21 more projects of the same stamp fill more than one page.
        For i = 1 To 21
            Db("INSERT INTO Project (ProjectName, Status, Priority) VALUES (@p0, 'Active', 3) RETURNING 1", name & "-" & i.ToString("00"))
        Next
        s.GetPage("ProjectSearch.aspx")
        Dim html = s.PostBack("ProjectSearch.aspx", F("ProjectName", name), "QuickSearch")
        ' Before any sort is applied, the quick search shows name-21 on its first page.
        Assert.Contains(">" & name & "-21<", html)
        ' Clicking the Project Name header sorts the results by name.
        html = s.PostBack("ProjectSearch.aspx", F(), Nothing, WebSession.LinkTarget(html, "Project Name"))
        ' Collects the text of every result link that starts with the stamp name. The name is
        ' "Prj" plus digits, so inserting it into the pattern adds no regex metacharacters.
        Dim names = Regex.Matches(html, ">(" & name & "[^<]*)</a>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
        Assert.Equal(20, names.Count)
        Assert.Equal(names.OrderBy(Function(n) n, StringComparer.Ordinal).ToList(), names)
        Assert.Equal(name, names(0))
        ' "&gt;" is the HTML-encoded > of the next-page link.
        html = s.PostBack("ProjectSearch.aspx", F(), Nothing, WebSession.LinkTarget(html, "&gt;"))
        ' Page two holds the two remaining dashed names. The plain name, first on page one, must
        ' not reappear on it.
        Assert.Matches(">" & name & "-\d\d</a>", html)
        Assert.DoesNotContain(">" & names(0) & "<", html)

        ' Changed.
        html = OpenProject(s, name)
        ' The project page shows the name as the value of a field, which proves the search click
        ' opened it.
        Assert.Contains("value=""" & name & """", html)
        ' Only Location is posted, yet row id is checked. The save updates the open project rather
        ' than adding one.
        s.PostBack("Project.aspx", F("Location", "Room 9"), "Save")
        Assert.Equal("Room 9", Db("SELECT Location FROM Project WHERE ProjectID = @p0", id))

        ' Deleted after Yes, with its children.
        Db("INSERT INTO ProjectItem (ProjectID, ItemName) VALUES (@p0, 'child') RETURNING 1", id)
        Db("INSERT INTO ProjectWorkLog (ProjectID, Comments) VALUES (@p0, 'child') RETURNING 1", id)
        s.PostBack("Project.aspx", F(), "Delete")
        ' Delete only asks for confirmation; the row is still there until Yes.
        Assert.Equal("1", Db("SELECT count(*) FROM Project WHERE ProjectID = @p0", id))
        s.PostBack("Project.aspx", F(), "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM Project WHERE ProjectID = @p0", id))
        Assert.Equal("0", Db("SELECT count(*) FROM ProjectItem WHERE ProjectID = @p0", id))
        Assert.Equal("0", Db("SELECT count(*) FROM ProjectWorkLog WHERE ProjectID = @p0", id))
    End Sub

    <Fact> Public Sub ProductTypedStaysWhenTheCompanyChanges()
        Dim s = Login()
        CreateProject(s, "PrjT" & Stamp())
        s.GetPage("Project.aspx")
        s.PostBack("Project.aspx", F(), "Clear")
        ' Posts with the Company drop-down as the event target, as changing the company would. The
        ' product typed in Tier1 must survive that refresh.
        Dim html = s.PostBack("Project.aspx", F("Tier1", "Widget", "Company", Db("SELECT min(CompanyID) FROM Company WHERE CompanyName = @p0", Company)), Nothing, "Company")
        Assert.Equal("Widget", WebSession.FormValues(html)("Tier1"))
    End Sub

    <Fact> Public Sub SearchPriorityIsKeptAfterVisitingTheAttachments()
        Dim s = Login()
        CreateProject(s, "PrjP" & Stamp())
        s.GetPage("ProjectSearch.aspx")
        s.PostBack("ProjectSearch.aspx", F("Priority", "2"), "QuickSearch")
        s.PostBack("ProjectSearch.aspx", F("Priority", "2"), "Attachments")
        Assert.EndsWith("ProjectAttachments.aspx", s.Url.AbsolutePath)
        Dim html = s.GetPage("ProjectSearch.aspx")
        ' Coming back, the priority picked before leaving is still selected.
        Assert.Equal("2", WebSession.FormValues(html)("Priority"))
        ' The blank choice (any priority) is still there to pick.
        Dim priority = Regex.Match(html, "<select[^>]*name=""Priority""[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        ' The blank option, valued "", must still be in the list beside the kept choice.
        Assert.Contains("<option value=""""></option>", priority)
    End Sub

    <Fact> Public Sub ResultClickedAfterSavingAProjectInTheSameSessionOpensIt()
        Dim s = Login()
        Dim name = "PrjR" & Stamp()
        CreateProject(s, name)
        s.GetPage("ProjectSearch.aspx")
        Dim html = s.PostBack("ProjectSearch.aspx", F("ProjectName", name), "QuickSearch")
        ' The pause puts time between the search and the second save before the older result link
        ' is clicked.
        Threading.Thread.Sleep(1500)
        ' The same person saves another project (in another tab) before picking a result.
        CreateProject(s, "PrjQ" & Stamp())
        ' The link from the first search is clicked only after another project has been saved in
        ' the same session. The project opened must still be the one clicked.
        html = s.PostBack("ProjectSearch.aspx", F(), Nothing, WebSession.LinkTarget(html, name))
        Assert.EndsWith("Project.aspx", s.Url.AbsolutePath)
        Assert.Contains("value=""" & name & """", html)
    End Sub

    <Fact> Public Sub SteeringGroupAddedOnThePageIsTheProjectsCommittee()
        Dim s = Login()
        Dim name = "PrjSC" & Stamp()
        s.GetPage("Project.aspx")
        s.PostBack("Project.aspx", F(), "Clear")
        ' AddSteeringCommittee creates a new committee from the Committee text box.
        s.PostBack("Project.aspx", F("Name", name, "Committee", name & " board"), "AddSteeringCommittee")
        s.PostBack("Project.aspx", F("Name", name, "Status", "Active"), "Save")
        ' The committee added on the page becomes the saved project's SteeringCommittee.
        Assert.Equal(name & " board", Db("SELECT SteeringCommittee FROM Project WHERE ProjectName = @p0", name))
        ' Reopening the project shows the same committee in its Committee field.
        Assert.Equal(name & " board", WebSession.FormValues(OpenProject(s, name))("Committee"))
    End Sub

    <Fact> Public Sub ItemsAreAddedFilteredSortedChangedResourcedAndDeleted()
        Dim s = Login()
        Dim name = "PrjI" & Stamp()
        Dim id = CreateProject(s, name)
        ' The phase is written directly, and RETURNING ProjectPhaseID hands back its ID as a
        ' string. That string is later posted as the Phase value.
        Dim phase = Db("INSERT INTO ProjectPhase (ProjectID, PhaseName, Sequence) VALUES (@p0, 'Build', 1) RETURNING ProjectPhaseID", id)
        Dim html = s.GetPage("ProjectItems.aspx")
        ' The harmless mistake: a sequence that is not a whole number.
        Assert.Contains("not an Integer", Message(s.PostBack("ProjectItems.aspx", F("Name", "Alpha", "Sequence", "1.5", "Description", "d"), "SaveProjectItem")))
        ' Alpha gets sequence 2 and no phase, and Beta below gets sequence 1. The later sort
        ' checks rely on these two numbers.
        s.PostBack("ProjectItems.aspx", F("Name", "Alpha", "Sequence", "2", "Description", "first", "ItemType", "Milestone", "Status", "Active", "Priority", "2"), "SaveProjectItem")
        ' Clears the saved Alpha from the form, so the next save adds a new item rather than
        ' updating Alpha.
        s.PostBack("ProjectItems.aspx", F(), "ClearProjectItem")
        ' Picks the phase through the drop-down's own postback before Beta is saved.
        s.PostBack("ProjectItems.aspx", F("Phase", phase), Nothing, "Phase")
        html = s.PostBack("ProjectItems.aspx", F("Name", "Beta", "Sequence", "1", "Description", "second", "ItemType", "Milestone", "Status", "Active", "Priority", "3", "Phase", phase), "SaveProjectItem")
        Assert.Equal("2", Db("SELECT count(*) FROM ProjectItem WHERE ProjectID = @p0", id))
        ' Only Beta carries the phase, which is what the filter check below tells the two items
        ' apart by.
        Assert.Equal(phase, Db("SELECT ProjectPhaseID FROM ProjectItem WHERE ProjectID = @p0 AND ItemName = 'Beta'", id))
        ' Filtered by phase: only Beta; then all items again.
        s.GetPage("ProjectSearch.aspx")
        ' The project is reopened through the search page, so the items page below is loaded
        ' afresh for it.
        OpenProject(s, name)
        html = s.GetPage("ProjectItems.aspx")
        Assert.Contains(">Alpha<", html)
        ' With the phase picked, only Beta, filed under it, is listed.
        html = s.PostBack("ProjectItems.aspx", F("Phase", phase), Nothing, "Phase")
        Assert.Contains(">Beta<", html)
        Assert.DoesNotContain(">Alpha<", html)
        ' An empty phase value lifts the filter.
        html = s.PostBack("ProjectItems.aspx", F("Phase", ""), Nothing, "Phase")
        Assert.Contains(">Alpha<", html)
        ' Sorted by sequence, descending (the order kept), then ascending on a second click.
        html = s.PostBack("ProjectItems.aspx", F(), Nothing, WebSession.LinkTarget(html, "Sequence"))
        ' IndexOf gives -1 for an item not shown, and -1 would pass the < test. The > 0 check
        ' makes sure Alpha is really on the page. Alpha has sequence 2, so it coming first means
        ' descending order.
        Assert.True(html.IndexOf(">Alpha<") < html.IndexOf(">Beta<") AndAlso html.IndexOf(">Alpha<") > 0)
        html = s.PostBack("ProjectItems.aspx", F(), Nothing, WebSession.LinkTarget(html, "Sequence"))
        ' The second click reverses the order: Beta, with sequence 1, now comes first.
        Assert.True(html.IndexOf(">Beta<") < html.IndexOf(">Alpha<") AndAlso html.IndexOf(">Beta<") > 0)
        ' Changed: open Alpha, rename it.
        Dim alpha = Db("SELECT ProjectItemID FROM ProjectItem WHERE ProjectID = @p0 AND ItemName = 'Alpha'", id)
        ' The item's link is looked up by its ID text.
        html = s.PostBack("ProjectItems.aspx", F(), Nothing, WebSession.LinkTarget(html, alpha))
        Assert.Contains("value=""Alpha""", html)
        ' Saving with only Name posted renames the item that is open, so row alpha is the one
        ' expected to change.
        s.PostBack("ProjectItems.aspx", F("Name", "Alpha2"), "SaveProjectItem")
        Assert.Equal("Alpha2", Db("SELECT ItemName FROM ProjectItem WHERE ProjectItemID = @p0", CInt(alpha)))
        ' Given a resource (one of the project's resources, the resources page's job); another project's is not offered.
        Db("INSERT INTO ProjectResource (ProjectID, ResourceName, ResourceType) VALUES (@p0, @p1, 'Project Player') RETURNING 1", id, Agent)
        ' The inner Db call creates a second project and returns its ID. The outer call gives that
        ' project a resource, name & "other", which this project's items page must not offer.
        Db("INSERT INTO ProjectResource (ProjectID, ResourceName, ResourceType) VALUES (@p0, @p1, 'Project Player') RETURNING 1", CInt(Db("INSERT INTO Project (ProjectName) VALUES (@p0) RETURNING ProjectID", name & "b")), name & "other")
        html = s.GetPage("ProjectItems.aspx")
        Assert.Contains("<option value=""" & Agent & """>", html)
        Assert.DoesNotContain(name & "other", html)
        html = s.PostBack("ProjectItems.aspx", F("SelectResource", Agent), "AddResource")
        Assert.Equal("1", Db("SELECT count(*) FROM ProjectItemResource WHERE ProjectItemID = @p0 AND AgentID = @p1", CInt(alpha), Agent))
        Assert.DoesNotContain(name & "other", html)
        ' Deleted after Yes.
        s.PostBack("ProjectItems.aspx", F(), "Delete")
        s.PostBack("ProjectItems.aspx", F(), "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM ProjectItem WHERE ProjectItemID = @p0", CInt(alpha)))
        ' A linked record (a change filed under the project's categorization) is listed and opens.
        Dim change = Db("INSERT INTO Change (Summary, Tier1, Sequence) VALUES ('linked change', @p0, '5') RETURNING ChangeID", name)
        html = s.GetPage("ProjectItems.aspx")
        Assert.Contains(">linked change<", html)
        ' Clicking the change's row must open Change.aspx.
        s.PostBack("ProjectItems.aspx", F(), Nothing, WebSession.RowLinkTarget(html, ">linked change<"))
        Assert.EndsWith("/Change.aspx", s.Url.AbsolutePath)
    End Sub

    <Fact> Public Sub PhasesAreSavedAndDeleted()
        Dim s = Login()
        Dim name = "PrjP" & Stamp()
        Dim id = CreateProject(s, name)
        s.GetPage("ProjectPhases.aspx")
        ' The harmless mistake: no phase name.
        Assert.Contains("Please enter a Name for the Phase", Message(s.PostBack("ProjectPhases.aspx", F("Name", "", "Sequence", "1"), "Save")))
        Dim html = s.PostBack("ProjectPhases.aspx", F("Name", "Design", "Sequence", "1", "Description", "the design phase", "Status", "Active"), "Save")
        Dim phase = Db("SELECT ProjectPhaseID FROM ProjectPhase WHERE ProjectID = @p0 AND PhaseName = 'Design'", id)
        ' Db gives "" when no row matches, so a non-empty value proves the Design phase was saved
        ' for this project.
        Assert.NotEqual("", phase)
        ' Clear empties the form, so the list page that follows shows Design as a row rather than
        ' as an open record.
        s.PostBack("ProjectPhases.aspx", F(), "Clear")
        html = s.GetPage("ProjectPhases.aspx")
        Assert.Contains(">Design<", html)
        ' Opening Design from its link fills the form with its values.
        html = s.PostBack("ProjectPhases.aspx", F(), Nothing, WebSession.LinkTarget(html, "Design"))
        Assert.Contains("value=""Design""", html)
        s.PostBack("ProjectPhases.aspx", F(), "Delete")
        s.PostBack("ProjectPhases.aspx", F(), "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM ProjectPhase WHERE ProjectPhaseID = @p0", CInt(phase)))
    End Sub

    <Fact> Public Sub PhaseRenamedThenDeletedIsClearedFromItsItems()
        Dim s = Login()
        Dim id = CreateProject(s, "PrjPR" & Stamp())
        s.GetPage("ProjectPhases.aspx")
        ' A sequence that is no whole number is refused.
        Assert.Contains("whole Number", Message(s.PostBack("ProjectPhases.aspx", F("Name", "Build", "Sequence", "1,5", "Description", "building"), "Save")))
        s.PostBack("ProjectPhases.aspx", F("Name", "Build", "Sequence", "1", "Description", "building"), "Save")
        ' This project's only phase, so the query needs no name.
        Dim phase = CInt(Db("SELECT ProjectPhaseID FROM ProjectPhase WHERE ProjectID = @p0", id))
        ' The item keeps the phase both by name, in ProjectPhase, and by ID. The checks below read
        ' the name column.
        Db("INSERT INTO ProjectItem (ProjectID, ItemName, ProjectPhase, ProjectPhaseID) VALUES (@p0, 'in build', 'Build', @p1) RETURNING 1", id, phase)
        ' Renamed and saved; then deleted while another name is typed in the box.
        s.PostBack("ProjectPhases.aspx", F("Name", "Construction"), "Save")
        Assert.Equal("Construction", Db("SELECT ProjectPhase FROM ProjectItem WHERE ProjectID = @p0", id))
        s.PostBack("ProjectPhases.aspx", F("Name", "Other"), "Delete")
        s.PostBack("ProjectPhases.aspx", F(), "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM ProjectPhase WHERE ProjectPhaseID = @p0", phase))
        ' A NULL or an empty ProjectPhase both come back as "" through Db.
        Assert.Equal("", Db("SELECT ProjectPhase FROM ProjectItem WHERE ProjectID = @p0", id))
    End Sub

    <Fact> Public Sub DependencyIsSetAndDeleted()
        Dim s = Login()
        Dim name = "PrjD" & Stamp()
        Dim id = CreateProject(s, name)
        ' Tier1 is set to the project name on both items; the Dependencies page lists them after
        ' the click on Button4.
        Dim first = Db("INSERT INTO ProjectItem (ProjectID, ItemName, Description, Sequence, Tier1) VALUES (@p0, 'First', 'first item', '1', @p1) RETURNING ProjectItemID", id, name)
        Dim second = Db("INSERT INTO ProjectItem (ProjectID, ItemName, Description, Sequence, Tier1) VALUES (@p0, 'Second', 'second item', '2', @p1) RETURNING ProjectItemID", id, name)
        s.GetPage("ProjectDependencies.aspx")
        ' Show the project's items, pick the first as predecessor and the second as successor.
        Dim html = s.PostBack("ProjectDependencies.aspx", F(), "Button4")
        html = s.PostBack("ProjectDependencies.aspx", F(), Nothing, WebSession.LinkTarget(html, first))
        html = s.PostBack("ProjectDependencies.aspx", F(), "Button1")
        ' The predecessor's ID must now sit in a form field.
        Assert.Contains("value=""" & first & """", html)
        html = s.PostBack("ProjectDependencies.aspx", F(), Nothing, WebSession.LinkTarget(html, second))
        html = s.PostBack("ProjectDependencies.aspx", F(), "Button2")
        Assert.Contains("value=""" & second & """", html)
        ' After the successor is set, both IDs are held in the form at once.
        Assert.Contains("value=""" & first & """", html)
        ' The harmless mistake: a completion criteria that is not valid SQL.
        Assert.Contains("invalid SQL", Message(s.PostBack("ProjectDependencies.aspx", F("Criteria", "Status = = 'Completed'"), "SaveAssociationType")))
        html = s.PostBack("ProjectDependencies.aspx", F("Criteria", "Status = 'Completed'", "Message", "finish the first item first"), "SaveAssociationType")
        Dim dep = Db("SELECT DependencyID FROM Dependency WHERE EAModule = 'Project' AND EAModuleID = @p0 AND PredecessorEAModuleID = @p1 AND SuccessorEAModuleID = @p2", id, CInt(first), CInt(second))
        Assert.NotEqual("", dep)
        ' The predecessor is stored as the module ProjectItem, not Project.
        Assert.Equal("ProjectItem", Db("SELECT PredecessorEAModule FROM Dependency WHERE DependencyID = @p0", CInt(dep)))
        ' Deleted after Yes.
        html = s.PostBack("ProjectDependencies.aspx", F(), "Button3")
        html = s.PostBack("ProjectDependencies.aspx", F(), Nothing, WebSession.LinkTarget(html, dep))
        s.PostBack("ProjectDependencies.aspx", F(), "DeleteAssociationType")
        s.PostBack("ProjectDependencies.aspx", F(), "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM Dependency WHERE DependencyID = @p0", CInt(dep)))
    End Sub

    <Fact> Public Sub DependencyIsChangedRightAfterSavingAndAfterReopening()
        Dim s = Login()
        Dim name = "PrjDC" & Stamp()
        Dim id = CreateProject(s, name)
        Dim first = Db("INSERT INTO ProjectItem (ProjectID, ItemName, Description, Sequence, Tier1) VALUES (@p0, 'First', 'first item', '1', @p1) RETURNING ProjectItemID", id, name)
        Dim second = Db("INSERT INTO ProjectItem (ProjectID, ItemName, Description, Sequence, Tier1) VALUES (@p0, 'Second', 'second item', '2', @p1) RETURNING ProjectItemID", id, name)
        s.GetPage("ProjectDependencies.aspx")
        Dim html = s.PostBack("ProjectDependencies.aspx", F(), "Button4")
        html = s.PostBack("ProjectDependencies.aspx", F(), Nothing, WebSession.LinkTarget(html, first))
        s.PostBack("ProjectDependencies.aspx", F(), "Button1")
        ' The reply to Button1 is not kept. The second item's link is looked up in the page
        ' returned after the first pick, which still lists the items.
        html = s.PostBack("ProjectDependencies.aspx", F(), Nothing, WebSession.LinkTarget(html, second))
        s.PostBack("ProjectDependencies.aspx", F(), "Button2")
        s.PostBack("ProjectDependencies.aspx", F("Criteria", "Status = 'Completed'", "Message", "first"), "SaveAssociationType")
        ' The project's only dependency, so the query needs no item IDs.
        Dim dep = CInt(Db("SELECT DependencyID FROM Dependency WHERE EAModule = 'Project' AND EAModuleID = @p0", id))
        ' Changed at once: the new dependency is updated.
        s.PostBack("ProjectDependencies.aspx", F("Message", "R&D first"), "SaveAssociationType")
        ' A save straight after the first one updates the same row. The message keeps its
        ' ampersand as typed.
        Assert.Equal("R&D first", Db("SELECT DependencyMessage FROM Dependency WHERE DependencyID = @p0", dep))
        ' Reopened from the list (no lock-down criteria) and changed: saved, the message kept as it was.
        html = s.PostBack("ProjectDependencies.aspx", F(), "Button3")
        ' The dependency is reopened from the Button3 list by its ID.
        s.PostBack("ProjectDependencies.aspx", F(), Nothing, WebSession.LinkTarget(html, CStr(dep)))
        s.PostBack("ProjectDependencies.aspx", F("Criteria", "Status = 'Closed'"), "SaveAssociationType")
        Assert.Equal("Status = 'Closed'", Db("SELECT SuccessionCriteria FROM Dependency WHERE DependencyID = @p0", dep))
        Assert.Equal("R&D first", Db("SELECT DependencyMessage FROM Dependency WHERE DependencyID = @p0", dep))
        ' The lock-down criteria stays empty, reading "" through Db whether NULL or blank.
        Assert.Equal("", Db("SELECT LockDownCriteria FROM Dependency WHERE DependencyID = @p0", dep))
    End Sub

    <Fact> Public Sub PlayerCommitteeMemberAndAssetAreAddedAndRemoved()
        Dim s = Login()
        ' The WHERE NOT EXISTS makes the insert a no-op when the agent is already there. RETURNING
        ' then yields no row, and Db returns "".
        Db("INSERT INTO Agents (AgentID, Name, AgentPassword, Status) SELECT 'i14member', 'Project member', 'i14', 'Logged Out' WHERE NOT EXISTS (SELECT 1 FROM Agents WHERE AgentID = 'i14member') RETURNING 1")
        Dim name = "PrjR" & Stamp()
        Dim id = CreateProject(s, name)
        Dim asset = "AST" & Stamp()
        Db("INSERT INTO Asset (Asset, AssetName) VALUES (@p0, @p0) RETURNING 1", asset)
        Dim html = s.GetPage("ProjectResources.aspx")
        ' The harmless mistake: a rate that is not a number.
        Assert.Contains("Standard Rate as a Number", Message(s.PostBack("ProjectResources.aspx", F("ppAgentList", Agent, "ppStandardRate", "fifty"), "AddIndividual")))
        ' A player.
        html = s.PostBack("ProjectResources.aspx", F("ppAgentList", Agent, "ppStandardRate", "50", "ppRole", "Developer", "ppStatus", "Assigned", "ppBookingType", "Hard"), "AddIndividual")
        ' "" here would mean no player row was added for the agent.
        Dim player = Db("SELECT ProjectResourceID FROM ProjectResource WHERE ProjectID = @p0 AND ResourceType = 'Project Player' AND ResourceName = @p1", id, Agent)
        Assert.NotEqual("", player)
        Assert.Equal("Developer", Db("SELECT Role FROM ProjectResource WHERE ProjectResourceID = @p0", CInt(player)))
        ' A committee member (an agent of its own: leaving the committee also leaves the committee's group).
        html = s.PostBack("ProjectResources.aspx", F("scAgentList", "i14member", "scRole", "Sponsor"), "AddSteeringCommitteeResource")
        Dim member = Db("SELECT ProjectResourceID FROM ProjectResource WHERE ProjectID = @p0 AND ResourceType = 'Steering Committee' AND ResourceName = 'i14member'", id)
        Assert.NotEqual("", member)
        ' An asset.
        html = s.PostBack("ProjectResources.aspx", F("aAsset", asset, "aStandardRate", "10"), "AddAsset")
        Dim assetRow = Db("SELECT ProjectResourceID FROM ProjectResource WHERE ProjectID = @p0 AND ResourceType = 'Asset' AND ResourceName = @p1", id, asset)
        Assert.NotEqual("", assetRow)
        ' Each removed after Yes, picked from its grid.
        html = s.GetPage("ProjectResources.aspx")
        html = s.PostBack("ProjectResources.aspx", F(), Nothing, WebSession.LinkTarget(html, Agent))
        s.PostBack("ProjectResources.aspx", F(), "RemoveProjectPlayer")
        ' RemoveProjectPlayer only asks; RemoveProjectPlayerYes removes the row picked from the
        ' grid.
        html = s.PostBack("ProjectResources.aspx", F(), "RemoveProjectPlayerYes")
        Assert.Equal("0", Db("SELECT count(*) FROM ProjectResource WHERE ProjectResourceID = @p0", CInt(player)))
        html = s.GetPage("ProjectResources.aspx")
        html = s.PostBack("ProjectResources.aspx", F(), Nothing, WebSession.LinkTarget(html, "i14member"))
        s.PostBack("ProjectResources.aspx", F(), "RemoveSteeringCommitteeMember")
        html = s.PostBack("ProjectResources.aspx", F(), "RemoveSteeringCommitteeMemberYes")
        Assert.Equal("0", Db("SELECT count(*) FROM ProjectResource WHERE ProjectResourceID = @p0", CInt(member)))
        html = s.GetPage("ProjectResources.aspx")
        html = s.PostBack("ProjectResources.aspx", F(), Nothing, WebSession.LinkTarget(html, asset))
        s.PostBack("ProjectResources.aspx", F(), "RemoveAsset")
        ' The asset removal follows the same ask-then-Yes pattern with its own buttons.
        html = s.PostBack("ProjectResources.aspx", F(), "RemoveAssetYes")
        Assert.Equal("0", Db("SELECT count(*) FROM ProjectResource WHERE ProjectResourceID = @p0", CInt(assetRow)))
    End Sub

    ' The __doPostBack target of the first row link of a grid.
    Private Shared Function FirstRowLink(html As String, grid As String) As String
        ' Matches a __doPostBack call whose quotes are HTML-encoded as &#39;. It captures a target
        ' of grid, then $ctl02$, then the rest up to the next &, so only the ctl02 row is matched.
        ' The grid name goes into the pattern unescaped and must hold no regex metacharacters. No
        ' match gives "".
        Return Regex.Match(html, "__doPostBack\(&#39;(" & grid & "\$ctl02\$[^&]+)&#39;").Groups(1).Value
    End Function

    <Fact> Public Sub WorklogEntryIsAddedChangedDeletedAndTracked()
        Dim s = Login()
        Dim name = "PrjW" & Stamp()
        Dim id = CreateProject(s, name)
        ' The tester works on the project as a player at a standard rate (the resources page's job).
        Db("INSERT INTO ProjectResource (ProjectID, ResourceName, ResourceType, StandardRate) VALUES (@p0, @p1, 'Project Player', 40) RETURNING 1", id, Agent)
        Dim html = s.GetPage("ProjectWorklog.aspx")
        ' The harmless mistake: hours that are not a number.
        Assert.Contains("Hours is not the correct format", Message(s.PostBack("ProjectWorklog.aspx", F("WorklogEntry", "work", "WorklogDuration", "two"), "AddWorklog")))
        html = s.PostBack("ProjectWorklog.aspx", F("WorklogEntry", "designed the schema", "WorklogDuration", "2.5", "WorklogDate", "12/01/2026 10:00:00", "Resource", Agent, "Rate", "Standard Rate"), "AddWorklog")
        Dim entry = Db("SELECT ProjectWorkLogID FROM ProjectWorkLog WHERE ProjectID = @p0", id)
        Assert.NotEqual("", entry)
        ' The comparison is done in SQL and comes back as a boolean that Db renders as "True".
        ' This avoids depending on how the decimal 2.5 would print.
        Assert.Equal("True", Db("SELECT HoursWorked = 2.5 FROM ProjectWorkLog WHERE ProjectWorkLogID = @p0", CInt(entry)))
        ' Changed.
        html = s.GetPage("ProjectWorklog.aspx")
        Assert.Contains("designed the schema", html)
        ' Opening the first row of DataGrid1 loads the entry into the form.
        html = s.PostBack("ProjectWorklog.aspx", F(), Nothing, FirstRowLink(html, "DataGrid1"))
        Assert.Contains(">designed the schema<", html)
        s.PostBack("ProjectWorklog.aspx", F("WorklogEntry", "designed and reviewed the schema", "WorklogDuration", "3"), "AddWorklog")
        Assert.Equal("designed and reviewed the schema", Db("SELECT Comments FROM ProjectWorkLog WHERE ProjectWorkLogID = @p0", CInt(entry)))
        ' The tracking page shows the project's counts and its worklog.
        Db("INSERT INTO ProjectItem (ProjectID, ItemName, Sequence) VALUES (@p0, 'one', '1') RETURNING 1", id)
        html = s.GetPage("ProjectTracking.aspx")
        ' 3 hours at the standard rate of 40 gives 120.00.
        Assert.Contains("120.00", html)
        Assert.Contains("value=""1"" name=""NumberOfProjectItems""", html)
        ' Total hours are 3, not 5.5. The edit replaced the 2.5 hours rather than adding a second
        ' entry.
        Assert.Contains("value=""3"" name=""TotalProjectHours""", html)
        ' Deleted after Yes.
        html = s.GetPage("ProjectWorklog.aspx")
        html = s.PostBack("ProjectWorklog.aspx", F(), Nothing, FirstRowLink(html, "DataGrid1"))
        s.PostBack("ProjectWorklog.aspx", F(), "DeleteWorklog")
        s.PostBack("ProjectWorklog.aspx", F(), "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM ProjectWorkLog WHERE ProjectWorkLogID = @p0", CInt(entry)))
    End Sub

    <Fact> Public Sub WorklogAtOvertimeRateReopensAtThatRate()
        Dim s = Login()
        CreateProject(s, "PrjO" & Stamp())
        s.GetPage("ProjectWorklog.aspx")
        ' No resource is posted here; only the rate choice is under test.
        s.PostBack("ProjectWorklog.aspx", F("WorklogEntry", "night shift", "WorklogDuration", "1", "Rate", "Overtime Rate"), "AddWorklog")
        Dim html = s.GetPage("ProjectWorklog.aspx")
        html = s.PostBack("ProjectWorklog.aspx", F(), Nothing, FirstRowLink(html, "DataGrid1"))
        Assert.Contains(">night shift<", html)
        ' The reopened entry shows Overtime Rate selected, not the default.
        Assert.Equal("Overtime Rate", WebSession.FormValues(html)("Rate"))
        ' Standard Rate is still there to pick.
        Assert.Contains(">Standard Rate<", html)
    End Sub

    <Fact> Public Sub WorklogDatabasesFollowTheLastPlatformChosen()
        Dim s = Login()
        Dim name = "PrjT" & Stamp()
        CreateProject(s, name)
        For Each row In {({"P1", "D1"}), ({"P2", "D2"})}
            ' Two categorizations for the project, both version V1: P1 with database D1 and P2
            ' with D2.
            Db("INSERT INTO Categorizations (EAModule, Product, Version, Platform, DB) VALUES ('Project', @p0, 'V1', @p1, @p2) RETURNING 1", name, row(0), row(1))
        Next
        s.GetPage("ProjectWorklog.aspx")
        ' Tier2, then Tier3, are each posted as their own drop-down's event, as a user picking
        ' them would.
        s.PostBack("ProjectWorklog.aspx", F("Tier2", "V1"), Nothing, "Tier2")
        s.PostBack("ProjectWorklog.aspx", F("Tier3", "P1"), Nothing, "Tier3")
        ' The platform is picked twice; the database list must follow the second pick, P2.
        Dim html = s.PostBack("ProjectWorklog.aspx", F("Tier3", "P2"), Nothing, "Tier3")
        Dim databases = Regex.Match(html, "<select[^>]*name=""Tier4""[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Assert.Contains(">D2<", databases)
        Assert.DoesNotContain(">D1<", databases)
        ' The database list keeps its blank option.
        Assert.Contains("<option value=""""></option>", databases)
    End Sub

    <Fact> Public Sub TrackingCountsOnlyTheProjectsOwnLateRows()
        Dim s = Login()
        Dim name = "PrjT" & Stamp()
        Dim id = CreateProject(s, name)
        ' A second project whose Tier1 is its own name; the late change and task below are filed
        ' under that name, not this project's.
        Dim other = CInt(Db("INSERT INTO Project (ProjectName, Tier1) VALUES (@p0, @p0) RETURNING ProjectID", name & "-o"))
        ' Both projects get one item with a past proposed end. Only this project's item should
        ' count as late.
        Db("INSERT INTO ProjectItem (ProjectID, ItemName, ProposedEndDate) VALUES (@p0, 'late', '2020-01-15'), (@p1, 'late', '2020-01-15') RETURNING 1", id, other)
        Db("INSERT INTO Change (Summary, Tier1, PlannedEndDate) VALUES ('late', @p0, '2020-01-15') RETURNING 1", name & "-o")
        Db("INSERT INTO Task (Summary, Tier1, PlannedEndDate) VALUES ('late', @p0, '2020-01-15') RETURNING 1", name & "-o")
        ' Opening the project makes it the one the tracking page reports on.
        OpenProject(s, name)
        Dim html = s.GetPage("ProjectTracking.aspx")
        Assert.Contains("value=""1"" name=""NumberOfLateProjectItems""", html)
        Assert.Contains("value=""0"" name=""NumberOfLateChangeRequests""", html)
        ' The other project's late change and task count as 0 here.
        Assert.Contains("value=""0"" name=""NumberOfLateTasks""", html)
    End Sub

    <Fact> Public Sub AssociationIsAddedOpenedAndDeleted()
        Dim s = Login()
        Dim name = "PrjA" & Stamp()
        Dim id = CreateProject(s, name)
        ' The change is filed under an unrelated Tier1, so only the search by its ID finds it.
        Dim change = CInt(Db("INSERT INTO Change (Summary, Tier1, Sequence) VALUES ('associated change', 'x', '1') RETURNING ChangeID"))
        Dim page = "ProjectAssociations.aspx"
        s.GetPage(page)
        ' Choosing Change as the module goes through the drop-down's own postback before the
        ' search.
        s.PostBack(page, F("EAModule", "Change"), Nothing, "EAModule")
        ' The found results hold a link for the change, labelled by its ID, which is clicked next.
        Dim found = s.PostBack(page, F("EAModule", "Change", "SearchCriteria", "ChangeID = " & change), "Search")
        ' The pick fills the project's own ID.
        Assert.Equal(CStr(id), WebSession.FormValues(s.PostBack(page, F(), Nothing, WebSession.LinkTarget(found, CStr(change))))("AssociatedID"))
        ' AddAssociation stores the link from this project to the picked change with the posted
        ' status, type and description.
        Dim listed = s.PostBack(page, F("Status", "Valid", "AssociationType", "Related To", "Description", "needs this change"), "AddAssociation")
        Dim assoc = Db("SELECT AssociationID FROM Association WHERE EAModule = 'Project' AND EAModuleID = @p0 AND AssociatedEAModule = 'Change' AND AssociatedEAModuleID = @p1", id, change)
        Assert.NotEqual("", assoc)
        ' Opened: the linked change comes up.
        s.PostBack(page, F(), Nothing, WebSession.LinkTarget(listed, "Change"))
        Assert.EndsWith("/Change.aspx", s.Url.AbsolutePath)
        ' Deleted after Yes.
        listed = s.GetPage(page)
        ' The association is opened through its Modify link before it is deleted.
        s.PostBack(page, F(), Nothing, WebSession.LinkTarget(listed, "Modify"))
        s.PostBack(page, F(), "DeleteAssociation")
        s.PostBack(page, F(), "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM Association WHERE AssociationID = @p0", CInt(assoc)))
    End Sub

    <Fact> Public Sub AssociationSearchCriteriaTypedAreKeptOverAVisitElsewhere()
        Dim s = Login()
        CreateProject(s, "PrjAK" & Stamp())
        Dim page = "ProjectAssociations.aspx"
        s.GetPage(page)
        s.PostBack(page, F("EAModule", "Change"), Nothing, "EAModule")
        s.PostBack(page, F("SearchCriteria", "Summary = 'kept'"), Nothing, "LinkButton2")
        Assert.EndsWith("/ProjectSearch.aspx", s.Url.AbsolutePath)
        ' Back on the page, the typed criteria are still in the box.
        Assert.Equal("Summary = 'kept'", WebSession.FormValues(s.GetPage(page))("SearchCriteria"))
    End Sub

    <Fact> Public Sub GlobalSavedCriteriaPickedIsDeleted()
        Dim s = Login()
        CreateProject(s, "PrjAG" & Stamp())
        ' The saved criteria belong to 'Global', not to the test agent, and are filed under
        ' Change.
        Dim criteria = Db("INSERT INTO SearchCriteria (AgentID, EAModule, Criteria) VALUES ('Global', 'Change', @p0) RETURNING CriteriaID", "ChangeID = -" & Stamp())
        Dim page = "ProjectAssociations.aspx"
        s.GetPage(page)
        s.PostBack(page, F("EAModule", "Change"), Nothing, "EAModule")
        ' Picking the saved criteria and pressing DeletePreSavedCriteria only asks;
        ' DeleteCriteriaYes removes the row.
        s.PostBack(page, F("PreSavedCriteria", criteria), "DeletePreSavedCriteria")
        s.PostBack(page, F("PreSavedCriteria", criteria), "DeleteCriteriaYes")
        Assert.Equal("0", Db("SELECT count(*) FROM SearchCriteria WHERE CriteriaID = @p0", CInt(criteria)))
    End Sub

    ' Posts the page's form with a file in FileInput (content Nothing: no file chosen).
    Private Shared Function PostFile(s As WebSession, page As String, html As String, button As String, fileName As String, content As String) As String
        ' Posts with the session's own HttpClient, taken by reflection as in Login, so the request
        ' carries the same session cookies.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        Dim form = WebSession.FormValues(html)
        ' Empty __EVENTTARGET and __EVENTARGUMENT leave the button as the only trigger. ASP.NET
        ' treats a submit button as clicked when its name is present in the posted form.
        form("__EVENTTARGET") = "" : form("__EVENTARGUMENT") = "" : form(button) = button
        Using body As New Net.Http.MultipartFormDataContent()
            For Each kv In form : body.Add(New Net.Http.StringContent(kv.Value), kv.Key) : Next
            Dim file As New Net.Http.ByteArrayContent(Text.Encoding.UTF8.GetBytes(If(content, "")))
            file.Headers.ContentType = New Net.Http.Headers.MediaTypeHeaderValue("text/plain")
            file.Headers.ContentDisposition = New Net.Http.Headers.ContentDispositionHeaderValue("form-data") With {
                .Name = """FileInput""", .FileName = """" & If(content Is Nothing, "", fileName) & """"}
            body.Add(file)
            ' The relative page name resolves against the HttpClient's BaseAddress. The two
            ' .Result calls block until the whole reply body is read, and that body is returned as
            ' is.
            Return client.PostAsync(page, body).Result.Content.ReadAsStringAsync().Result
        End Using
    End Function

    <Fact> Public Sub FileIsAttachedShownSavedAndDeleted()
        Dim s = Login()
        Dim id = CreateProject(s, "PrjF" & Stamp())
        Dim page = "ProjectAttachments.aspx"
        Dim name = "plan" & Stamp() & ".txt"
        Dim html = s.GetPage(page)
        ' The harmless mistake: no file chosen.
        Assert.Contains("Please select a file to attach", Message(PostFile(s, page, html, "AddAttachment", name, Nothing)))
        ' A freshly fetched page is passed, so the form fields sent match the page's current
        ' state.
        html = PostFile(s, page, s.GetPage(page), "AddAttachment", name, "project plan")
        Assert.Contains(">" & name & "<", html)
        Assert.Equal("1", Db("SELECT count(*) FROM Attachments WHERE EAModule = 'Project' AND EAModuleID = @p0", id))
        html = s.GetPage(page)
        html = s.PostBack(page, F("AttachmentList", name), "ShowAttachment")
        ' Showing the file emits a window.open script for /Attachments/Project followed by the
        ' project ID, a slash and the file name.
        Assert.Contains("window.open('/Attachments/Project" & id & "/" & name & "')", html)
        html = s.PostBack(page, F("AttachmentList", name), "SaveToDisk")
        ' SaveToDisk answers with the file's own bytes as the body, equal to the content uploaded.
        Assert.Equal("project plan", html)
        s.GetPage(page)
        s.PostBack(page, F("AttachmentList", name), "DeleteAttachment")
        html = s.PostBack(page, F("AttachmentList", name), "DeleteYes")
        Assert.DoesNotContain(">" & name & "<", html)
        Assert.Equal("0", Db("SELECT count(*) FROM Attachments WHERE EAModule = 'Project' AND EAModuleID = @p0", id))
    End Sub

    <Fact> Public Sub ConsoleListsProjectsUnderItsFiltersAndOpensOne()
        Dim s = Login()
        Dim late = "PrjL" & Stamp()
        Dim lateId = CreateProject(s, late)
        ' A late project: its proposed end has passed and it has not ended.
        s.PostBack("Project.aspx", F("Name", late, "ProposedEnd", "1/15/2020 10:00:00"), "Save")
        ' extract(year ...)::int comes back as a plain integer string, confirming the posted date
        ' was read and stored.
        Assert.Equal("2020", Db("SELECT extract(year FROM ProposedEnd)::int FROM Project WHERE ProjectID = @p0", lateId))
        Dim proposed = "PrjQ" & Stamp()
        Dim proposedId = CreateProject(s, proposed)
        ' The second project is changed to Proposed on its own page after creation.
        s.PostBack("Project.aspx", F("Name", proposed, "Status", "Proposed"), "Save")
        Dim html = s.GetPage("ProjectConsole.aspx")
        ' Late projects: the late one, not the proposed one.
        html = s.PostBack("ProjectConsole.aspx", F(), "Button1")
        Assert.Contains(">" & late & "<", html)
        Assert.DoesNotContain(">" & proposed & "<", html)
        ' Awaiting approval: the proposed one only.
        html = s.PostBack("ProjectConsole.aspx", F(), "Button3")
        Assert.Contains(">" & proposed & "<", html)
        Assert.DoesNotContain(">" & late & "<", html)
        ' Opens one.
        html = s.PostBack("ProjectConsole.aspx", F(), Nothing, WebSession.LinkTarget(html, CStr(proposedId)))
        Assert.EndsWith("/Project.aspx", s.Url.AbsolutePath)
        Assert.Contains("value=""" & proposed & """", html)
    End Sub

    <Fact> Public Sub ConsoleListsLateItemsOnTheirFirstPageAndOpensTheirProject()
        Dim s = Login()
        Dim name = "PrjLI" & Stamp()
        Dim id = CreateProject(s, name)
        Db("INSERT INTO ProjectItem (ProjectID, ItemName, Status, ProposedEndDate) VALUES (@p0, @p1, 'Active', '2020-01-15') RETURNING 1", id, name & " item")
        ' generate_series writes eleven Proposed projects named name-1 to name-11. This gives the
        ' Button3 list at least a second page.
        Db("INSERT INTO Project (ProjectName, Status) SELECT @p0 || g, 'Proposed' FROM generate_series(1, 11) g RETURNING 1", name & "-")
        ' Another filter paged on first.
        Dim html = s.GetPage("ProjectConsole.aspx")
        html = s.PostBack("ProjectConsole.aspx", F(), "Button3")
        ' Paging Button3's list forward first tests that switching to another filter does not
        ' carry the page number over.
        html = s.PostBack("ProjectConsole.aspx", F(), Nothing, WebSession.LinkTarget(html, "&gt;"))
        html = s.PostBack("ProjectConsole.aspx", F(), "Button2")
        ' Button2 lists late items, and the new item, with a past proposed end, must be on the
        ' page shown.
        Assert.Contains(">" & name & " item<", html)
        ' Clicking the item's row opens its project, not the item.
        html = s.PostBack("ProjectConsole.aspx", F(), Nothing, WebSession.RowLinkTarget(html, name & " item"))
        Assert.EndsWith("/Project.aspx", s.Url.AbsolutePath)
        Assert.Contains("value=""" & name & """", html)
    End Sub

    <Fact> Public Sub ConsoleReopensOnThePageLeft()
        Dim s = Login()
        Dim name = "PrjCP" & Stamp()
        Db("INSERT INTO Project (ProjectName, Status) SELECT @p0 || g, 'Proposed' FROM generate_series(1, 11) g RETURNING 1", name & "-")
        Dim html = s.GetPage("ProjectConsole.aspx")
        html = s.PostBack("ProjectConsole.aspx", F(), "Button3")
        html = s.PostBack("ProjectConsole.aspx", F(), Nothing, WebSession.LinkTarget(html, "&gt;"))
        ' Other tests' proposed projects may add further pages; only being on page 2 is checked.
        Assert.Matches("Viewing Page 2 ", html)
        ' Back on the console later: the same page.
        s.GetPage("Project.aspx")
        ' After a visit to another page, the console comes back on the page left, not on page 1.
        html = s.GetPage("ProjectConsole.aspx")
        Assert.Matches("Viewing Page 2 ", html)
        Assert.Matches("Displaying 11-", html)
    End Sub

    ' Rules the jobs rest on.

    <Fact> Public Sub ProjectRules()
        Dim s = Login()
        Dim name = "PrjU" & Stamp()
        Dim id = CreateProject(s, name)
        ' A second project of the same name would share its categorization: refused.
        s.PostBack("Project.aspx", F(), "Clear")
        Assert.Contains("Project Categorization already exists", Message(s.PostBack("Project.aspx", F("Name", name, "Status", "Active"), "Save")))
        Assert.Equal("1", Db("SELECT count(*) FROM Project WHERE ProjectName = @p0", name))
        ' A date that is no date is refused.
        OpenProject(s, name)
        ' A Deadline of "soon" must be refused as no date.
        Assert.Contains("Deadline Date is not a correct Date", Message(s.PostBack("Project.aspx", F("Deadline", "soon"), "Save")))
        ' Delete, then No: the project stays.
        OpenProject(s, name)
        s.PostBack("Project.aspx", F(), "Delete")
        ' No answers the Delete question, and the project stays.
        s.PostBack("Project.aspx", F(), "No")
        Assert.Equal("1", Db("SELECT count(*) FROM Project WHERE ProjectID = @p0", id))
    End Sub

    <Fact> Public Sub ItemPhaseAndResourceRules()
        Dim s = Login()
        Dim name = "PrjV" & Stamp()
        Dim id = CreateProject(s, name)
        s.GetPage("ProjectItems.aspx")
        ' Each empty required field brings up its own message: first the item name, then the
        ' description.
        Assert.Contains("Please enter the Item Name", Message(s.PostBack("ProjectItems.aspx", F("Name", "", "Sequence", "1"), "SaveProjectItem")))
        Assert.Contains("Please enter the Item Description", Message(s.PostBack("ProjectItems.aspx", F("Name", "x", "Sequence", "1", "Description", ""), "SaveProjectItem")))
        ' AddResource with no item open is refused.
        Assert.Contains("Please select a Project Item", Message(s.PostBack("ProjectItems.aspx", F(), "AddResource")))
        ' The other item is deleted meanwhile (another user): the load of the open item's page fails, and says so.
        Dim first = Db("INSERT INTO ProjectItem (ProjectID, ItemName, Sequence, Description) VALUES (@p0, 'first', 1, 'd') RETURNING ProjectItemID", id)
        Dim second = Db("INSERT INTO ProjectItem (ProjectID, ItemName, Sequence, Description) VALUES (@p0, 'second', 2, 'd') RETURNING ProjectItemID", id)
        ' Opens the first item, then the second is deleted straight in the database, behind the
        ' open page.
        s.PostBack("ProjectItems.aspx", F(), Nothing, WebSession.LinkTarget(s.GetPage("ProjectItems.aspx"), first))
        Db("DELETE FROM ProjectItem WHERE ProjectItemID = @p0 RETURNING 1", CInt(second))
        ' Reloading the page must show some message; only that Message is non-empty is checked,
        ' not its text.
        Assert.NotEqual("", Message(s.GetPage("ProjectItems.aspx")))
        ' Deleting a phase clears it from the items filed under it.
        s.GetPage("ProjectPhases.aspx")
        ' An empty phase sequence is refused with its own message.
        Assert.Contains("Please enter the Sequence", Message(s.PostBack("ProjectPhases.aspx", F("Name", "Test", "Sequence", ""), "Save")))
        s.PostBack("ProjectPhases.aspx", F("Name", "Test", "Sequence", "1", "Description", "testing"), "Save")
        Dim phase = Db("SELECT ProjectPhaseID FROM ProjectPhase WHERE ProjectID = @p0", id)
        Db("INSERT INTO ProjectItem (ProjectID, ItemName, ProjectPhase, ProjectPhaseID) VALUES (@p0, 'in test', 'Test', @p1) RETURNING 1", id, CInt(phase))
        s.PostBack("ProjectPhases.aspx", F(), "Clear")
        Dim html = s.GetPage("ProjectPhases.aspx")
        ' The phase is opened from its link on a freshly loaded list, after Clear emptied the
        ' form.
        s.PostBack("ProjectPhases.aspx", F(), Nothing, WebSession.LinkTarget(html, "Test"))
        s.PostBack("ProjectPhases.aspx", F(), "Delete")
        s.PostBack("ProjectPhases.aspx", F(), "Yes")
        ' After Yes, the item's phase name reads "" through Db.
        Assert.Equal("", Db("SELECT ProjectPhase FROM ProjectItem WHERE ProjectID = @p0 AND ItemName = 'in test'", id))
        ' Resources: an agent is needed.
        s.GetPage("ProjectResources.aspx")
        ' Adding a player with no agent chosen is refused.
        Assert.Contains("Please select an Agent", Message(s.PostBack("ProjectResources.aspx", F("ppAgentList", ""), "AddIndividual")))
        ' Adding an asset with none chosen is refused.
        Assert.Contains("Please select an Asset", Message(s.PostBack("ProjectResources.aspx", F("aAsset", ""), "AddAsset")))
    End Sub

    <Fact> Public Sub WorklogDependencyAssociationAndAttachmentRules()
        Dim s = Login()
        Dim name = "PrjX" & Stamp()
        Dim id = CreateProject(s, name)
        s.GetPage("ProjectWorklog.aspx")
        ' An empty worklog entry is refused before its date is checked.
        Assert.Contains("Please enter the Worklog Details", Message(s.PostBack("ProjectWorklog.aspx", F("WorklogEntry", ""), "AddWorklog")))
        ' A date of "someday" is refused as wrongly formatted.
        Assert.Contains("Worklog Date is not the correct format", Message(s.PostBack("ProjectWorklog.aspx", F("WorklogEntry", "x", "WorklogDate", "someday"), "AddWorklog")))
        s.GetPage("ProjectDependencies.aspx")
        ' Saving a dependency with valid criteria but no predecessor picked is refused.
        Assert.Contains("Please enter the Predecessor EAModule", Message(s.PostBack("ProjectDependencies.aspx", F("Criteria", "Status = 'Completed'"), "SaveAssociationType")))
        ' A project is not associated with itself.
        Dim page = "ProjectAssociations.aspx"
        s.GetPage(page)
        s.PostBack(page, F("EAModule", "Project"), Nothing, "EAModule")
        ' The search by ProjectID finds this project itself, whose link is clicked next.
        Dim found = s.PostBack(page, F("EAModule", "Project", "SearchCriteria", "ProjectID = " & id), "Search")
        s.PostBack(page, F(), Nothing, WebSession.LinkTarget(found, CStr(id)))
        ' Adding an association from the project to itself is refused with its own message.
        Assert.Contains("cannot Associate a Project to itself", Message(s.PostBack(page, F("Status", "Valid", "AssociationType", "Related To", "AssociatedID", CStr(id)), "AddAssociation")))
        ' The same file name twice is refused.
        Dim file = "twice" & Stamp() & ".txt"
        ' The first upload of this file name is stored; the second, with different content, is
        ' refused.
        PostFile(s, "ProjectAttachments.aspx", s.GetPage("ProjectAttachments.aspx"), "AddAttachment", file, "one")
        Assert.Contains("already attached to the Project", Message(PostFile(s, "ProjectAttachments.aspx", s.GetPage("ProjectAttachments.aspx"), "AddAttachment", file, "two")))
        ' Only the first upload left an Attachments row.
        Assert.Equal("1", Db("SELECT count(*) FROM Attachments WHERE EAModule = 'Project' AND EAModuleID = @p0", id))
    End Sub
End Class
