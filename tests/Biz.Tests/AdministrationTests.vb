Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>The administration pages (groups, assignments, categorizations, statuses, notifications,
''' escalations, auditing), each job from the login page as the administrator.</summary>
Public Class AdministrationTests

    ' A logged-in administrator on page Path.
    Private Shared Function Admin(path As String) As WebSession
        ' Each call opens a fresh WebSession, so tests share no cookies or view state. Any page
        ' that does not answer 200 fails the test here rather than at some later assertion.
        Dim s As New WebSession()
        s.Login("admin", "admin")
        s.GetPage(path)
        Assert.Equal(Net.HttpStatusCode.OK, s.Status)
        Return s
    End Function

    ' Clicks the grid link (ButtonColumn) whose text is Text on the page last fetched.
    Private Shared Function Pick(s As WebSession, path As String, html As String, text As String, Optional grid As String = "DataGrid1") As String
        ' Scans at most ten grid pages. Each pass checks the links in the current HTML; when no
        ' link text equals Text, it follows the pager's next link and scans the HTML that postback
        ' returns. With no next link, or after ten pages, the test fails and the message names the
        ' missing text.
        For page = 1 To 10
            Dim nextPage As String = Nothing
            ' The page HTML-encodes the quotes of __doPostBack('target','argument') as &#39;.
            ' Group 1 is the event target, which must start with the grid's name, so links of
            ' other grids are skipped; group 2 is the argument and group 3 the link text.
            ' IgnoreCase lets "Datagrid2" match a target spelled DataGrid2.
            For Each m As Match In Regex.Matches(html, "__doPostBack\(&#39;(" & grid & "[^&]*)&#39;,&#39;(.*?)&#39;\)""[^>]*>(.*?)</a>", RegexOptions.IgnoreCase)
                ' Text and argument are compared after decoding, so a name containing & or quotes
                ' still matches. The click is replayed as a postback with that target and
                ' argument, and the resulting HTML is returned.
                If Net.WebUtility.HtmlDecode(m.Groups(3).Value) = text Then Return s.PostBack(path, Nothing, Nothing, m.Groups(1).Value, Net.WebUtility.HtmlDecode(m.Groups(2).Value))
                ' "&gt;" is the encoded ">" of the pager's next-page link; if several appear, the
                ' last one seen is followed.
                If m.Groups(3).Value = "&gt;" Then nextPage = m.Groups(1).Value
            Next
            If nextPage Is Nothing Then Exit For
            html = s.PostBack(path, Nothing, Nothing, nextPage)
        Next
        Throw New Xunit.Sdk.XunitException("no grid link " & text)
    End Function

    Private Shared Function Fields(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        ' Reads the arguments as name, value pairs, so an odd trailing name is dropped:
        ' Fields("A", "1", "B") has length 3, runs only i = 0, and gives {A: 1}. A repeated name
        ' keeps its last value.
        For i = 0 To pairs.Length - 2 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    ' The texts of a drop-down list's options.
    Private Shared Function Options(html As String, name As String) As List(Of String)
        ' Singleline lets the select's options span lines. If no select has that name, group 1 is
        ' empty and the result is an empty list rather than an error.
        Dim m = Regex.Match(html, "<select\b[^>]*name=""" & Regex.Escape(name) & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
        Return Regex.Matches(m.Groups(1).Value, "<option[^>]*>(.*?)</option>").Cast(Of Match)().Select(Function(o) Net.WebUtility.HtmlDecode(o.Groups(1).Value)).ToList()
    End Function

    ' The first value of a query as text, and as a count.
    Private Shared Function Q(sql As String, ParamArray args() As Object) As String
        ' Convert.ToString gives "" for both Nothing (no row) and DBNull (a NULL value). That is
        ' why tests check that a row exists with Assert.NotEqual("", id), and why a cleared column
        ' reads as "" whether it was stored empty or NULL.
        Return Convert.ToString(WebSession.DbScalar(sql, args))
    End Function

    Private Shared Function N(sql As String, ParamArray args() As Object) As Long
        ' No row gives Nothing, which Convert.ToInt64 turns into 0. A NULL (DBNull) makes
        ' Convert.ToInt64 throw instead.
        Return Convert.ToInt64(WebSession.DbScalar(sql, args))
    End Function

    Private Shared Function Unique(prefix As String) As String
        ' Appends the tick count's digits from the ninth on. The last digits change every 100 ns
        ' tick, so names made by runs moments apart differ and each test finds its own rows by
        ' name.
        Return prefix & " " & DateTime.Now.Ticks.ToString().Substring(8)
    End Function

    <Fact> Public Sub GroupIsCreatedFoundChangedPrintedAndDeleted()
        Const P = "Groups.aspx"
        Dim s = Admin(P)
        Dim name = Unique("T3 Group")
        ' The empty name is reported before the status is checked. The next post, with a name but
        ' a blank status, then gets the status message.
        Assert.Contains("Please enter a Group Name", s.PostBack(P, Fields("GroupName", ""), "SaveGroup"))
        Assert.Contains("Please choose a Group Status", s.PostBack(P, Fields("GroupName", name, "GroupStatus", " "), "SaveGroup"))
        s.PostBack(P, Fields("GroupName", name, "GroupStatus", "Active", "GroupComments", "first"), "SaveGroup")
        ' DbScalar gives Nothing when no group of that name was saved, which fails NotNull. The
        ' raw value is then reused as the parameter for the later queries on this group.
        Dim id = WebSession.DbScalar("SELECT GroupID FROM Groups WHERE GroupName = @p0", name)
        Assert.NotNull(id)
        ' Found by the search, then changed.
        Dim html = s.PostBack(P, Fields("GroupName", name, "GroupStatus", " "), "Search")
        ' The name is unique, so the search finds exactly this group.
        Assert.Contains("1 of 1 Groups Found", html)
        ' Clicking the group's name in the results loads it into the form, where the name shows as
        ' a text box value.
        html = Pick(s, P, html, name)
        Assert.Contains("value=""" & name & """", html)
        s.PostBack(P, Fields("GroupComments", "changed"), "SaveGroup")
        Assert.Equal("changed", Q("SELECT GroupComment FROM Groups WHERE GroupID = @p0", id))
        ' A member added and removed.
        Assert.Contains("admin", Options(s.PostBack(P, Fields("SelectAgent", "admin"), "AddAgenttoGroup"), "GroupMembers"))
        ' Removing a member takes two posts, the delete request and the Yesdeleteagent
        ' confirmation. The removal is checked both in the page's list and in GroupMembers.
        s.PostBack(P, Fields("GroupMembers", "admin"), "DeleteAgentFromGroup")
        Assert.DoesNotContain("admin", Options(s.PostBack(P, Fields("GroupMembers", "admin"), "Yesdeleteagent"), "GroupMembers"))
        Assert.True(N("SELECT count(*) FROM GroupMembers WHERE GroupID = @p0", id) = 0, "member removed")
        ' A permission added (twice: the second is refused) and removed.
        Assert.Contains("Delete - Administration", Options(s.PostBack(P, Fields("SelectModule", "Administration", "SelectPermission", "Delete"), "AddPermissiontoGroup"), "GroupPermissions"))
        ' The same module and permission pair posted a second time is refused and must not add a
        ' second entry.
        Assert.Contains("already exists", s.PostBack(P, Fields("SelectModule", "Administration", "SelectPermission", "Delete"), "AddPermissiontoGroup"))
        s.PostBack(P, Fields("GroupPermissions", "Delete - Administration"), "DeletePermissionfromGroup")
        Assert.DoesNotContain("Delete - Administration", Options(s.PostBack(P, Fields("GroupPermissions", "Delete - Administration"), "YesDeletePermission"), "GroupPermissions"))
        ' The print gives the report stand-in's PDF, and nothing of the page after it.
        Dim pdf = s.PostBack(P, Nothing, "PrintGroupInfo")
        Assert.StartsWith("%PDF", pdf)
        Assert.EndsWith("%%EOF" & vbLf, pdf)
        ' Deleted after the confirmation.
        s.GetPage(P)
        html = Pick(s, P, s.PostBack(P, Fields("GroupName", name, "GroupStatus", " "), "Search"), name)
        ' Deleting takes two posts, DeleteGroup and then the Yes confirmation; the row must be
        ' gone only after both.
        s.PostBack(P, Nothing, "DeleteGroup")
        s.PostBack(P, Nothing, "Yes")
        Assert.True(N("SELECT count(*) FROM Groups WHERE GroupID = @p0", id) = 0, "group deleted")
    End Sub

    ' Rule: a new group gets the default Read, Modify and Create rights on Change, as on Incident and Asset.
    <Fact> Public Sub NewGroupMayCreateChanges()
        Const P = "Groups.aspx"
        Dim s = Admin(P)
        Dim name = Unique("T3 Group")
        s.PostBack(P, Fields("GroupName", name, "GroupStatus", "Active"), "SaveGroup")
        Dim id = WebSession.DbScalar("SELECT GroupID FROM Groups WHERE GroupName = @p0", name)
        ' Exactly one Create row on Change must exist, so a missing default or a duplicated one
        ' both fail.
        Assert.Equal(1L, N("SELECT count(*) FROM GroupPermissions WHERE GroupID = @p0 AND PermissionType = 'Create' AND EAModule = 'Change'", id))
        ' The group's permission rows are deleted before the group itself; DbScalar's result is
        ' ignored for these statements.
        WebSession.DbScalar("DELETE FROM GroupPermissions WHERE GroupID = @p0", id)
        WebSession.DbScalar("DELETE FROM Groups WHERE GroupID = @p0", id)
    End Sub

    <Fact> Public Sub GroupAssignmentIsSavedChangedAndDeleted()
        Const P = "GroupAssignments.aspx"
        Dim product = Unique("T3Prod")
        ' A categorization row of its own gives the cascade a known product, version, platform and
        ' database. The Finally block removes it whether or not the assertions pass.
        WebSession.DbScalar("INSERT INTO Categorizations (Product, Version, Platform, DB, Company, EAModule) VALUES (@p0, '1.0', 'Linux', 'PG', '', 'Incident')", product)
        Try
            Dim s = Admin(P)
            ' The tier lists cascade from the module down.
            Assert.Contains(product, Options(s.PostBack(P, Fields("EAModule", "Incident"), Nothing, "EAModule"), "Product"))
            Assert.Contains("1.0", Options(s.PostBack(P, Fields("Product", product), Nothing, "Product"), "Version"))
            Assert.Contains("Linux", Options(s.PostBack(P, Fields("Version", "1.0"), Nothing, "Version"), "Platform"))
            Assert.Contains("PG", Options(s.PostBack(P, Fields("Platform", "Linux"), Nothing, "Platform"), "Database"))
            Assert.Contains("Please select the Group to Assign", s.PostBack(P, Fields("AssignToGroup", " "), "SaveGroupAssignment"))
            ' AssignToGroup and Database are posted with the save; the row is then found by
            ' product, group and database.
            s.PostBack(P, Fields("AssignToGroup", "Management", "Database", "PG"), "SaveGroupAssignment")
            Dim id = Q("SELECT GroupAssignmentID FROM GroupAssignments WHERE AssignProduct = @p0 AND GroupName = 'Management' AND AssignDatabase = 'PG'", product)
            Assert.NotEqual("", id)
            ' Picked from the grid, changed, then deleted after the confirmation.
            Pick(s, P, s.GetPage(P), id)
            s.PostBack(P, Fields("AssignToGroup", "Administrators"), "SaveGroupAssignment")
            ' Q gives the ID as text; CInt turns it back into a number for the query parameter.
            Assert.Equal("Administrators", Q("SELECT GroupName FROM GroupAssignments WHERE GroupAssignmentID = @p0", CInt(id)))
            s.PostBack(P, Nothing, "DeleteGroupAssignment")
            s.PostBack(P, Nothing, "Yes")
            Assert.True(N("SELECT count(*) FROM GroupAssignments WHERE GroupAssignmentID = @p0", CInt(id)) = 0, "assignment deleted")
        Finally
            WebSession.DbScalar("DELETE FROM Categorizations WHERE Product = @p0", product)
        End Try
    End Sub

    <Fact> Public Sub AgentAssignmentIsSavedChangedAndDeleted()
        Const P = "AgentAssignments.aspx"
        ' The criteria carries the tick count's digits from the eleventh on, so the saved row can
        ' be found by its criteria text alone.
        Dim criteria = "Priority = " & DateTime.Now.Ticks.ToString().Substring(10)
        Dim s = Admin(P)
        Assert.Contains("Please enter the Assignment Criteria", s.PostBack(P, Fields("EAModule", "Incident", "AssignmentCriteria", ""), "SaveAgentAssignment"))
        ' An unbalanced "(" makes the criteria invalid; it must be refused with a message rather
        ' than saved.
        Assert.Contains("Assignment Criteria is invalid", s.PostBack(P, Fields("EAModule", "Incident", "AssignmentCriteria", "Priority = (", "AssignToGroup", "Management"), "SaveAgentAssignment"))
        s.PostBack(P, Fields("EAModule", "Incident", "AssignmentCriteria", criteria, "AssignToGroup", "Management"), "SaveAgentAssignment")
        ' The save must fill in the defaults, Round Robin and Enabled 'TRUE', since neither was
        ' posted.
        Dim id = Q("SELECT AssignmentID FROM AgentAssignments WHERE AssignmentCriteria = @p0 AND AssignmentGroup = 'Management' AND AssignmentType = 'Round Robin' AND Enabled = 'TRUE'", criteria)
        Assert.NotEqual("", id)
        ' Picked, made an individual assignment to admin, then deleted.
        Pick(s, P, s.GetPage(P), id)
        ' Switching AssignmentType to Individual refills AssignToGroup with agents instead of
        ' groups, so admin becomes a choice.
        Assert.Contains("admin", Options(s.PostBack(P, Fields("AssignmentType", "Individual"), Nothing, "AssignmentType"), "AssignToGroup"))
        s.PostBack(P, Fields("AssignToGroup", "admin"), "SaveAgentAssignment")
        ' PostgreSQL's || joins type and group into one value, so a single Q checks both columns.
        Assert.Equal("Individual admin", Q("SELECT AssignmentType || ' ' || AssignmentGroup FROM AgentAssignments WHERE AssignmentID = @p0", CInt(id)))
        s.PostBack(P, Nothing, "DeleteAgentAssignment")
        s.PostBack(P, Nothing, "Yes")
        Assert.True(N("SELECT count(*) FROM AgentAssignments WHERE AssignmentID = @p0", CInt(id)) = 0, "assignment deleted")
    End Sub

    <Fact> Public Sub AgentLoginSessionIsListedAndForcedOut()
        Const P = "AgentLogins.aspx"
        ' ON CONFLICT DO NOTHING lets the insert run on every test run; the agent starts as
        ' 'Logged Out' and its own login must mark it 'Logged In'.
        WebSession.DbScalar("INSERT INTO Agents (AgentID, Name, AgentPassword, AgentStatus, Status, EMailAddress) VALUES ('t3agent', 'T3 Agent', 'pw', 'Available', 'Logged Out', 't3agent@localhost') ON CONFLICT DO NOTHING")
        Dim agent As New WebSession()
        agent.Login("t3agent", "pw")
        Assert.Equal("Logged In", Q("SELECT Status FROM Agents WHERE AgentID = 't3agent'"))
        Dim s = Admin(P)
        ' With no agent picked, the log-out button must answer with a prompt.
        Assert.Contains("Please select an Agent to Log Out", s.PostBack(P, Nothing, "LogAgentOut"))
        Dim html = Pick(s, P, s.GetPage(P), "t3agent")
        Assert.Contains("Logged In", html)
        ' Posts to the URL the pick left the session on, query string included, rather than to P.
        s.PostBack(s.Url.PathAndQuery, Nothing, "LogAgentOut")
        Assert.Equal("Logged Out", Q("SELECT Status FROM Agents WHERE AgentID = 't3agent'"))
        ' The forced-out agent's next page sends it to the login page.
        agent.GetPage("AgentConsole.aspx")
        Assert.Contains("Login.aspx", agent.Url.ToString())
    End Sub

    <Fact> Public Sub AgentLookupHandsTheChosenGroupsAgentToTheIncident()
        Const P = "AgentLookup.aspx"
        WebSession.DbScalar("INSERT INTO Agents (AgentID, Name, AgentPassword, AgentStatus, Status) VALUES ('t3agent', 'T3 Agent', 'pw', 'Available', 'Logged Out') ON CONFLICT DO NOTHING")
        ' Both inserts are idempotent, so the agent is a member of group 2 however often the test
        ' runs.
        WebSession.DbScalar("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (2, 't3agent') ON CONFLICT DO NOTHING")
        Dim s = Admin(P)
        Dim html = Pick(s, P, s.GetPage(P), "Management")
        Assert.Contains("Displaying Management Members.", html)
        ' The agents of the chosen group are in the second grid, so its name is passed and
        ' DataGrid1's links are skipped.
        Pick(s, P, html, "t3agent", "Datagrid2")
        ' The incident page takes the agent and group from the session (IncidentAssignedTo, IncidentAssignedToGroup).
        s.PostBack(P, Nothing, "AssignAnalyst")
        Assert.EndsWith("/Incident.aspx", s.Url.AbsolutePath)
    End Sub

    <Fact> Public Sub CategorizationIsSavedCopiedCascadedAndDeleted()
        Const P = "Categorization.aspx"
        Dim product = Unique("T3Cat")
        Dim s = Admin(P)
        ' An empty Product is reported as Tier1, the name the page shows for that field.
        Assert.Contains("Please enter the Tier1.", s.PostBack(P, Fields("Product", ""), "SaveCategorization"))
        s.PostBack(P, Fields("Product", product, "Version", "v1", "Platform", "Lin", "Database", "PG", "EAModule", "Incident"), "SaveCategorization")
        Dim first = Q("SELECT CategorizationID FROM Categorizations WHERE Product = @p0 AND Version = 'v1' AND Platform = 'Lin' AND DB = 'PG' AND EAModule = 'Incident'", product)
        Assert.NotEqual("", first)
        ' Only the version is changed before SaveCopyToNew; the copy must become a new row while
        ' the first keeps v1, as the next checks show.
        s.PostBack(P, Fields("Version", "v2"), "SaveCopyToNew")
        Dim copy = Q("SELECT CategorizationID FROM Categorizations WHERE Product = @p0 AND Version = 'v2' AND DB = 'PG'", product)
        Assert.NotEqual("", copy)
        Assert.Equal("v1", Q("SELECT Version FROM Categorizations WHERE CategorizationID = @p0", CInt(first)))
        ' The cascade: the module fills the products, a product its versions, and so on down.
        s.GetPage(P)
        Assert.Contains(product, Options(s.PostBack(P, Fields("EAModule", "Incident"), Nothing, "EAModule"), "ProductDropDown"))
        ' The list must be exactly a blank first option followed by v1 and v2, in that order and
        ' without repeats.
        Assert.Equal({"", "v1", "v2"}, Options(s.PostBack(P, Fields("ProductDropDown", product), Nothing, "ProductDropDown"), "VersionDropDown").ToArray())
        Assert.Contains("Lin", Options(s.PostBack(P, Fields("VersionDropDown", "v1"), Nothing, "VersionDropDown"), "PlatformDropDown"))
        Assert.Contains("PG", Options(s.PostBack(P, Fields("PlatformDropDown", "Lin"), Nothing, "PlatformDropDown"), "DatabaseDropDown"))
        ' The copy is deleted after the confirmation; the first stays.
        s.GetPage(P)
        ' Blank platform, database and company leave the search to product and version, so the
        ' result holds the copy, which is picked by its ID.
        Pick(s, P, s.PostBack(P, Fields("Product", product, "Version", "v2", "Platform", "", "Database", "", "Company", ""), "Search"), copy)
        s.PostBack(P, Nothing, "DeleteCategorization")
        s.PostBack(P, Nothing, "Yes")
        Assert.True(N("SELECT count(*) FROM Categorizations WHERE CategorizationID = @p0", CInt(copy)) = 0, "copy deleted")
        Assert.True(N("SELECT count(*) FROM Categorizations WHERE CategorizationID = @p0", CInt(first)) = 1, "first kept")
        ' Removes the first row, which the delete above kept.
        WebSession.DbScalar("DELETE FROM Categorizations WHERE Product = @p0", product)
    End Sub

    <Fact> Public Sub StatusIsSavedChangedAndDeleted()
        Const P = "Status.aspx"
        Dim name = Unique("T3Stat")
        Dim s = Admin(P)
        Assert.Contains("Please enter the Status.", s.PostBack(P, Fields("StatusField", ""), "Save"))
        ' Module Administration has no statuses of its own, so the new one is listed on the grid's first page.
        s.PostBack(P, Fields("StatusField", name, "StatusValue", "9", "EAModule", "Administration"), "Save")
        Dim id = Q("SELECT StatusID FROM Status WHERE Status = @p0 AND StatusValue = '9' AND EAModule = 'Administration'", name)
        Assert.NotEqual("", id)
        ' The grid's link text is the status ID.
        Pick(s, P, s.GetPage(P), id)
        s.PostBack(P, Fields("StatusValue", "10"), "Save")
        Assert.Equal("10", Q("SELECT StatusValue FROM Status WHERE StatusID = @p0", CInt(id)))
        s.PostBack(P, Nothing, "Delete")
        s.PostBack(P, Nothing, "Yes")
        Assert.True(N("SELECT count(*) FROM Status WHERE StatusID = @p0", CInt(id)) = 0, "status deleted")
    End Sub

    <Fact> Public Sub StatusTransitionIsSavedEnforcedAndDeleted()
        Const P = "StatusTransitions.aspx"
        ' Removes any Rejected to Cancelled transition left by an earlier run, so the row found
        ' after the save is this test's.
        WebSession.DbScalar("DELETE FROM StatusTransition WHERE EAModule = 'Change' AND FromStatus = 'Rejected' AND ToStatus = 'Cancelled'")
        Dim s = Admin(P)
        Dim html = s.PostBack(P, Fields("EAModule", "Change"), Nothing, "EAModule")
        ' Choosing Change fills FromStatus with Change's statuses, Initial Create among them.
        Assert.Contains("Initial Create", Options(html, "FromStatus"))
        Assert.Contains("Please enter the From Status.", s.PostBack(P, Fields("FromStatus", " "), "SaveAssociationType"))
        s.PostBack(P, Fields("FromStatus", "Rejected", "ToStatus", "Cancelled"), "SaveAssociationType")
        Dim id = Q("SELECT StatusTransitionID FROM StatusTransition WHERE EAModule = 'Change' AND FromStatus = 'Rejected' AND ToStatus = 'Cancelled'")
        Assert.NotEqual("", id)
        ' Enforcement of the module's transitions on, then off again.
        s.PostBack(P, Fields("EAModule", "Change"), Nothing, "EAModule")
        Try
            ' The button toggles: after enabling, its caption offers to disable, and EAModule must
            ' read Enabled. A second press turns enforcement off again.
            Assert.Contains("Disable Change Status Transitions", s.PostBack(P, Nothing, "EnableTransitions"))
            Assert.Equal("Enabled", Q("SELECT StatusTransition FROM EAModule WHERE EAModule = 'Change'"))
            Assert.Contains("Enable Change Status Transitions", s.PostBack(P, Nothing, "EnableTransitions"))
        Finally
            ' Runs even when an assertion fails, so other tests always find Change's transitions
            ' unenforced.
            WebSession.DbScalar("UPDATE EAModule SET StatusTransition = 'Disabled' WHERE EAModule = 'Change'")
        End Try
        ' The grid's link text is the transition ID.
        Pick(s, P, s.GetPage(P), id)
        s.PostBack(P, Nothing, "DeleteAssociationType")
        s.PostBack(P, Nothing, "Yes")
        Assert.True(N("SELECT count(*) FROM StatusTransition WHERE StatusTransitionID = @p0", CInt(id)) = 0, "transition deleted")
    End Sub

    <Fact> Public Sub AssociationTypeIsSavedChangedAndDeleted()
        Const P = "AssociationTypes.aspx"
        Dim name = Unique("AAT3")
        Dim s = Admin(P)
        Assert.Contains("Please enter the Primary Association Type.", s.PostBack(P, Fields("PrimaryAssociation", ""), "SaveAssociationType"))
        s.PostBack(P, Fields("PrimaryAssociation", name, "SecondaryAssociationType", "Child", "EAModule", "Incident", "Status", "Valid"), "SaveAssociationType")
        Dim id = Q("SELECT AssociationTypeID FROM AssociationType WHERE PrimaryAssociationType = @p0 AND SecondaryAssociationType = 'Child' AND EAModule = 'Incident' AND Status = 'Valid'", name)
        Assert.NotEqual("", id)
        Pick(s, P, s.GetPage(P), id)
        ' Only the secondary type is posted with the save; the row must then hold Kid.
        s.PostBack(P, Fields("SecondaryAssociationType", "Kid"), "SaveAssociationType")
        Assert.Equal("Kid", Q("SELECT SecondaryAssociationType FROM AssociationType WHERE AssociationTypeID = @p0", CInt(id)))
        s.PostBack(P, Nothing, "DeleteAssociationType")
        s.PostBack(P, Nothing, "Yes")
        Assert.True(N("SELECT count(*) FROM AssociationType WHERE AssociationTypeID = @p0", CInt(id)) = 0, "association type deleted")
    End Sub

    <Fact> Public Sub AssociationTypeClearedAfterLoadingAsksForTheModule()
        Const P = "AssociationTypes.aspx"
        Dim name = Unique("AAT4")
        Dim s = Admin(P)
        s.PostBack(P, Fields("PrimaryAssociation", name, "SecondaryAssociationType", "Child", "EAModule", "Incident", "Status", "Valid"), "SaveAssociationType")
        Pick(s, P, s.GetPage(P), Q("SELECT AssociationTypeID FROM AssociationType WHERE PrimaryAssociationType = @p0", name))
        ' Clear empties the form after the record was loaded. A save with a new name then finds no
        ' module chosen and must be refused, and the count below checks that nothing reached the
        ' table.
        s.PostBack(P, Nothing, "Clear")
        Assert.Contains("Please select the EAModule", s.PostBack(P, Fields("PrimaryAssociation", name & "b", "SecondaryAssociationType", "Kid"), "SaveAssociationType"))
        Assert.True(N("SELECT count(*) FROM AssociationType WHERE PrimaryAssociationType = @p0", name & "b") = 0, "nothing saved without a module")
    End Sub

    <Fact> Public Sub ModuleIsSavedChangedAndDeleted()
        Const P = "EAModules.aspx"
        Dim name = "AAT3Mod" & DateTime.Now.Ticks.ToString().Substring(10)
        Dim s = Admin(P)
        Assert.Contains("Please enter the Module Name.", s.PostBack(P, Fields("ModuleName", ""), "SaveAssociationType"))
        s.PostBack(P, Fields("ModuleName", name, "Description", "T3 module", "EAModuleIDColumn", "AAT3ModID", "Status", "Disabled", "RecordLocking", "Disabled", "RecordLockErrorMessage", "locked"), "SaveAssociationType")
        ' A new module is saved unlicensed.
        Dim id = Q("SELECT EAModuleID FROM EAModule WHERE EAModule = @p0 AND Status = 'Non-Licensed' AND EAModuleIDColumn = 'AAT3ModID'", name)
        Assert.NotEqual("", id)
        Pick(s, P, s.GetPage(P), id)
        s.PostBack(P, Fields("Description", "changed"), "SaveAssociationType")
        Assert.Equal("changed", Q("SELECT EAModuleDescription FROM EAModule WHERE EAModuleID = @p0", CInt(id)))
        s.PostBack(P, Nothing, "DeleteAssociationType")
        s.PostBack(P, Nothing, "Yes")
        Assert.True(N("SELECT count(*) FROM EAModule WHERE EAModuleID = @p0", CInt(id)) = 0, "module deleted")
    End Sub

    <Fact> Public Sub NotificationRuleWithKeywordIsSavedChangedAndDeleted()
        Const P = "Notifications.aspx"
        Dim subject = Unique("T3 Notice")
        Dim s = Admin(P)
        Assert.Contains("Please enter the Notification Criteria.", s.PostBack(P, Fields("NotificationCriteria", ""), "SaveNotification"))
        ' The keyword is added to Notify Whom.
        Assert.Contains("value=""$AssignedTo$""", s.PostBack(P, Fields("Keywords", "$AssignedTo$", "NotifyWhom", ""), "AddKeyword"))
        ' FreeTextBox1 is posted as a plain field. NotifyWhom is not given here, so the keyword
        ' added by the previous post must survive into the saved row, as the query below checks.
        s.PostBack(P, Fields("NotificationCriteria", "Summary like 'T3N%'", "EmailSubject", subject, "FreeTextBox1", "Body $Summary$", "Modules", "Incident"), "SaveNotification")
        Dim id = Q("SELECT NotificationID FROM Notifications WHERE EMailSubject = @p0 AND NotifyWho = '$AssignedTo$' AND EAModule = 'Incident' AND Enabled = 'TRUE'", subject)
        Assert.NotEqual("", id)
        ' The page wraps the body text in html and body tags before storing it.
        Assert.Equal("<html><body>Body $Summary$</body></html>", Q("SELECT EMailBody FROM Notifications WHERE NotificationID = @p0", CInt(id)))
        Pick(s, P, s.GetPage(P), id)
        ' Loaded from the grid, the rule is saved with a second recipient appended after the
        ' keyword.
        s.PostBack(P, Fields("NotifyWhom", "$AssignedTo$;t3@localhost"), "SaveNotification")
        Assert.Equal("$AssignedTo$;t3@localhost", Q("SELECT NotifyWho FROM Notifications WHERE NotificationID = @p0", CInt(id)))
        ' Saving a record that matches the rule sends its mail to the loopback SMTP server.
        Dim summary = Unique("T3N")
        ' The summary starts with T3N, so the new incident matches the rule's criteria "Summary
        ' like 'T3N%'".
        NewIncident(Admin("Incident.aspx"), summary)
        ' The mail folder comes from BIZ_MAIL when set; delivered messages are looked for in its
        ' "new" subfolder.
        Dim mailbox = IO.Path.Combine(If(Environment.GetEnvironmentVariable("BIZ_MAIL"), "/work/main/var/mail"), "new")
        Dim sent = False
        ' Polls up to 20 times, 250 ms apart, so delivery gets about five seconds. A file counts
        ' only if it holds both the subject and the added address.
        For attempt = 1 To 20
            sent = IO.Directory.Exists(mailbox) AndAlso IO.Directory.GetFiles(mailbox).Any(Function(f) IO.File.ReadAllText(f).Contains(subject) AndAlso IO.File.ReadAllText(f).Contains("t3@localhost"))
            If sent Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Assert.True(sent, "no mail " & subject)
        ' s still has the rule loaded from the pick above, so the delete and its confirmation act
        ' on it.
        s.PostBack(P, Nothing, "DeleteNotification")
        s.PostBack(P, Nothing, "Yes")
        Assert.True(N("SELECT count(*) FROM Notifications WHERE NotificationID = @p0", CInt(id)) = 0, "notification deleted")
    End Sub

    ' A rule on the approvals of changes takes a criteria on the Approval columns.
    <Fact> Public Sub NotificationRuleForChangeApprovalsIsSaved()
        Const P = "Notifications.aspx"
        Dim subject = Unique("T3 Approval")
        Dim s = Admin(P)
        Try
            ' The criteria names the Approval table's column, and the module value "Approval,
            ' Change" is stored as one string.
            Dim html = s.PostBack(P, Fields("NotificationCriteria", "Approval.Status = 'Pending'", "NotifyWhom", "$Approver$", "EmailSubject", subject, "FreeTextBox1", "Please approve", "Modules", "Approval, Change"), "SaveNotification")
            Assert.DoesNotContain("The Notification Criteria is invalid", html)
            Assert.True(N("SELECT count(*) FROM Notifications WHERE EMailSubject = @p0 AND EAModule = 'Approval, Change'", subject) = 1, "notification saved")
        Finally
            WebSession.DbScalar("DELETE FROM Notifications WHERE EMailSubject = @p0", subject)
        End Try
    End Sub

    ' A comment cleared on an existing rule is cleared in the database too.
    <Fact> Public Sub NotificationCommentClearedIsSavedEmpty()
        Const P = "Notifications.aspx"
        Dim subject = Unique("T3 Comment")
        Dim s = Admin(P)
        Try
            s.PostBack(P, Fields("NotificationCriteria", "Summary like 'T3C%'", "NotifyWhom", "t3@localhost", "EmailSubject", subject, "FreeTextBox1", "Body", "Modules", "Incident", "Comment", "first note"), "SaveNotification")
            Dim id = Q("SELECT NotificationID FROM Notifications WHERE EMailSubject = @p0 AND Comments = 'first note'", subject)
            Assert.NotEqual("", id)
            Pick(s, P, s.GetPage(P), id)
            ' Posting an empty Comment must overwrite the stored note. Q reads "" for both an
            ' empty string and NULL, so either counts as cleared.
            s.PostBack(P, Fields("Comment", ""), "SaveNotification")
            Assert.Equal("", Q("SELECT Comments FROM Notifications WHERE NotificationID = @p0", CInt(id)))
        Finally
            WebSession.DbScalar("DELETE FROM Notifications WHERE EMailSubject = @p0", subject)
        End Try
    End Sub

    <Fact> Public Sub EscalationRuleContinuousAndOneTimeIsSavedAndDeleted()
        Const P = "Escalations.aspx"
        Dim subject = Unique("T3 Escalation")
        Dim s = Admin(P)
        Assert.Contains("Please enter the Escalation Start Criteria.", s.PostBack(P, Fields("EscalationStartCriteria", ""), "SaveEscalation"))
        ' Ticking Continuous posts back at once, as its automatic postback does, before the rule
        ' is filled in and saved.
        s.PostBack(P, Fields("Continuous", "on"), Nothing, "Continuous")
        s.PostBack(P, Fields("EscalationStartCriteria", "Status = 'Open'", "EscalationStopCriteria", "Status = 'Closed'", "EscalateAfter", "2", "EscalateAfterType", "Hours",
                             "Modules", "Incident", "SendEMailAction", "on", "NotifyWhom", "$AssignedTo$", "EmailSubject", subject, "FreeTextBox2", "late"), "SaveEscalation")
        ' The stop criteria is kept in StopEscalationCriteria, the column the page reads back.
        Dim id = Q("SELECT EscalationID FROM Escalations WHERE EMailSubject = @p0 AND StopEscalationCriteria = 'Status = ''Closed''' AND Continuous = 'TRUE' AND OneTime = 'FALSE' AND NotifyAfter = 2", subject)
        Assert.NotEqual("", id)
        ' Made one-time: the two choices exclude each other.
        Dim html = Pick(s, P, s.GetPage(P), id)
        ' The loaded stop criteria is shown with its quotes HTML-encoded as &#39;.
        Assert.Contains("Status = &#39;Closed&#39;", html)
        html = s.PostBack(P, Fields("OneTime", "on"), Nothing, "OneTime")
        ' After OneTime is ticked, the Continuous box must no longer be checked.
        Assert.DoesNotMatch("name=""Continuous""[^>]*checked", html)
        s.PostBack(P, Nothing, "SaveEscalation")
        ' Saved with nothing posted, the row must take the choices the page now shows: Continuous
        ' FALSE, OneTime TRUE.
        Assert.Equal("FALSE TRUE", Q("SELECT Continuous || ' ' || OneTime FROM Escalations WHERE EscalationID = @p0", CInt(id)))
        s.PostBack(P, Nothing, "DeleteEscalation")
        s.PostBack(P, Nothing, "Yes")
        Assert.True(N("SELECT count(*) FROM Escalations WHERE EscalationID = @p0", CInt(id)) = 0, "escalation deleted")
    End Sub

    ' Logs an incident for a new contact through the Incident page and leaves it open in s.
    Private Shared Function NewIncident(s As WebSession, summary As String) As String
        ' The summary also serves as the contact's ID, so each call makes its own contact and no
        ' run clashes with another.
        WebSession.DbScalar("INSERT INTO Contact (ContactID, FirstName, LastName, Phone, EMail) VALUES (@p0, 'Tess', 'Three', '555-0133', 't3@example.com')", summary)
        s.GetPage("Incident.aspx")
        ' Posting ContactID as event target loads the contact into the incident before the save.
        s.PostBack("Incident.aspx", Fields("ContactID", summary), eventTarget:="ContactID")
        s.PostBack("Incident.aspx", Fields("Status", "New", "Priority", "3", "Summary", summary), "SaveIncident")
        ' Returns the new incident's ID as text, or "" if no incident with that summary was saved.
        Return Q("SELECT IncidentID FROM Incident WHERE Summary = @p0", summary)
    End Function

    <Fact> Public Sub AuditedFieldIsAddedAndDeleted()
        Const P = "Auditing.aspx"
        ' Clears any audit of summary left by an earlier run, so the add below is not refused as a
        ' duplicate.
        WebSession.DbScalar("DELETE FROM AuditFields WHERE EAModule = 'Incident' AND AuditField = 'summary'")
        Dim s = Admin(P)
        Assert.Contains("Please select a Field to add to the Audit list.", s.PostBack(P, Fields("EAModule", " "), "SelectFieldToAuditButton"))
        ' The module's columns come from sp_columns (answered from PostgreSQL's catalogue).
        Assert.Contains("summary", Options(s.PostBack(P, Fields("EAModule", "Incident"), Nothing, "EAModule"), "SelectFieldtoAudit"))
        s.PostBack(P, Fields("SelectFieldtoAudit", "summary"), "SelectFieldToAuditButton")
        Dim id = Q("SELECT FieldAuditID FROM AuditFields WHERE EAModule = 'Incident' AND AuditField = 'summary'")
        Assert.NotEqual("", id)
        ' Adding the same field again is refused and leaves the single row.
        Assert.Contains("already being Audited", s.PostBack(P, Fields("SelectFieldtoAudit", "summary"), "SelectFieldToAuditButton"))
        ' A change to an audited field of a record shows on its Audit page.
        Dim summary = Unique("T3A")
        Dim incident = NewIncident(s, summary)
        ' Changing the summary of a record whose field is audited must write an audit entry.
        s.PostBack("Incident.aspx", Fields("Summary", summary & " changed", "Status", "New", "Priority", "3"), "SaveIncident")
        Dim audit = s.PostBack("Audit.aspx", Nothing, "ShowFieldAudit")
        ' Whitespace is collapsed to single spaces so that ".", which does not cross line breaks,
        ' can span the table's cells. The pattern requires field, agent, old value and new value
        ' in that order.
        Assert.Matches(">summary<.*>admin<.*>" & summary & "<.*>" & summary & " changed<", Regex.Replace(audit, "\s+", " "))
        Pick(s, P, s.GetPage(P), id)
        s.PostBack(P, Nothing, "DeleteAuditField")
        ' This delete takes effect without a Yes confirmation.
        Assert.True(N("SELECT count(*) FROM AuditFields WHERE FieldAuditID = @p0", CInt(id)) = 0, "audited field deleted")
    End Sub

    <Theory>
    <InlineData("Groups", "/Groups.aspx")>
    <InlineData("GroupAssignments", "/GroupAssignments.aspx")>
    <InlineData("AgentAssignments", "/AgentAssignments.aspx")>
    <InlineData("Notifications", "/Notifications.aspx")>
    <InlineData("Escalations", "/Escalations.aspx")>
    <InlineData("Auditing", "/Auditing.aspx")>
    <InlineData("Categorizations", "/Categorization.aspx")>
    <InlineData("AssociationTypes", "/AssociationTypes.aspx")>
    <InlineData("StatusTransitions", "/StatusTransitions.aspx")>
    <InlineData("AgentLogins", "/AgentLogins.aspx")>
    <InlineData("BizModules", "/EAModules.aspx")>
    Public Sub AdministratorConsoleReachesThePage(link As String, page As String)
        Dim s = Admin("AdministratorConsole.aspx")
        ' The link name is posted as event target, as a click on the console's link would. The
        ' session's URL after the postback is compared case-insensitively with the expected page.
        Dim html = s.PostBack("AdministratorConsole.aspx", Nothing, Nothing, link)
        Assert.Equal(page, s.Url.AbsolutePath, StringComparer.OrdinalIgnoreCase)
        Assert.Equal(Net.HttpStatusCode.OK, s.Status)
        Assert.Contains("<form", html)
    End Sub

    <Fact> Public Sub StatusIsReachedFromAssociationTypes()
        Dim s = Admin("AssociationTypes.aspx")
        ' The button sends the browser on to Status.aspx, whose module list includes
        ' Administration.
        Assert.Contains("Administration", Options(s.PostBack("AssociationTypes.aspx", Nothing, "StatusButton"), "EAModule"))
        Assert.Equal("/Status.aspx", s.Url.AbsolutePath)
    End Sub

    <Fact> Public Sub StatusTransitionListsFollowTheModuleChosenLast()
        Const P = "StatusTransitions.aspx"
        Dim s = Admin(P)
        ' Incident's statuses include Resolved. After switching to Change, both lists must be
        ' rebuilt for Change, so Resolved must be gone from FromStatus.
        Assert.Contains("Resolved", Options(s.PostBack(P, Fields("EAModule", "Incident"), Nothing, "EAModule"), "ToStatus"))
        Dim html = s.PostBack(P, Fields("EAModule", "Change"), Nothing, "EAModule")
        Assert.Contains("Cancelled", Options(html, "ToStatus"))
        Assert.DoesNotContain("Resolved", Options(html, "FromStatus"))
    End Sub

    <Fact> Public Sub CategorizationTakesAChosenVersionThatHasNoPlatforms()
        Const P = "Categorization.aspx"
        Dim product = Unique("T6Cat")
        ' One insert adds both versions, v1 with a platform and database and v2 with none, reusing
        ' @p0 for the product.
        WebSession.DbScalar("INSERT INTO Categorizations (Product, Version, Platform, DB, Company, EAModule) VALUES (@p0, 'v1', 'Lin', 'PG', '', 'Incident'), (@p0, 'v2', '', '', '', 'Incident')", product)
        Try
            Dim s = Admin(P)
            s.PostBack(P, Fields("EAModule", "Incident"), Nothing, "EAModule")
            s.PostBack(P, Fields("ProductDropDown", product), Nothing, "ProductDropDown")
            s.PostBack(P, Fields("VersionDropDown", "v1"), Nothing, "VersionDropDown")
            ' v1 is chosen and then v2, which has no platforms. The save with a typed platform
            ' must use v2, not the earlier v1.
            s.PostBack(P, Fields("VersionDropDown", "v2"), Nothing, "VersionDropDown")
            s.PostBack(P, Fields("Platform", "Win"), "SaveCategorization")
            Assert.True(N("SELECT count(*) FROM Categorizations WHERE Product = @p0 AND Version = 'v2' AND Platform = 'Win'", product) = 1, "saved with v2")
        Finally
            WebSession.DbScalar("DELETE FROM Categorizations WHERE Product = @p0", product)
        End Try
    End Sub

    ' An agent who is no administrator is told off by the escalations page and cannot delete an escalation there.
    <Fact> Public Sub EscalationIsNotDeletedByAnAgentWhoIsNoAdministrator()
        Const P = "Escalations.aspx"
        WebSession.DbScalar("INSERT INTO Agents (AgentID, Name, AgentPassword, AgentStatus, Status, EMailAddress) VALUES ('t5agent', 'T5 Agent', 'pw', 'Available', 'Logged Out', 't5agent@localhost') ON CONFLICT DO NOTHING")
        ' RETURNING makes the insert give the new row's ID, which DbScalar returns.
        Dim id = CInt(WebSession.DbScalar("INSERT INTO Escalations (StartEscalationCriteria, EAModule, Enabled) VALUES ('Status = ''Open''', 'Incident', 'FALSE') RETURNING EscalationID"))
        Dim agent As New WebSession()
        agent.Login("t5agent", "pw")
        Assert.Contains("You must be an EasyAccess Administrator", agent.GetPage(P))
        ' The escalation's ID is posted straight in the dbid field with the delete and its
        ' confirmation, without loading it through the page.
        agent.PostBack(P, Fields("dbid", CStr(id)), "DeleteEscalation")
        agent.PostBack(P, Fields("dbid", CStr(id)), "Yes")
        Assert.True(N("SELECT count(*) FROM Escalations WHERE EscalationID = @p0", id) = 1, "escalation kept")
        ' The escalation row is removed only after the count passes; the agent row stays, since
        ' its insert is idempotent.
        WebSession.DbScalar("DELETE FROM Escalations WHERE EscalationID = @p0", id)
    End Sub

End Class
