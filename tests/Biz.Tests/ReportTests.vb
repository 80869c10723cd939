Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Reports: one test a job, then the rules they rest on.</summary>
Public Class ReportTests

    ''' <summary>
    ''' Builds a dictionary from alternating key and value arguments, so F("A", "1", "B", "2") gives
    ''' A=1 and B=2. The loop steps by two and stops at Length - 2, which drops an odd trailing key
    ''' that has no value. A repeated key keeps its last value because the indexer overwrites.
    ''' </summary>
    Private Shared Function F(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 2 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    ''' <summary>The text of the page's message box: MsgBox "..." (ErrorMessage) or alert("...") (Response.Write).</summary>
    Private Shared Function Message(html As String) As String
        ' MsgBox may be followed by an optional parenthesis and spaces, and the capture runs up to
        ' the next double quote, so MsgBox("Please enter the Report Name.") yields the sentence. A
        ' message that contains a quote is cut at that quote.
        Dim m = Regex.Match(html, "MsgBox\s*\(?\s*""\s*([^""]*)")
        ' Tried only when no MsgBox is found. The alert form must have the quote directly after
        ' the parenthesis.
        If Not m.Success Then m = Regex.Match(html, "alert\(""([^""]*)")
        ' When neither pattern matches, group 1 of the failed match is empty, so the result is "".
        ' Tests use this to assert that no message box was raised.
        Return m.Groups(1).Value.Trim()
    End Function

    Private Shared Function Options(html As String, name As String) As List(Of String)
        ' Takes the first select whose name attribute equals name exactly. The name is escaped so
        ' that a "$" in it is literal. Singleline lets .*? cross line breaks, and the lazy match
        ' stops at the first closing tag. With no such select, the captured text is empty and the
        ' result is an empty list.
        Dim m = Regex.Match(html, "<select[^>]*name=""" & Regex.Escape(name) & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
        ' Collects each option's visible text, not its value attribute, HTML-decoded so that
        ' entities compare as the characters shown. The order follows the markup, so index 0 is
        ' the first option listed.
        Return Regex.Matches(m.Groups(1).Value, ">([^<]*)</option>").Cast(Of Match)().Select(Function(o) Net.WebUtility.HtmlDecode(o.Groups(1).Value)).ToList()
    End Function

    ''' <summary>
    ''' Returns the value the page's form would post for name, as parsed by WebSession.FormValues.
    ''' When the name is absent, v stays Nothing, so a comparison fails as an assertion rather than
    ''' throwing.
    ''' </summary>
    Private Shared Function Selected(html As String, name As String) As String
        Dim v As String = Nothing
        WebSession.FormValues(html).TryGetValue(name, v)
        Return v
    End Function

    ' The tests' own agent, a member of Administrators, so that other parts' tests changing admin's settings
    ' do not reach these sessions.
    Private Const Agent As String = "i17tester"

    ''' <summary>
    ''' Makes sure the agent row exists, resets its password and language, and adds it to group 1,
    ''' then logs in. Each step checks or overwrites before writing, so repeated runs do not
    ''' duplicate rows. A password or language changed elsewhere is put back before every login.
    ''' </summary>
    Private Shared Function Login() As WebSession
        ' Db returns the scalar as text, so the count is compared with the string "0".
        If Db("SELECT count(*) FROM Agents WHERE AgentID = @p0", Agent) = "0" Then
            ' Writes in these tests end in RETURNING 1, which gives the scalar read a value to
            ' return.
            Db("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language, EMailAddress, AgentStatus) VALUES (@p0, 'Report tester', 'i17', 'Logged Out', 'English', 'i17tester@localhost', 'Available') RETURNING 1", Agent)
        End If
        Db("UPDATE Agents SET AgentPassword = 'i17', Language = 'English' WHERE AgentID = @p0 RETURNING 1", Agent)
        ' GroupID 1 is the membership that gives this agent the Administrators group, which the
        ' selection test later expects to find in the group list.
        If Db("SELECT count(*) FROM GroupMembers WHERE GroupID = 1 AND AgentID = @p0", Agent) = "0" Then
            Db("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (1, @p0) RETURNING 1", Agent)
        End If
        Dim s As New WebSession()
        Dim client = ClientOf(s)
        ' The header is set on the client's default headers, so every later request made through
        ' this session or through ClientOf carries Console.aspx as its referrer.
        client.DefaultRequestHeaders.Referrer = New Uri(WebSession.BaseUrl & "Console.aspx")
        s.Login(Agent, "i17")
        Return s
    End Function

    ''' <summary>
    ''' Reads WebSession's private instance field named Client by reflection, so tests can post
    ''' bodies they build themselves on the same client the session uses. If the field is renamed,
    ''' GetField returns Nothing and GetValue throws.
    ''' </summary>
    Private Shared Function ClientOf(s As WebSession) As Net.Http.HttpClient
        Return CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
    End Function

    ''' <summary>
    ''' Drops the first eight digits of the tick count and keeps the fast-changing low digits as a
    ''' short suffix for unique names. For example, 638512345678901234 becomes "5678901234". Two
    ''' calls within the same tick give the same text.
    ''' </summary>
    Private Shared Function Stamp() As String
        Return DateTime.Now.Ticks.ToString().Substring(8)
    End Function

    Private Shared Function Db(sql As String, ParamArray args() As Object) As String
        Return Convert.ToString(WebSession.DbScalar(sql, args))
    End Function

    ''' <summary>Posts ReportAdministration's form as a browser does (multipart), with a report file in FileInput.</summary>
    Private Shared Function Upload(s As WebSession, fields As Dictionary(Of String, String), fileName As String, content As String, button As String) As String
        ' Starting from the page's own form values keeps the hidden state fields the page expects
        ' to get back. The caller's fields then overwrite those values.
        Dim html = s.GetPage("ReportAdministration.aspx")
        Dim form = WebSession.FormValues(html)
        For Each kv In fields : form(kv.Key) = kv.Value : Next
        ' The pressed button is signalled by posting its name, with the name as its value.
        form(button) = button
        Using body As New Net.Http.MultipartFormDataContent()
            ' Each form value becomes its own text part, named by its key.
            For Each kv In form : body.Add(New Net.Http.StringContent(kv.Value), kv.Key) : Next
            Dim file As New Net.Http.ByteArrayContent(Text.Encoding.UTF8.GetBytes(content))
            file.Headers.ContentType = New Net.Http.Headers.MediaTypeHeaderValue("application/octet-stream")
            ' With no file name, the FileInput part is built by hand with an empty filename, as a
            ' browser sends for an empty file box. MultipartFormDataContent.Add rejects a blank
            ' fileName argument, so the three-argument overload cannot be used here.
            If fileName = "" Then
                file.Headers.TryAddWithoutValidation("Content-Disposition", "form-data; name=""FileInput""; filename=""""")
                body.Add(file)
            Else
                body.Add(file, "FileInput", fileName)
            End If
            ' Blocks on .Result and returns the response HTML. The relative path resolves against
            ' the client's base address.
            Return ClientOf(s).PostAsync("ReportAdministration.aspx", body).Result.Content.ReadAsStringAsync().Result
        End Using
    End Function

    ''' <summary>A report saved through ReportAdministration with an uploaded file; its ReportID.</summary>
    Private Shared Function SaveReport(s As WebSession, name As String, fileName As String, moduleName As String, ParamArray parameters() As String) As Integer
        ' The comment identifies the rows these tests create.
        Dim fields = F("ReportName", name, "EAModule", moduleName, "ReportComment", "made by ReportTests")
        Dim all = {"ReportStartDate", "ReportEndDate", "ReportAssetID", "ReportComponent", "ReportContactID", "ReportCompanyID", "ReportAgentID"}
        ' Each parameter's checkbox is addressed by its index in all, so ReportEndDate posts as
        ' ParameterCheckBox$1 with the value "ReportEndDate". A name that is not in the list gets
        ' index -1. For that reason, the implementor-group test calls Upload directly.
        For Each p In parameters : fields("ParameterCheckBox$" & Array.IndexOf(all, p)) = p : Next
        Upload(s, fields, fileName, "placeholder report " & name, "SaveReport")
        ' Reads the ID back as the largest ReportID with this name. The "0" prefix turns an empty
        ' result (no row, so max is null) into 0 instead of making CInt fail. With a row, "0" &
        ' "57" gives "057", which is 57. Callers assert that the ID is above 0 to catch a rejected
        ' save.
        Return CInt("0" & Db("SELECT max(ReportID) FROM Report WHERE ReportName = @p0", name))
    End Function

    ''' <summary>Selects the report in ReportAdministration's grid and deletes it (Delete, then Yes); the page after.</summary>
    Private Shared Function DeleteReport(s As WebSession, id As Integer) As String
        Dim html = s.GetPage("ReportAdministration.aspx")
        ' Posts the grid link whose target LinkTarget finds by the ID text, which selects that
        ' row.
        html = s.PostBack("ReportAdministration.aspx", Nothing, Nothing, WebSession.LinkTarget(html, id.ToString()))
        ' Checks that DBID now holds this ID before deleting, so a wrong row is never deleted.
        Assert.Equal(id.ToString(), Selected(html, "DBID"))
        ' Delete only asks for confirmation. The Yes postback that follows does the delete and
        ' returns the page shown after it.
        s.PostBack("ReportAdministration.aspx", Nothing, "DeleteReport")
        Return s.PostBack("ReportAdministration.aspx", Nothing, "Yes")
    End Function

    <Fact> Public Sub ReportIsSavedWithUploadedFileListedAndDeleted()
        Dim s = Login()
        Dim name = "Report " & Stamp()
        ' An empty name is rejected with a message before anything is saved.
        Dim html = Upload(s, F("ReportName", "", "EAModule", "Incident"), "Blank.rpt", "x", "SaveReport")
        Assert.Equal("Please enter the Report Name.", Message(html))
        Dim id = SaveReport(s, name, "R" & Stamp() & ".rpt", "Administration", "ReportStartDate", "ReportEndDate")
        Assert.True(id > 0)
        ' Checked parameters are stored as their names joined by semicolons, in checkbox order.
        Assert.Equal("ReportStartDate;ReportEndDate", Db("SELECT ReportParameters FROM Report WHERE ReportID = @p0", id))
        Assert.Equal("Administration", Db("SELECT EAModule FROM Report WHERE ReportID = @p0", id))
        html = s.GetPage("ReportAdministration.aspx")
        Assert.Contains(name, html)
        html = DeleteReport(s, id)
        ' The row is gone from the table, and the page returned after Yes no longer lists the
        ' name.
        Assert.Equal("0", Db("SELECT count(*) FROM Report WHERE ReportID = @p0", id))
        Assert.DoesNotContain(name, html)
    End Sub

    <Fact> Public Sub ReportConfigurationIsSavedAndReadBack()
        ' Snapshots the four columns of the single settings row, ReportSettingsID 1. The Finally
        ' block writes them back even when an assertion fails, so other tests see the settings
        ' unchanged.
        Dim before = {Db("SELECT ReportServerName FROM ReportSettings WHERE ReportSettingsID = 1"), Db("SELECT ReportDBLoginID FROM ReportSettings WHERE ReportSettingsID = 1"),
                      Db("SELECT ReportDBLoginIDPassword FROM ReportSettings WHERE ReportSettingsID = 1"), Db("SELECT ReportPath FROM ReportSettings WHERE ReportSettingsID = 1")}
        Try
            Dim s = Login()
            Dim html = s.GetPage("ReportConfiguration.aspx")
            Assert.Equal(before(1), Selected(html, "ReportDBLoginID"))
            ' The ReportsURL field shows the ReportPath column.
            Assert.Equal(before(3), Selected(html, "ReportsURL"))
            Dim loginId = "rpt" & Stamp()
            ' The password and confirmation differ, so the save is refused and the stored login
            ' stays as it was.
            html = s.PostBack("ReportConfiguration.aspx", F("ReportDBLoginID", loginId, "ReportDBLoginIDPassword", "one", "PasswordConfirmation", "two"), "SaveSettings")
            Assert.Equal("The Report Password and Confirmation password are not the same. Please retype.", Message(html))
            Assert.Equal(before(1), Db("SELECT ReportDBLoginID FROM ReportSettings WHERE ReportSettingsID = 1"))
            ' A matching pair is saved along with the new server name.
            s.PostBack("ReportConfiguration.aspx", F("ReportServerName", "127.0.0.1", "ReportDBLoginID", loginId, "ReportDBLoginIDPassword", "pw" & loginId, "PasswordConfirmation", "pw" & loginId), "SaveSettings")
            html = s.GetPage("ReportConfiguration.aspx")
            Assert.Equal(loginId, Selected(html, "ReportDBLoginID"))
            Assert.Equal("127.0.0.1", Selected(html, "ReportServerName"))
            Assert.Equal(before(3), Selected(html, "ReportsURL"))
            ' The password column holds exactly the text posted.
            Assert.Equal("pw" & loginId, Db("SELECT ReportDBLoginIDPassword FROM ReportSettings WHERE ReportSettingsID = 1"))
            ' A blank password keeps the one saved.
            s.PostBack("ReportConfiguration.aspx", F("ReportDBLoginID", loginId, "ReportDBLoginIDPassword", "", "PasswordConfirmation", ""), "SaveSettings")
            Assert.Equal("pw" & loginId, Db("SELECT ReportDBLoginIDPassword FROM ReportSettings WHERE ReportSettingsID = 1"))
        Finally
            Db("UPDATE ReportSettings SET ReportServerName = @p0, ReportDBLoginID = @p1, ReportDBLoginIDPassword = @p2, ReportPath = @p3 WHERE ReportSettingsID = 1 RETURNING 1", before(0), before(1), before(2), before(3))
        End Try
    End Sub

    ''' <summary>
    ''' Saves a report with three parameters, then drives selection, preview, paging and three
    ''' exports. The Finally block removes the report through the page.
    ''' </summary>
    <Fact> Public Sub ReportIsChosenPreviewedPagedAndExported()
        Dim s = Login()
        Dim name = "Report " & Stamp()
        Dim file = "P" & Stamp() & ".rpt"
        Dim id = SaveReport(s, name, file, "Administration", "ReportStartDate", "ReportEndDate", "ReportAgentID")
        Try
            Dim html = s.GetPage("ReportSelection.aspx")
            ' The lists come from live data: the test agent and its Administrators group must both
            ' appear.
            Assert.Contains(Agent, Options(html, "ReportAgentID"))
            Assert.Contains("Administrators", Options(html, "ReportGroupID"))
            ' A module chosen lists its reports; a report in the grid chosen selects its module and name.
            html = s.PostBack("ReportSelection.aspx", F("EAModule", "Administration"), Nothing, "EAModule")
            Assert.Contains(name, Options(html, "ReportList"))
            html = s.PostBack("ReportSelection.aspx", Nothing, Nothing, WebSession.LinkTarget(html, id.ToString()))
            ' After a grid row is chosen, the module list must have Administration as its first
            ' option.
            Assert.Equal("Administration", Options(html, "EAModule")(0))
            Assert.Equal(name, Selected(html, "ReportList"))
            ' An empty start date stops the preview with a message.
            html = s.PostBack("ReportSelection.aspx", F("ReportStartDate", "", "ReportEndDate", "12/31/2026"), "AgentReport")
            Assert.Equal("Please enter the Report Start Date.", Message(html))
            html = s.PostBack("ReportSelection.aspx", F("ReportStartDate", "1/1/2026", "ReportEndDate", "12/31/2026", "ReportAgentID", Agent), "AgentReport")
            ' The preview is reached by navigation, so the session's URL ends on the preview page.
            Assert.EndsWith("ReportPreview.aspx", s.Url.AbsolutePath)
            Assert.Contains("Report: " & file, html)
            ' Assert.Matches takes a regular expression. Neither "/" nor the agent name is special
            ' in a regular expression, so these match as plain text.
            Assert.Matches("ReportStartDate</td><td>1/1/2026", html)
            Assert.Matches("ReportAgentID</td><td>" & Agent, html)
            ' The trailing "<" makes "Page 1" fail to match "Page 10" or "Page 11".
            Assert.Contains("Page 1<", html)
            ' Next, next, previous should move from page 1 to 2 to 3 and back to 2.
            html = s.PostBack("ReportPreview.aspx", Nothing, "ShowNextPage")
            Assert.Contains("Page 2<", html)
            html = s.PostBack("ReportPreview.aspx", Nothing, "ShowNextPage")
            Assert.Contains("Page 3<", html)
            html = s.PostBack("ReportPreview.aspx", Nothing, "ShowPreviousPage")
            Assert.Contains("Page 2<", html)
            ' html is not reassigned in the loop, so each export posts from the page-2 form. The
            ' post is made raw because the response is a file, not a page for WebSession to parse.
            For Each kind In {"Adobe Acrobat (v5+)", "Microsoft Word", "Microsoft Excel"}
                Dim form = WebSession.FormValues(html)
                form("ExportToApplication") = kind
                form("PrintReport") = "Export"
                Dim r = ClientOf(s).PostAsync("ReportPreview.aspx", New Net.Http.FormUrlEncodedContent(form)).Result
                ' Latin1 maps each byte to one character, so binary output decodes without loss
                ' and its "%PDF" prefix can be checked.
                Dim body = Text.Encoding.Latin1.GetString(r.Content.ReadAsByteArrayAsync().Result)
                Assert.Contains(file, body)
                Assert.Contains("ReportEndDate = 12/31/2026", body)
                Select Case kind
                    Case "Adobe Acrobat (v5+)"
                        Assert.StartsWith("%PDF", body)
                        Assert.Equal("application/pdf", r.Content.Headers.ContentType.MediaType)
                    Case "Microsoft Word"
                        Assert.Equal("application/msword", r.Content.Headers.ContentType.MediaType)
                    Case Else
                        ' The Excel case is recognized only by the file name in
                        ' Content-Disposition.
                        Assert.Contains("CrystalReportExcelFile.xls", r.Content.Headers.ContentDisposition.ToString())
                End Select
            Next
        Finally
            DeleteReport(s, id)
        End Try
    End Sub

    <Fact> Public Sub ReportWithOnlyTheImplementorGroupIsPreviewedAndExportedWithoutImplementor()
        Dim s = Login()
        Dim name = "Report " & Stamp()
        Dim file = "G" & Stamp() & ".rpt"
        ' ParameterCheckBox$20 is not reachable through SaveReport's list, so the post and the ID
        ' read-back are done here directly.
        Upload(s, F("ReportName", name, "EAModule", "Administration", "ReportComment", "made by ReportTests", "ParameterCheckBox$20", "ReportImplementorGroup"), file, "placeholder report " & name, "SaveReport")
        Dim id = CInt("0" & Db("SELECT max(ReportID) FROM Report WHERE ReportName = @p0", name))
        Try
            Assert.Equal("ReportImplementorGroup", Db("SELECT ReportParameters FROM Report WHERE ReportID = @p0", id))
            Dim html = s.GetPage("ReportSelection.aspx")
            html = s.PostBack("ReportSelection.aspx", F("EAModule", "Administration"), Nothing, "EAModule")
            html = s.PostBack("ReportSelection.aspx", Nothing, Nothing, WebSession.LinkTarget(html, id.ToString()))
            html = s.PostBack("ReportSelection.aspx", F("ReportImplementorGroup", "Administrators"), "AgentReport")
            ' An empty message means the implementor group alone passes the preview's checks.
            Assert.Equal("", Message(html))
            Assert.EndsWith("ReportPreview.aspx", s.Url.AbsolutePath)
            Dim form = WebSession.FormValues(html)
            form("ExportToApplication") = "Microsoft Word"
            form("PrintReport") = "Export"
            Dim body = ClientOf(s).PostAsync("ReportPreview.aspx", New Net.Http.FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
            Assert.Contains("ReportImplementorGroup = Administrators", body)
            ' Only the group parameter goes into the export; no ReportImplementor line is added.
            Assert.DoesNotContain("ReportImplementor = ", body)
        Finally
            DeleteReport(s, id)
        End Try
    End Sub

    <Fact> Public Sub ReportViewerRunsOnSelectedRowsAndChartAndSummaryRun()
        Dim summary = "Viewer " & Stamp()
        ' An open and a closed incident with the same summary, both started now, test the criteria
        ' filter.
        Dim open = CInt(Db("INSERT INTO Incident (Summary, Status, Priority, StartDate) VALUES (@p0, 'Open', 2, localtimestamp) RETURNING IncidentID", summary))
        Dim closed = CInt(Db("INSERT INTO Incident (Summary, Status, Priority, StartDate) VALUES (@p0, 'Closed', 2, localtimestamp) RETURNING IncidentID", summary))
        Try
            Dim s = Login()
            Dim html = s.GetPage("ReportViewer.aspx")
            Assert.Contains("Incident", Options(html, "EAModule"))
            html = s.PostBack("ReportViewer.aspx", F("EAModule", "Problem"), Nothing, "EAModule")
            ' The column names are lowercased so that the check does not depend on the case the
            ' database reports.
            Assert.Contains("problemid", Options(html, "Column1").Select(Function(c) c.ToLower()))
            Assert.Contains("Open Problems by Date", Options(html, "ReportName"))
            html = s.PostBack("ReportViewer.aspx", F("EAModule", "Incident"), Nothing, "EAModule")
            Assert.Contains("incidentid", Options(html, "Column1").Select(Function(c) c.ToLower()))
            ' The expected text is the page's own message, including its wording "at least on".
            Assert.Equal("Please select at least on Field to include in the report.", Message(s.PostBack("ReportViewer.aspx", Nothing, "ShowReportButton")))
            ' Choosing a canned report fills in its first column and its criteria.
            html = s.PostBack("ReportViewer.aspx", F("ReportName", "Open Incidents by Date"), Nothing, "ReportName")
            Assert.Equal("IncidentID", Selected(html, "Column1"))
            Assert.Equal("Status = 'Open'", Selected(html, "ReportCriteria"))
            html = s.PostBack("ReportViewer.aspx", F("SDate", "", "EDate", ""), "ShowReportButton")
            Assert.Equal("Please enter the Start Date", Message(html))
            ' Formatting with M/d/yyyy under the invariant culture keeps the posted date
            ' independent of the machine's culture.
            Dim today = DateTime.Now.ToString("M/d/yyyy", Globalization.CultureInfo.InvariantCulture)
            html = s.PostBack("ReportViewer.aspx", F("SDate", today, "EDate", today, "MaxRecords", "20000"), "ShowReportButton")
            Assert.Contains("title=""DataSet1_BizReportData""", html)
            Assert.Contains("title=""DataSet1_BizReportDataHeader""", html)
            ' The open row appears with its status, and the closed one is filtered out by Status =
            ' 'Open'.
            Assert.Contains("<td>" & open & "</td><td>Open</td>", html)
            Assert.DoesNotContain("<td>" & closed & "</td>", html)
            ' No fields are posted, so the chart runs on the values already held by the page.
            html = s.PostBack("ReportViewer.aspx", Nothing, "ShowChart")
            Assert.Contains("<h3 class=""ReportName"">", html)
            Assert.Contains("<td>" & open & "</td>", html)
            html = s.PostBack("ReportViewer.aspx", Nothing, "ShowIncidentSummary")
            Assert.Contains("title=""DataSet1_Incident""", html)
            Assert.Contains("title=""DataSet1_IncidentWorkLog""", html)
        Finally
            Db("DELETE FROM Incident WHERE IncidentID IN (@p0, @p1) RETURNING 1", open, closed)
        End Try
    End Sub

    <Fact> Public Sub ProblemReportByDateKeepsToTheDates()
        Dim summary = "Viewer " & Stamp()
        ' Both problems are open, so only the start date, 400 days earlier for old, can exclude a
        ' row.
        Dim recent = CInt(Db("INSERT INTO Problem (Summary, Status, Priority, StartDate) VALUES (@p0, 'Open', 2, localtimestamp) RETURNING ProblemID", summary))
        Dim old = CInt(Db("INSERT INTO Problem (Summary, Status, Priority, StartDate) VALUES (@p0, 'Open', 2, localtimestamp - interval '400 days') RETURNING ProblemID", summary))
        Try
            Dim s = Login()
            s.GetPage("ReportViewer.aspx")
            s.PostBack("ReportViewer.aspx", F("EAModule", "Problem"), Nothing, "EAModule")
            s.PostBack("ReportViewer.aspx", F("ReportName", "Open Problems by Date"), Nothing, "ReportName")
            Dim today = DateTime.Now.ToString("M/d/yyyy", Globalization.CultureInfo.InvariantCulture)
            Dim html = s.PostBack("ReportViewer.aspx", F("SDate", today, "EDate", today, "MaxRecords", "20000"), "ShowReportButton")
            Assert.Contains("<td>" & recent & "</td><td>Open</td>", html)
            Assert.DoesNotContain("<td>" & old & "</td>", html)
        Finally
            Db("DELETE FROM Problem WHERE ProblemID IN (@p0, @p1) RETURNING 1", recent, old)
        End Try
    End Sub

    <Fact> Public Sub ProblemChartByDateKeepsToTheDates()
        Dim summary = "Chart " & Stamp()
        ' The same date check as the previous test, for the chart instead of the table.
        Dim recent = CInt(Db("INSERT INTO Problem (Summary, Status, Priority, StartDate) VALUES (@p0, 'Open', 2, localtimestamp) RETURNING ProblemID", summary))
        Dim old = CInt(Db("INSERT INTO Problem (Summary, Status, Priority, StartDate) VALUES (@p0, 'Open', 2, localtimestamp - interval '400 days') RETURNING ProblemID", summary))
        Try
            Dim s = Login()
            s.GetPage("ReportViewer.aspx")
            s.PostBack("ReportViewer.aspx", F("EAModule", "Problem"), Nothing, "EAModule")
            s.PostBack("ReportViewer.aspx", F("ReportName", "Open Problems by Date"), Nothing, "ReportName")
            Dim today = DateTime.Now.ToString("M/d/yyyy", Globalization.CultureInfo.InvariantCulture)
            Dim html = s.PostBack("ReportViewer.aspx", F("SDate", today, "EDate", today, "MaxRecords", "20000"), "ShowChart")
            Assert.Contains("<td>" & recent & "</td>", html)
            Assert.DoesNotContain("<td>" & old & "</td>", html)
        Finally
            Db("DELETE FROM Problem WHERE ProblemID IN (@p0, @p1) RETURNING 1", recent, old)
        End Try
    End Sub

    <Fact> Public Sub ContactReportRuns()
        ' A contact row needs no dates; only a column and the record cap are posted.
        Dim contact = "vc" & Stamp()
        Db("INSERT INTO Contact (ContactID, FirstName, LastName) VALUES (@p0, 'Viewer', 'Contact') RETURNING 1", contact)
        Try
            Dim s = Login()
            s.GetPage("ReportViewer.aspx")
            s.PostBack("ReportViewer.aspx", F("EAModule", "Contact"), Nothing, "EAModule")
            Dim html = s.PostBack("ReportViewer.aspx", F("Column1", "contactid", "MaxRecords", "20000"), "ShowReportButton")
            Assert.Contains("title=""DataSet1_BizReportData""", html)
            Assert.Contains("<td>" & contact & "</td>", html)
        Finally
            Db("DELETE FROM Contact WHERE ContactID = @p0 RETURNING 1", contact)
        End Try
    End Sub

    ' Rules the jobs rest on.

    <Fact> Public Sub Administration_NeedsFileAndModule_DeleteNeedsAReport()
        Dim s = Login()
        Dim name = "Report " & Stamp()
        ' An empty file name goes through Upload's hand-built empty FileInput part and is refused.
        Assert.Equal("Please enter the Report Filename.", Message(Upload(s, F("ReportName", name, "EAModule", "Incident"), "", "", "SaveReport")))
        ' A module of a single space counts as no module.
        Assert.Equal("Please select the Module this report is for.", Message(Upload(s, F("ReportName", name, "EAModule", " "), "M.rpt", "x", "SaveReport")))
        ' Neither refused upload leaves a row.
        Assert.Equal("0", Db("SELECT count(*) FROM Report WHERE ReportName = @p0", name))
        s.GetPage("ReportAdministration.aspx")
        ' The expected text keeps the double space the page's message has.
        Assert.Equal("Please select a  Report.", Message(s.PostBack("ReportAdministration.aspx", F("ReportName", ""), "DeleteReport")))
        ' No keeps the report.
        Dim id = SaveReport(s, name, "N" & Stamp() & ".rpt", "Administration")
        Try
            Dim html = s.GetPage("ReportAdministration.aspx")
            s.PostBack("ReportAdministration.aspx", Nothing, Nothing, WebSession.LinkTarget(html, id.ToString()))
            s.PostBack("ReportAdministration.aspx", Nothing, "DeleteReport")
            ' Answering No keeps the row, and the page shows the Delete Report button again.
            html = s.PostBack("ReportAdministration.aspx", Nothing, "No")
            Assert.Equal("1", Db("SELECT count(*) FROM Report WHERE ReportID = @p0", id))
            Assert.Matches("name=""DeleteReport"" value=""Delete Report""", html)
        Finally
            DeleteReport(s, id)
        End Try
    End Sub

    <Fact> Public Sub Selection_PreviewNeedsAReportAndItsFile()
        Dim s = Login()
        Dim html = s.GetPage("ReportSelection.aspx")
        ' With nothing selected, the preview button reports that no report was found.
        html = s.PostBack("ReportSelection.aspx", Nothing, "AgentReport")
        Assert.Equal("The Report could not be found. Please contact your .Biz Administrator.", Message(html))
        ' A catalogue row whose file is in neither the reports folder nor the program's own folder.
        Dim name = "Missing " & Stamp()
        ' Inserted directly, so no file exists for this row.
        Dim id = CInt(Db("INSERT INTO Report (ReportName, ReportFileName, EAModule, ReportParameters) VALUES (@p0, 'NoSuchFile.rpt', 'Administration', '') RETURNING ReportID", name))
        Try
            ' Chosen through the module and report lists this time.
            s.GetPage("ReportSelection.aspx")
            html = s.PostBack("ReportSelection.aspx", F("EAModule", "Administration"), Nothing, "EAModule")
            html = s.PostBack("ReportSelection.aspx", F("ReportList", name), Nothing, "ReportList")
            Assert.Equal(name, Selected(html, "ReportList"))
            html = s.PostBack("ReportSelection.aspx", Nothing, "AgentReport")
            Assert.EndsWith("ReportPreview.aspx", s.Url.AbsolutePath)
            ' The preview page is still reached, but it shows the missing-file message and no
            ' report heading.
            Assert.StartsWith("The Report File could not be located.", Message(html))
            Assert.DoesNotContain("class=""ReportName""", html)
        Finally
            Db("DELETE FROM Report WHERE ReportID = @p0 RETURNING 1", id)
        End Try
    End Sub

    <Fact> Public Sub Selection_ChosenReportDeletedMeanwhileStillListsTheReports()
        Dim s = Login()
        Dim name = "Report " & Stamp()
        Dim chosen = SaveReport(s, name & " A", "A" & Stamp() & ".rpt", "Administration")
        Dim other = SaveReport(s, name & " B", "B" & Stamp() & ".rpt", "Administration")
        Try
            Dim html = s.PostBack("ReportSelection.aspx", F("EAModule", "Administration"), Nothing, "EAModule")
            s.PostBack("ReportSelection.aspx", Nothing, Nothing, WebSession.LinkTarget(html, chosen.ToString()))
            ' The chosen row is removed behind the session's back, and the page must still list
            ' the other report.
            Db("DELETE FROM Report WHERE ReportID = @p0 RETURNING 1", chosen)
            html = s.GetPage("ReportSelection.aspx")
            Assert.Contains("Reports Found", html)
            Assert.Contains(name & " B", html)
        Finally
            Db("DELETE FROM Report WHERE ReportID IN (@p0, @p1) RETURNING 1", chosen, other)
        End Try
    End Sub

    <Fact> Public Sub Selection_ModuleChangedDropsTheRowHighlight()
        Dim s = Login()
        Dim name = "Report " & Stamp()
        Dim chosen = SaveReport(s, name, "H" & Stamp() & ".rpt", "Administration")
        Dim other = CInt(Db("INSERT INTO Report (ReportName, ReportFileName, EAModule, ReportParameters) VALUES (@p0, 'Other.rpt', 'Incident', '') RETURNING ReportID", name & " I"))
        Try
            Dim html = s.PostBack("ReportSelection.aspx", F("EAModule", "Administration"), Nothing, "EAModule")
            html = s.PostBack("ReportSelection.aspx", Nothing, Nothing, WebSession.LinkTarget(html, chosen.ToString()))
            ' A chosen grid row is marked with a gray background.
            Assert.Contains("background-color:Gray", html)
            ' Changing the module must clear that mark on the next load.
            s.PostBack("ReportSelection.aspx", F("EAModule", "Incident"), Nothing, "EAModule")
            html = s.GetPage("ReportSelection.aspx")
            Assert.DoesNotContain("background-color:Gray", html)
        Finally
            Db("DELETE FROM Report WHERE ReportID IN (@p0, @p1) RETURNING 1", chosen, other)
        End Try
    End Sub

    <Fact> Public Sub Viewer_NeedsAModule()
        Dim s = Login()
        s.GetPage("ReportViewer.aspx")
        ' A module but no column is refused for lack of a field.
        Dim html = s.PostBack("ReportViewer.aspx", F("EAModule", "Incident"), "ShowReportButton")
        Assert.Equal("Please select at least on Field to include in the report.", Message(html))
        html = s.PostBack("ReportViewer.aspx", F("EAModule", "", "Column1", "incidentid"), "ShowReportButton")
        ' A column but an empty module is refused, and no report data is rendered.
        Assert.Equal("Please select the .Biz Module.", Message(html))
        Assert.DoesNotContain("class=""ReportData""", html)
    End Sub
End Class
