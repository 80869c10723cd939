Imports Xunit

''' <summary>Sign-in, the consoles and the Agents page, as a user runs them from the login page.</summary>
Public Class FoundationTests
    ''' <summary>
    ''' Each call opens a fresh WebSession signed in as the built-in administrator, so the tests
    ''' that use it share no cookies or page state.
    ''' </summary>
    Private Shared Function Admin() As WebSession
        Dim s As New WebSession()
        s.Login("admin", "admin")
        Return s
    End Function

    ''' <summary>
    ''' Turns alternating name and value arguments into form fields. For example, Fields("LoginID",
    ''' "x", "Phone", "1") runs i = 0 and 2 and gives {LoginID: x, Phone: 1}. Callers pass an even
    ''' count. A repeated name keeps its last value, and no arguments give an empty dictionary.
    ''' </summary>
    Private Shared Function Fields(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 1 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    ''' <summary>
    ''' Loads Agents.aspx first so the postback carries that page's current form. The name, e-mail
    ''' and password are all built from the login ID, so agent "a1" can later sign in with "pw-a1".
    ''' </summary>
    Private Shared Sub SaveAgent(s As WebSession, loginID As String, phone As String)
        s.GetPage("Agents.aspx")
        s.PostBack("Agents.aspx", Fields("LoginID", loginID, "AgentName", "Test " & loginID, "AgentEmail", loginID & "@example.com",
                                         "Phone", phone, "Password", "pw-" & loginID), "SaveAgent")
    End Sub

    <Fact> Public Sub AdministratorSignsInAndAWrongPasswordIsRefused()
        Dim s As New WebSession()
        ' Login returns the HTML of the page it lands on, while s.Url holds where the session
        ' ended up. A refused login stays on Login.aspx.
        Dim html = s.Login("admin", "wrong")
        Assert.EndsWith("/Login.aspx", s.Url.AbsolutePath)
        Assert.Contains("The Login ID or Password is not correct.", html)
        html = s.Login("admin", "admin")
        Assert.EndsWith("/Console.aspx", s.Url.AbsolutePath)
        Assert.Contains("Main Console", html)
    End Sub

    <Fact> Public Sub ConsolesShowWithTheirLinks()
        Dim s = Admin()
        Assert.Matches("name=""HelpDesk""", s.GetPage("Console.aspx"))
        ' The Logout control may render as a named button or as a __doPostBack link, and either
        ' form passes.
        Assert.Matches("name=""Logout""|__doPostBack\('Logout'", s.GetPage("AgentConsole.aspx"))
        Dim html = s.GetPage("AdministratorConsole.aspx")
        Assert.EndsWith("/AdministratorConsole.aspx", s.Url.AbsolutePath)
        Assert.Contains("Agents", html)
    End Sub

    <Fact> Public Sub AnAgentIsCreatedFoundChangedAndDeleted()
        Dim s = Admin()
        ' Removing the row first lets the test run again after an earlier run stopped before its
        ' own delete step.
        WebSession.DbScalar("delete from Agents where AgentID = 'lifecycle1'")
        SaveAgent(s, "lifecycle1", "555-0101")
        Assert.Equal("555-0101", CStr(WebSession.DbScalar("select PhoneNumber from Agents where AgentID = 'lifecycle1'")))

        Dim html = s.PostBack("Agents.aspx", Fields("LoginID", "lifecycle1"), "Search")
        Assert.Contains("lifecycle1", html)

        ' With no fields and no button, only the event target that LinkTarget takes from the
        ' search result for lifecycle1 is posted, which opens that agent in the form.
        html = s.PostBack("Agents.aspx", Nothing, Nothing, WebSession.LinkTarget(html, "lifecycle1"))
        ' The rendered input may list its name and value attributes in either order, so both
        ' orders are accepted.
        Assert.Matches("name=""LoginID""[^>]*value=""lifecycle1""|value=""lifecycle1""[^>]*name=""LoginID""", html)
        ' Only the phone is supplied. Reading it back by AgentID shows that the opened agent was
        ' updated in place.
        s.PostBack("Agents.aspx", Fields("Phone", "555-0202"), "SaveAgent")
        Assert.Equal("555-0202", CStr(WebSession.DbScalar("select PhoneNumber from Agents where AgentID = 'lifecycle1'")))

        ' Delete first asks for confirmation, and only the Yes postback removes the row. count(*)
        ' comes back as a 64-bit value, hence 0L.
        s.PostBack("Agents.aspx", Nothing, "DeleteAgent")
        s.PostBack("Agents.aspx", Nothing, "Yes")
        Assert.Equal(0L, CLng(WebSession.DbScalar("select count(*) from Agents where AgentID = 'lifecycle1'")))
    End Sub

    ' An agent with no business unit (as the built-in admin) keeps none when opened and saved, though units without a company exist.
    <Fact> Public Sub AnAgentWithNoBusinessUnitIsSavedWithNone()
        Dim s = Admin()
        WebSession.DbScalar("delete from Agents where AgentID = 'nounit1'")
        ' This unit has no company, which gives the page a unit it could pick on save. The Finally
        ' block removes it even when an assertion fails.
        WebSession.DbScalar("insert into BusinessUnit (BusinessUnitName) values ('T1 Unit Without Company')")
        Try
            SaveAgent(s, "nounit1", "555-0301")
            ' The unit is cleared directly in the database, because the save through the page may
            ' have filled one in.
            WebSession.DbScalar("update Agents set BusinessUnit = null where AgentID = 'nounit1'")
            Dim html = s.PostBack("Agents.aspx", Fields("LoginID", "nounit1"), "Search")
            s.PostBack("Agents.aspx", Nothing, Nothing, WebSession.LinkTarget(html, "nounit1"))
            s.PostBack("Agents.aspx", Fields("Phone", "555-0302"), "SaveAgent")
            ' In PostgreSQL, concatenating a null yields null, so coalesce maps a null unit to an
            ' empty string. A result of "555-0302|" therefore means the new phone was saved and
            ' the unit stayed null.
            Assert.Equal("555-0302|", CStr(WebSession.DbScalar("select PhoneNumber || '|' || coalesce(BusinessUnit, '') from Agents where AgentID = 'nounit1'")))
        Finally
            WebSession.DbScalar("delete from BusinessUnit where BusinessUnitName = 'T1 Unit Without Company'")
            WebSession.DbScalar("delete from Agents where AgentID = 'nounit1'")
        End Try
    End Sub

    <Fact> Public Sub SavingWithAnEmptyLoginIDGetsThePagesMessage()
        Dim s = Admin()
        ' Both refused saves must leave this count unchanged, which the last assertion checks.
        Dim before = WebSession.DbScalar("select count(*) from Agents")
        s.GetPage("Agents.aspx")
        ' A single space counts as an empty login ID and draws the page's message.
        Dim html = s.PostBack("Agents.aspx", Fields("LoginID", " ", "AgentEmail", "x@example.com", "Phone", "1"), "SaveAgent")
        Assert.Contains("Please enter the Login ID.", html)
        ' Reloading gives the second attempt a fresh form instead of the refused one.
        s.GetPage("Agents.aspx")
        html = s.PostBack("Agents.aspx", Fields("LoginID", "admin", "AgentEmail", "x@example.com", "Phone", "1"), "SaveAgent")
        Assert.Contains("There is already an Agent LoginID of admin.", html)
        Assert.Equal(CLng(before), CLng(WebSession.DbScalar("select count(*) from Agents")))
    End Sub

    <Fact> Public Sub AfterTheNinetyDayTrialNothingIsSaved()
        Dim s = Admin()
        ' The install time is kept so the Finally block can put it back as a parameter, whatever
        ' its type.
        Dim installed = WebSession.DbScalar("select InstallTime from EAConfiguration where ConfigurationID = 1")
        ' In LIKE, an underscore matches exactly one character, so this clears trial1, trial2 and
        ' any other "trial" plus one character.
        WebSession.DbScalar("delete from Agents where AgentID like 'trial_'")
        Try
            ' 91 days puts the install past the 90-day trial, so the save must add nothing. The
            ' later 89 days puts it inside the trial, so that save must add a row.
            WebSession.DbScalar("update EAConfiguration set InstallTime = now() - interval '91 days' where ConfigurationID = 1")
            SaveAgent(s, "trial1", "555-0404")
            Assert.Equal(0L, CLng(WebSession.DbScalar("select count(*) from Agents where AgentID = 'trial1'")))
            WebSession.DbScalar("update EAConfiguration set InstallTime = now() - interval '89 days' where ConfigurationID = 1")
            SaveAgent(s, "trial2", "555-0404")
            Assert.Equal(1L, CLng(WebSession.DbScalar("select count(*) from Agents where AgentID = 'trial2'")))
        Finally
            WebSession.DbScalar("update EAConfiguration set InstallTime = @p0 where ConfigurationID = 1", installed)
            WebSession.DbScalar("delete from Agents where AgentID like 'trial_'")
        End Try
    End Sub

    <Fact> Public Sub TheNewAgentSignsInAndLogsOut()
        WebSession.DbScalar("delete from Agents where AgentID = 'newagent1'")
        SaveAgent(Admin(), "newagent1", "555-0303")
        Dim s As New WebSession()
        ' A non-administrator lands on AgentConsole.aspx rather than the administrator's
        ' Console.aspx.
        Dim html = s.Login("newagent1", "pw-newagent1")
        Assert.EndsWith("/AgentConsole.aspx", s.Url.AbsolutePath)
        ' Not an administrator: the administrator console only says so.
        Assert.Contains("You do not have permission to view the Administration Management module.", s.GetPage("AdministratorConsole.aspx"))
        ' Both a button and an event target named Logout are sent, so either rendering of the
        ' Logout control is triggered.
        s.PostBack("AgentConsole.aspx", Nothing, "Logout", "Logout")
        Assert.EndsWith("/Login.aspx", s.Url.AbsolutePath)
        ' The session is over: a console asks for the login again.
        s.GetPage("AgentConsole.aspx")
        Assert.EndsWith("/Login.aspx", s.Url.AbsolutePath)
        WebSession.DbScalar("delete from Agents where AgentID = 'newagent1'")
    End Sub

    <Fact> Public Sub AnAgentSwitchesToFrenchAndBack()
        WebSession.DbScalar("delete from Agents where AgentID = 'french1'")
        SaveAgent(Admin(), "french1", "555-0505")
        Dim s As New WebSession()
        s.Login("french1", "pw-french1")
        ' Language$1 targets the second entry of the Language list (Français) and Language$0 the
        ' first (English). The response to the postback is already translated.
        Dim html = s.PostBack("AgentConsole.aspx", Fields("Language", "Français"), Nothing, "Language$1")
        Assert.Contains("Démarrer un nouvel incident", html)
        ' The new agent may not read incidents: the search page says so in French.
        Assert.Contains("Vous n'avez pas l'autorisation de lire les informations sur les incidents.", s.GetPage("Search.aspx"))
        html = s.PostBack("AgentConsole.aspx", Fields("Language", "English"), Nothing, "Language$0")
        Assert.Contains("Start New Incident", html)
        ' Checking that the French caption is gone shows the page switched back fully, rather than
        ' showing both languages.
        Assert.DoesNotContain("Démarrer un nouvel incident", html)
        WebSession.DbScalar("delete from Agents where AgentID = 'french1'")
    End Sub
End Class
