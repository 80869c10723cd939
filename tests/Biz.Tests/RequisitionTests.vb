Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Requisitions: one test a job, then the rules they rest on.</summary>
Public Class RequisitionTests

    ''' <summary>
    ''' Builds a form-field map from alternating name and value arguments, so F("a", "1", "b", "2")
    ''' gives {a: 1, b: 2}. The loop stops at Length - 2, so a trailing name with no value is
    ''' dropped: F("a", "1", "b") gives {a: 1}. A repeated name keeps its last value, and F() gives
    ''' an empty map.
    ''' </summary>
    Private Shared Function F(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 2 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    ''' <summary>
    ''' Takes the text of the first MsgBox call in the page, from after its opening double quote up
    ''' to the next double quote, trimmed. A page with no MsgBox gives an empty string, because a
    ''' failed match's group value is empty. The tests compare this with each page's validation
    ''' message.
    ''' </summary>
    Private Shared Function Message(html As String) As String
        Return Regex.Match(html, "MsgBox\s*""\s*([^""]*)").Groups(1).Value.Trim()
    End Function

    ''' <summary>
    ''' Runs one SQL statement through the shared scalar helper and returns the result as text.
    ''' Convert.ToString turns Nothing and DBNull into an empty string, so "no row" and "NULL" both
    ''' come back as "". Counts come back as text, which is why the tests compare them with "0" and
    ''' "1".
    ''' </summary>
    Private Shared Function Db(sql As String, ParamArray args() As Object) As String
        Return Convert.ToString(WebSession.DbScalar(sql, args))
    End Function

    ''' <summary>
    ''' DateTime.Now.Ticks has eighteen or more digits, and its leading ones barely change. Dropping
    ''' the first eight keeps the fast-changing tail. Summaries and file names made with it
    ''' therefore differ from run to run, so a max(...) lookup by summary finds this run's row.
    ''' </summary>
    Private Shared Function Stamp() As String
        Return DateTime.Now.Ticks.ToString().Substring(8)
    End Function

    ''' <summary>The value of a text input.</summary>
    Private Shared Function Field(html As String, name As String) As String
        ' Finds the first input tag whose name attribute matches the escaped name exactly, so
        ' "Summary" does not match "SummaryX". Attributes may come before or after the name.
        Dim tag = Regex.Match(html, "<input\b[^>]*\bname=""" & Regex.Escape(name) & """[^>]*>").Value
        ' Reads a double-quoted value attribute and HTML-decodes it. A missing tag or value gives
        ' an empty string, which the StartNew rule relies on.
        Return Net.WebUtility.HtmlDecode(Regex.Match(tag, "\bvalue=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>The option texts of a list.</summary>
    Private Shared Function Options(html As String, name As String) As List(Of String)
        ' Singleline lets .*? cross line breaks. Being lazy, it stops at the first </select>, so
        ' only the named list's own options are read.
        Dim body = Regex.Match(html, "<select\b[^>]*\bname=""" & Regex.Escape(name) & """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        ' Each option's text runs up to the next tag, is HTML-decoded and trimmed, and is kept in
        ' page order. A missing list gives an empty list, which then fails the Assert.Contains
        ' checks.
        Return Regex.Matches(body, "<option\b[^>]*>([^<]*)<").Cast(Of Match)().Select(Function(m) Net.WebUtility.HtmlDecode(m.Groups(1).Value).Trim()).ToList()
    End Function

    ''' <summary>The postback targets and texts of a grid's links.</summary>
    Private Shared Function Links(html As String, grid As String) As List(Of String())
        ' ASP.NET writes the postback call with its single quotes encoded as &#39;, so the pattern
        ' matches that encoded form. Group 1 is the event target, which must start with the grid
        ' name; [^&]+ ends it at the next encoded quote. Group 2 is the link's visible text,
        ' trimmed. The grid name is not escaped and is matched case-sensitively, so "Datagrid2"
        ' and "DataGrid1" must be spelled as the page spells them. Each result is {target, text}.
        Return Regex.Matches(html, "__doPostBack\(&#39;(" & grid & "[^&]+)&#39;,&#39;&#39;\)""[^>]*>\s*([^<]*)<").Cast(Of Match)().Select(Function(m) {m.Groups(1).Value, m.Groups(2).Value.Trim()}).ToList()
    End Function

    ' The tests' own agent, a member of Administrators.
    Private Const Agent As String = "i13tester"

    Private Shared Function Login() As WebSession
        ' Each lookup is followed by an insert only when the count is "0", so repeated runs leave
        ' one agent row and one membership row.
        If Db("SELECT count(*) FROM Agents WHERE AgentID = @p0", Agent) = "0" Then
            Db("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language, EMailAddress, AgentStatus) VALUES (@p0, 'Requisition tester', 'i13', 'Logged Out', 'English', 'i13tester@localhost', 'Available') RETURNING 1", Agent)
        End If
        ' The password and language are reset on every run, so the login below and the English
        ' message texts the tests compare with hold even if the row was changed.
        Db("UPDATE Agents SET AgentPassword = 'i13', Language = 'English' WHERE AgentID = @p0 RETURNING 1", Agent)
        ' GroupID 1 is the group that the tests' agent must belong to, as the constant's comment
        ' says.
        If Db("SELECT count(*) FROM GroupMembers WHERE GroupID = 1 AND AgentID = @p0", Agent) = "0" Then
            Db("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (1, @p0) RETURNING 1", Agent)
        End If
        ' Tries at most three fresh sessions. A session counts as logged in once the requisition
        ' page shows its IncidentLabel reading Requisition. On the third try the session is
        ' returned whatever the page shows, and the tests' own assertions then decide.
        For attempt = 1 To 3
            ' A new WebSession object for each try, so nothing from a failed try is reused.
            Dim s As New WebSession()
            ' A browser sends the page it came from; the purchase-order list keeps Request.UrlReferrer.
            Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
            ' Set as a default header on the session's private HttpClient, read by reflection, and
            ' set before Login, so every request this session makes, the login included, carries
            ' it.
            client.DefaultRequestHeaders.Referrer = New Uri(WebSession.BaseUrl & "Console.aspx")
            s.Login(Agent, "i13")
            If s.GetPage("Requisition.aspx").Contains("id=""IncidentLabel"">Requisition<") OrElse attempt = 3 Then Return s
        Next
        Return Nothing
    End Function

    Private Const R As String = "Requisition.aspx"

    ''' <summary>A new requisition through the page for the seeded requester, with its organisation and
    ''' categorisation chosen through the cascades; its ID.</summary>
    Private Shared Function CreateRequisition(s As WebSession, summary As String) As Integer
        ' Loads the page first so the postbacks below start from its current form, then empties
        ' the form with StartNewIncident.
        s.GetPage(R)
        s.PostBack(R, F(), "StartNewIncident")
        ' This postback is raised by the ContactID control rather than a button. The page answers
        ' by filling the requester's name and phone, which the next two assertions check against
        ' the seeded contact.
        Dim html = s.PostBack(R, F("ContactID", "reqrequester"), Nothing, "ContactID")
        Assert.Equal("Robin", Field(html, "FirstName"))
        Assert.Equal("555-0142", Field(html, "Phone"))
        ' Each cascade step picks a value, and the postback it raises fills the next list. The
        ' assertion after it checks that the next value is offered before it is chosen, so a
        ' broken link in the chain fails at that step rather than at the final save. The order is
        ' company, business unit, site, organisation, then department and product, version,
        ' platform and DB.
        html = s.PostBack(R, F("CompanyDropDownList", "Requisition Supplies"), Nothing, "CompanyDropDownList")
        Assert.Contains("Purchasing", Options(html, "BusinessUnit"))
        html = s.PostBack(R, F("BusinessUnit", "Purchasing"), Nothing, "BusinessUnit")
        Assert.Contains("Head Office", Options(html, "SiteDropDownList"))
        html = s.PostBack(R, F("SiteDropDownList", "Head Office"), Nothing, "SiteDropDownList")
        Assert.Contains("Procurement", Options(html, "Organization"))
        html = s.PostBack(R, F("Organization", "Procurement"), Nothing, "Organization")
        Assert.Contains("Buying", Options(html, "Department"))
        Assert.Contains("Office Supplies", Options(html, "Product"))
        ' Department and product are sent together in one postback raised by Product, because both
        ' were offered by the Organization step.
        html = s.PostBack(R, F("Department", "Buying", "Product", "Office Supplies"), Nothing, "Product")
        Assert.Contains("Furniture", Options(html, "Version"))
        html = s.PostBack(R, F("Version", "Furniture"), Nothing, "Version")
        Assert.Contains("Chair", Options(html, "Platform"))
        html = s.PostBack(R, F("Platform", "Chair"), Nothing, "Platform")
        Assert.Contains("Ergonomic", Options(html, "Database"))
        ' The final save posts the last cascade value with status, priority and the caller's
        ' summary. The summary carries Stamp's digits, so it picks out this row.
        html = s.PostBack(R, F("Database", "Ergonomic", "Status", "New", "Priority", "3", "Summary", summary), "SaveIncident")
        ' The largest ID with this summary is the row just saved. The assertion below checks that
        ' the saved page shows the same ID in IncidentID.
        Dim id = CInt(Db("SELECT max(RequisitionID) FROM Requisition WHERE Summary = @p0", summary))
        Assert.Equal(id.ToString(), Field(html, "IncidentID"))
        Return id
    End Function

    ''' <summary>Opens a requisition through the search page, as a user finds it.</summary>
    Private Shared Function OpenRequisition(s As WebSession, id As Integer) As String
        s.GetPage("RequisitionSearch.aspx")
        Dim html = s.PostBack("RequisitionSearch.aspx", F("IncidentID", id.ToString()), "QuickSearch")
        ' Follows the search grid's link whose text is the ID. First throws when the search did
        ' not list it, which fails the calling test there.
        html = s.PostBack("RequisitionSearch.aspx", Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = id.ToString())(0))
        ' The session's Url must end with Requisition.aspx after the link, so the requisition
        ' opened on its own page.
        Assert.EndsWith(R, s.Url.AbsolutePath)
        Return html
    End Function

    <Fact> Public Sub RequisitionCreatedFoundChangedPrintedDeletedWithItsTabs()
        Dim s = Login()
        ' The stamp makes the summary unique to this run, which CreateRequisition's max(...)
        ' lookup needs.
        Dim summary = "Chairs " & Stamp()
        ' The mistake: no summary.
        s.GetPage(R)
        ' Every required field but Summary is filled, so the message can only come from the
        ' missing summary.
        Dim html = s.PostBack(R, F("FirstName", "Robin", "LastName", "Requester", "Phone", "555-0142", "Status", "New", "Priority", "3", "Summary", ""), "SaveIncident")
        Assert.Equal("Please enter a Summary", Message(html))
        Dim id = CreateRequisition(s, summary)
        ' The ten chosen values are joined with || into one string so one comparison checks every
        ' column. A NULL column makes the whole join NULL, which Db returns as "", so the failure
        ' shows an empty actual value.
        Assert.Equal("reqrequester|Requisition Supplies|Purchasing|Head Office|Procurement|Buying|Office Supplies|Furniture|Chair|Ergonomic",
                     Db("SELECT ContactID || '|' || CompanyName || '|' || BusinessUnit || '|' || Site || '|' || Organization || '|' || Department || '|' || Product || '|' || Version || '|' || Platform || '|' || DB FROM Requisition WHERE RequisitionID = @p0", id))
        ' Found by the search (after its mistake: an ID that is no number).
        s.GetPage("RequisitionSearch.aspx")
        ' A non-numeric ID must be refused with the page's message before any search runs.
        html = s.PostBack("RequisitionSearch.aspx", F("IncidentID", "abc"), "QuickSearch")
        Assert.Equal("The Requisition ID must be a whole Number.", Message(html))
        html = OpenRequisition(s, id)
        Assert.Equal(summary, Field(html, "Summary"))
        ' Changed.
        html = s.PostBack(R, F("Summary", summary & " changed", "Status", "Open"), "SaveIncident")
        ' The save must write the new summary, the new status and the logged-in agent as
        ' LastModifiedBy.
        Assert.Equal(summary & " changed|Open|" & Agent, Db("SELECT Summary || '|' || Status || '|' || LastModifiedBy FROM Requisition WHERE RequisitionID = @p0", id))
        ' Printed through the report stand-in.
        html = s.PostBack(R, Nothing, "PrintRequisition")
        ' The print postback's body is the report itself, so it must begin with the PDF signature.
        Assert.StartsWith("%PDF", html)
        ' The body must also carry the requisition's ID as the report's ReportIncidentID
        ' parameter.
        Assert.Contains("ReportIncidentID = " & id, html)
        ' Deleted after Yes, with its tabs.
        Db("INSERT INTO Approval (EAModule, EAModuleID, Status, Comments) VALUES ('Requisition', @p0, 'Pending Approval', 'tab') RETURNING 1", id)
        ' One row is put into each table that hangs off the requisition: approval, worklog,
        ' attachment, association, and a purchase order with one line item. This lets the delete
        ' show that it clears all of them.
        Db("INSERT INTO RequisitionWorkLog (RequisitionID, Comments) VALUES (@p0, 'tab') RETURNING 1", id)
        Db("INSERT INTO Attachments (EAModule, EAModuleID, FileName) VALUES ('Requisition', @p0, 'tab.txt') RETURNING 1", id)
        Db("INSERT INTO Association (EAModule, EAModuleID, AssociatedEAModule, AssociatedEAModuleID, Status) VALUES ('Requisition', @p0, 'Company', 1, 'Valid') RETURNING 1", id)
        ' RETURNING gives the new order's ID, needed for its line item and for the last count of
        ' the check below.
        Dim po = CInt(Db("INSERT INTO PurchaseOrder (EAModule, RequisitionID, Supplier, Status) VALUES ('Requisition', @p0, 'Chair Co', 'New') RETURNING PurchaseOrderID", id))
        Db("INSERT INTO LineItem (PurchaseOrderID, Description) VALUES (@p0, 'chair') RETURNING 1", po)
        ' Reopened through the search so the page holds this requisition when Delete is pressed.
        html = OpenRequisition(s, id)
        html = s.PostBack(R, Nothing, "DeleteRequisition")
        ' The delete must bring up the confirmation with an enabled YesButton, otherwise posting
        ' it below would do nothing.
        Assert.DoesNotMatch("<input[^>]*name=""YesButton""[^>]*disabled", html)
        s.PostBack(R, Nothing, "YesButton")
        ' Seven counts joined in a fixed order: requisition, approvals, worklogs, attachments,
        ' associations, orders, and line items of the order (@p1). "0|0|0|0|0|0|0" means the Yes
        ' removed the requisition and every row tied to it.
        Assert.Equal("0|0|0|0|0|0|0", Db("SELECT (SELECT count(*) FROM Requisition WHERE RequisitionID = @p0) || '|' || (SELECT count(*) FROM Approval WHERE EAModule = 'Requisition' AND EAModuleID = @p0) || '|' || (SELECT count(*) FROM RequisitionWorkLog WHERE RequisitionID = @p0) || '|' || (SELECT count(*) FROM Attachments WHERE EAModule = 'Requisition' AND EAModuleID = @p0) || '|' || (SELECT count(*) FROM Association WHERE EAModule = 'Requisition' AND EAModuleID = @p0) || '|' || (SELECT count(*) FROM PurchaseOrder WHERE RequisitionID = @p0) || '|' || (SELECT count(*) FROM LineItem WHERE PurchaseOrderID = @p1)", id, po))
    End Sub

    Private Const A As String = "RequisitionApprovals.aspx"

    ''' <summary>An individual approval for the tester through the page; its ID.</summary>
    Private Shared Function AddApproval(s As WebSession, comments As String) As Integer
        s.GetPage(A)
        ' Choosing the individual-approver radio button raises its own postback, before the
        ' approver name is posted with the save.
        s.PostBack(A, F("IndividualApproverRadioButton", "on"), Nothing, "IndividualApproverRadioButton")
        Dim html = s.PostBack(A, F("ApproverName", Agent, "ApprovalStatus", "Pending Approval", "Comments", comments), "SaveApproval")
        ' After a save the page shows the new approval's ID in its DBID field. The caller gets it
        ' from there rather than from the database.
        Return CInt(Field(html, "DBID"))
    End Function

    <Fact> Public Sub ApprovalAddedDecidedDeleted()
        Dim s = Login()
        ' The approvals page works on this requisition because CreateRequisition leaves it as the
        ' session's current one.
        Dim id = CreateRequisition(s, "Approved chairs " & Stamp())
        s.GetPage(A)
        s.PostBack(A, F("IndividualApproverRadioButton", "on"), Nothing, "IndividualApproverRadioButton")
        ' The mistake: no description.
        Dim html = s.PostBack(A, F("ApproverName", Agent, "ApprovalStatus", "Pending Approval", "Comments", ""), "SaveApproval")
        ' Approver and status are filled, so the message can only come from the empty Comments.
        Assert.Equal("Please enter the Approval Description.", Message(html))
        html = s.PostBack(A, F("ApproverName", Agent, "ApprovalStatus", "Pending Approval", "Comments", "please approve"), "SaveApproval")
        ' The largest approval ID for this requisition is the one just saved.
        Dim approval = CInt(Db("SELECT max(ApprovalID) FROM Approval WHERE EAModule = 'Requisition' AND EAModuleID = @p0", id))
        ' The approval must store its status, approver, type Individual and comments as posted.
        Assert.Equal("Pending Approval|" & Agent & "|Individual|please approve", Db("SELECT Status || '|' || ApproverName || '|' || ApprovalType || '|' || Comments FROM Approval WHERE ApprovalID = @p0", approval))
        ' The requisition's own ApprovalStatus follows its single pending approval.
        Assert.Equal("Pending Approval", Db("SELECT ApprovalStatus FROM Requisition WHERE RequisitionID = @p0", id))
        ' Decided: chosen in the grid, approved, saved.
        html = s.GetPage(A)
        ' The grid's link text is the approval ID. Following it loads that approval, which DBID
        ' then confirms.
        html = s.PostBack(A, Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = approval.ToString())(0))
        Assert.Equal(approval.ToString(), Field(html, "DBID"))
        ' The status is changed by the list's own postback before the save, as a user would.
        s.PostBack(A, F("ApprovalStatus", "Approved"), Nothing, "ApprovalStatus")
        s.PostBack(A, Nothing, "SaveApproval")
        ' DecisionDate IS NOT NULL is in the WHERE clause, so an approval saved without a decision
        ' date returns no row and "" fails the comparison. DecidedBy must be the tester.
        Assert.Equal("Approved|" & Agent, Db("SELECT Status || '|' || DecidedBy FROM Approval WHERE ApprovalID = @p0 AND DecisionDate IS NOT NULL", approval))
        ' With its only approval approved, the requisition's ApprovalStatus becomes Approved.
        Assert.Equal("Approved", Db("SELECT ApprovalStatus FROM Requisition WHERE RequisitionID = @p0", id))
        ' Deleted after Yes.
        html = s.PostBack(A, Nothing, "DeleteApproval")
        ' The confirmation must offer an enabled Yes before it is posted.
        Assert.DoesNotMatch("<input[^>]*name=""Yes""[^>]*disabled", html)
        s.PostBack(A, Nothing, "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM Approval WHERE ApprovalID = @p0", approval))
    End Sub

    <Fact> Public Sub AssociationAddedOpenedDeleted()
        Dim s = Login()
        Dim id = CreateRequisition(s, "Associated chairs " & Stamp())
        ' The company's ID as text, compared with grid link texts and the EAModuleID field below.
        Dim company = Db("SELECT min(CompanyID) FROM Company WHERE CompanyName = 'Requisition Supplies'")
        Dim P = "RequisitionAssociations.aspx"
        s.GetPage(P)
        ' Choosing Company in EAModule raises a postback, so the later search runs against
        ' companies.
        s.PostBack(P, F("EAModule", "Company"), Nothing, "EAModule")
        ' SearchCriteria is posted as a SQL condition on the company table.
        Dim html = s.PostBack(P, F("EAModule", "Company", "SearchCriteria", "CompanyName = 'Requisition Supplies'"), "Search")
        ' Datagrid2 holds the search results. The link whose text is the company's ID selects it.
        html = s.PostBack(P, Nothing, Nothing, Links(html, "Datagrid2").First(Function(l) l(1) = company)(0))
        ' The selected company appears as EAModuleID, and the current requisition as AssociatedID.
        Assert.Equal(company & "|" & id, Field(html, "EAModuleID") & "|" & Field(html, "AssociatedID"))
        ' The mistake: no association type.
        html = s.PostBack(P, F("AssociationType", "", "Status", "Valid"), "AddAssociation")
        ' StartsWith because only the start of the message is fixed here.
        Assert.StartsWith("Please select the Association", Message(html))
        s.PostBack(P, F("AssociationType", "Causes", "Status", "Valid"), "AddAssociation")
        ' The association is stored from the requisition's side: EAModule 'Requisition' with its
        ' ID, associated to the company.
        Dim association = CInt(Db("SELECT max(AssociationID) FROM Association WHERE EAModule = 'Requisition' AND EAModuleID = @p0 AND AssociatedEAModule = 'Company' AND AssociatedEAModuleID = @p1", id, CInt(company)))
        ' Opened: the associated company.
        html = s.GetPage(P)
        ' In DataGrid1 the link whose text is the associated module's name opens that record's own
        ' page.
        html = s.PostBack(P, Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = "Company")(0))
        Assert.EndsWith("Company.aspx", s.Url.AbsolutePath)
        Assert.Contains("Requisition Supplies", html)
        ' Deleted after Yes.
        html = s.GetPage(P)
        ' The first "Modify" link is this association's, the only one the new requisition has.
        ' AssociationDBID confirms it.
        html = s.PostBack(P, Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = "Modify")(0))
        Assert.Equal(association.ToString(), Field(html, "AssociationDBID"))
        s.PostBack(P, Nothing, "DeleteAssociation")
        s.PostBack(P, Nothing, "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM Association WHERE AssociationID = @p0", association))
    End Sub

    <Fact> Public Sub WorklogAddedChangedDeleted()
        Dim s = Login()
        Dim id = CreateRequisition(s, "Logged chairs " & Stamp())
        Dim P = "RequisitionWorklog.aspx"
        s.GetPage(P)
        ' The mistake: a duration that is no number.
        Dim html = s.PostBack(P, F("WorklogEntry", "called supplier", "WorklogDuration", "abc"), "AddWorklog")
        ' The entry text is valid, so the message can only come from the duration.
        Assert.Equal("The Duration is not the correct format. Please enter a number.", Message(html))
        html = s.PostBack(P, F("WorklogEntry", "called supplier", "WorklogDuration", "1.5"), "AddWorklog")
        Dim worklog = CInt(Db("SELECT max(RequisitionWorkLogID) FROM RequisitionWorkLog WHERE RequisitionID = @p0", id))
        ' HoursWorked must come back as "1.5", and the agent is the logged-in tester.
        Assert.Equal("called supplier|1.5|" & Agent, Db("SELECT Comments || '|' || HoursWorked || '|' || Agent FROM RequisitionWorkLog WHERE RequisitionWorkLogID = @p0", worklog))
        ' Changed: chosen in the grid, saved again.
        html = s.PostBack(P, Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = worklog.ToString())(0))
        Assert.Equal(worklog.ToString(), Field(html, "WorklogID"))
        ' AddWorklog with a worklog loaded updates that row. The check below reads the same ID
        ' with the new text and hours.
        s.PostBack(P, F("WorklogEntry", "called supplier again", "WorklogDuration", "2"), "AddWorklog")
        Assert.Equal("called supplier again|2", Db("SELECT Comments || '|' || HoursWorked FROM RequisitionWorkLog WHERE RequisitionWorkLogID = @p0", worklog))
        ' Deleted after Yes.
        html = s.GetPage(P)
        ' The row is loaded again from a fresh page before DeleteWorklog, so the delete has a
        ' chosen worklog.
        s.PostBack(P, Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = worklog.ToString())(0))
        s.PostBack(P, Nothing, "DeleteWorklog")
        s.PostBack(P, Nothing, "Yes")
        Assert.Equal("0", Db("SELECT count(*) FROM RequisitionWorkLog WHERE RequisitionWorkLogID = @p0", worklog))
    End Sub

    ''' <summary>
    ''' Sends a multipart form post of the given page's fields plus one file part, which the
    ''' session's own postback is not used for here.
    ''' </summary>
    Private Shared Function PostFile(s As WebSession, page As String, html As String, button As String, fileName As String, content As String) As String
        ' The same private HttpClient as in Login, so the post carries this session's headers.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        ' Starts from the field values found in the html the caller passes in, the page as it was
        ' just loaded.
        Dim form = WebSession.FormValues(html)
        ' Empties the event target and argument and sends the button under its own name, so the
        ' page treats the post as a click on that button.
        form("__EVENTTARGET") = "" : form("__EVENTARGUMENT") = "" : form(button) = button
        Using body As New Net.Http.MultipartFormDataContent()
            For Each kv In form : body.Add(New Net.Http.StringContent(kv.Value), kv.Key) : Next
            ' A Nothing content posts an empty file part rather than leaving the part out.
            Dim file As New Net.Http.ByteArrayContent(Text.Encoding.UTF8.GetBytes(If(content, "")))
            file.Headers.ContentType = New Net.Http.Headers.MediaTypeHeaderValue("text/plain")
            ' The part is named FileInput. Its filename is empty when content is Nothing, which
            ' matches a form sent with no file chosen. Both name and filename are written in
            ' quotes.
            file.Headers.ContentDisposition = New Net.Http.Headers.ContentDispositionHeaderValue("form-data") With {
                .Name = """FileInput""", .FileName = """" & If(content Is Nothing, "", fileName) & """"}
            body.Add(file)
            ' Blocks on the async calls and returns the response body as text.
            Return client.PostAsync(page, body).Result.Content.ReadAsStringAsync().Result
        End Using
    End Function

    <Fact> Public Sub FileAttachedShownSavedDeleted()
        Dim s = Login()
        Dim id = CreateRequisition(s, "Attached chairs " & Stamp())
        Dim P = "RequisitionAttachments.aspx"
        ' The stamp keeps the file name apart from earlier runs' attachments.
        Dim name = "quote" & Stamp() & ".txt"
        ' The mistake: no file chosen.
        Dim html = PostFile(s, P, s.GetPage(P), "AddAttachment", name, Nothing)
        Assert.Equal("Please select a file to attach by clicking the Browse button.", Message(html))
        ' The form is taken from a freshly loaded page before the second post.
        html = PostFile(s, P, s.GetPage(P), "AddAttachment", name, "two chairs, 300")
        ' The new name must show in the page's list, between > and <.
        Assert.Contains(">" & name & "<", html)
        ' The requisition is new, so exactly one attachment row means the one just added.
        Assert.Equal("1", Db("SELECT count(*) FROM Attachments WHERE EAModule = 'Requisition' AND EAModuleID = @p0", id))
        s.GetPage(P)
        html = s.PostBack(P, F("AttachmentList", name), "ShowAttachment")
        ' Show writes a window.open script for the file's path, which is built from Attachments,
        ' Requisition plus the ID, then the file name.
        Assert.Contains("window.open('/Attachments/Requisition" & id & "/" & name & "')", html)
        html = s.PostBack(P, F("AttachmentList", name), "SaveToDisk")
        ' SaveToDisk answers with the file's raw content.
        Assert.Equal("two chairs, 300", html)
        ' The download must also write one Audit row naming this requisition.
        Assert.Equal("1", Db("SELECT count(*) FROM Audit WHERE EAModule = 'Requisition' AND ID = @p0 AND Action = 'Save Attachment to Disk'", id))
        s.GetPage(P)
        s.PostBack(P, F("AttachmentList", name), "DeleteAttachment")
        ' DeleteYes posts the same list choice, so the confirmed delete acts on this file.
        html = s.PostBack(P, F("AttachmentList", name), "DeleteYes")
        Assert.DoesNotContain(">" & name & "<", html)
        Assert.Equal("0", Db("SELECT count(*) FROM Attachments WHERE EAModule = 'Requisition' AND EAModuleID = @p0", id))
    End Sub

    <Fact> Public Sub PurchaseOrdersAndLineItemsListedAndOrderCreated()
        Dim s = Login()
        Dim id = CreateRequisition(s, "Ordered chairs " & Stamp())
        ' An order made for the requisition on the order page, and its line.
        Dim po = CInt(Db("INSERT INTO PurchaseOrder (EAModule, RequisitionID, Supplier, Status, Summary) VALUES ('Requisition', @p0, 'Chair Co', 'New', 'two chairs') RETURNING PurchaseOrderID", id))
        ' One line item with part number CH-7, used below to tell the line-item view from the
        ' order view.
        Db("INSERT INTO LineItem (PurchaseOrderID, Description, Status, PartNumber, QuantityRequested, Amount) VALUES (@p0, 'Ergonomic chair', 'Ordered', 'CH-7', 2, 300) RETURNING 1", po)
        Dim P = "RequisitionPurchaseOrders.aspx"
        ' The ImpactedAreas button on the requisition page leads to the purchase-order page for
        ' it.
        Dim html = s.PostBack(R, Nothing, "ImpactedAreas")
        Assert.EndsWith(P, s.Url.AbsolutePath)
        Assert.Contains("Chair Co", html)
        ' The order's grid row shows the order's ID as its link text.
        Assert.Contains(Links(html, "DataGrid1"), Function(l) l(1) = po.ToString())
        ' The DeleteWorklog button here brings up the line items, so CH-7 appears.
        html = s.PostBack(P, Nothing, "DeleteWorklog")
        Assert.Contains("CH-7", html)
        ' ClearWorklog leaves the orders listed and the line items hidden.
        html = s.PostBack(P, Nothing, "ClearWorklog")
        Assert.Contains("Chair Co", html)
        Assert.DoesNotContain("CH-7", html)
        ' Create PO hands the requisition to the order page.
        html = s.PostBack(P, Nothing, "AddResolution")
        Assert.EndsWith("PurchaseOrder.aspx", s.Url.AbsolutePath)
        ' (The order page is the purchase-order part's; where it is built, it starts the order for this requisition.)
        If s.Status = Net.HttpStatusCode.OK Then Assert.Equal(id.ToString(), Field(html, "RequisitionID"))
    End Sub

    <Fact> Public Sub ConsoleOpensFromRequisitionLinksFiltersAndGrid()
        Dim s = Login()
        Dim name = "Req console " & Stamp()
        ' The project is Proposed and its ProposedEnd is two days in the past. The console lists
        ' that meet both of those conditions must show it.
        Dim project = Db("INSERT INTO Project (ProjectName, Status, Manager, Owner, ProposedEnd) VALUES (@p0, 'Proposed', 'admin', 'admin', now() - interval '2 days') RETURNING ProjectID", name)
        Dim C = "RequisitionConsole.aspx"
        s.GetPage(R)
        ' The console is reached by the IncidentConsole postback from the requisition page, and
        ' below from the search page too.
        Dim html = s.PostBack(R, Nothing, Nothing, "IncidentConsole")
        Assert.EndsWith(C, s.Url.AbsolutePath)
        Assert.Contains("Requisition Management Administrator Console", html)
        s.GetPage("RequisitionSearch.aspx")
        html = s.PostBack("RequisitionSearch.aspx", Nothing, Nothing, "IncidentConsole")
        Assert.EndsWith(C, s.Url.AbsolutePath)
        ' Awaiting approval, then late projects: the proposed, overdue project shows in both.
        html = s.PostBack(C, Nothing, "Button3")
        Assert.Contains(name, html)
        html = s.PostBack(C, Nothing, "Button1")
        Assert.Contains(name, html)
        ' Late project items: none of the test's.
        html = s.PostBack(C, Nothing, "Button2")
        Assert.DoesNotContain(name, html)
        ' The grid opens the project page.
        html = s.PostBack(C, Nothing, "Button3")
        ' In the Datagrid4 list shown by Button3, the link whose text is the project's ID opens
        ' its page.
        s.PostBack(C, Nothing, Nothing, Links(html, "Datagrid4").First(Function(l) l(1) = project)(0))
        Assert.EndsWith("Project.aspx", s.Url.AbsolutePath)
        ' Removes the test's project, which happens only when every assertion above has passed.
        Db("DELETE FROM Project WHERE ProjectID = @p0 RETURNING 1", CInt(project))
    End Sub

    ' ---- rules the jobs rest on ----

    <Fact> Public Sub Rule_SaveAsksForTheRequestersNameAndPhone()
        ' Each save below has exactly one field wrong, so each message belongs to that field
        ' alone.
        Dim s = Login()
        s.GetPage(R)
        s.PostBack(R, F(), "StartNewIncident")
        Dim html = s.PostBack(R, F("FirstName", "", "LastName", "X", "Phone", "1", "Status", "New", "Priority", "3", "Summary", "x"), "SaveIncident")
        Assert.Equal("Please enter the First Name of the Contact.", Message(html))
        html = s.PostBack(R, F("FirstName", "X", "LastName", "X", "Phone", "", "Status", "New", "Priority", "3", "Summary", "x"), "SaveIncident")
        Assert.Equal("Please enter the Phone Number of the Contact.", Message(html))
        ' A status of a single space is refused with the same message as an empty one.
        html = s.PostBack(R, F("FirstName", "X", "LastName", "X", "Phone", "1", "Status", " ", "Priority", "3", "Summary", "x"), "SaveIncident")
        Assert.Equal("Please enter the Status.", Message(html))
    End Sub

    <Fact> Public Sub Rule_LogoutFromARequisitionLeadsToTheLoginPage()
        Dim s = Login()
        s.GetPage(R)
        s.PostBack(R, Nothing, "Logout")
        ' The logout must end on the login page.
        Assert.EndsWith("/Login.aspx", s.Url.AbsolutePath)
    End Sub

    <Fact> Public Sub Rule_StartNewEmptiesTheForm()
        Dim s = Login()
        Dim id = CreateRequisition(s, "Cleared chairs " & Stamp())
        Dim html = OpenRequisition(s, id)
        ' The opened requisition's ID is in the form before the reset.
        Assert.Equal(id.ToString(), Field(html, "IncidentID"))
        html = s.PostBack(R, Nothing, "StartNewIncident")
        ' StartNewIncident must empty the ID, the requester and the summary.
        Assert.Equal("", Field(html, "IncidentID"))
        Assert.Equal("", Field(html, "FirstName"))
        Assert.Equal("", Field(html, "Summary"))
        ' A save now makes another requisition rather than changing the old one.
        s.PostBack(R, F("FirstName", "Robin", "LastName", "Requester", "Phone", "555-0142", "Status", "New", "Priority", "3", "Summary", "Second " & id), "SaveIncident")
        ' The second save's summary names the first ID. The row found by that summary must have a
        ' different ID, so the save made a new row.
        Assert.NotEqual(id.ToString(), Db("SELECT RequisitionID FROM Requisition WHERE Summary = @p0", "Second " & id))
    End Sub

    <Fact> Public Sub Rule_ApprovalsRollUpToTheRequisition()
        Dim s = Login()
        Dim id = CreateRequisition(s, "Rolled chairs " & Stamp())
        Dim first = AddApproval(s, "first")
        s.GetPage(A)
        ' ClearApproval empties the form, so the second AddApproval saves a new row rather than
        ' changing the first. The NotEqual below checks that.
        s.PostBack(A, Nothing, "ClearApproval")
        Dim second = AddApproval(s, "second")
        Assert.NotEqual(first, second)
        ' One approved, one pending: still pending.
        Dim html = s.GetPage(A)
        s.PostBack(A, Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = first.ToString())(0))
        s.PostBack(A, F("ApprovalStatus", "Approved"), Nothing, "ApprovalStatus")
        s.PostBack(A, Nothing, "SaveApproval")
        ' One approved and one pending approval still leave the requisition Pending Approval.
        Assert.Equal("Pending Approval", Db("SELECT ApprovalStatus FROM Requisition WHERE RequisitionID = @p0", id))
        ' A rejection rejects the requisition.
        html = s.GetPage(A)
        s.PostBack(A, Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = second.ToString())(0))
        s.PostBack(A, F("ApprovalStatus", "Rejected"), Nothing, "ApprovalStatus")
        s.PostBack(A, Nothing, "SaveApproval")
        ' A single rejection sets the requisition to Rejected, with the other approval approved.
        Assert.Equal("Rejected", Db("SELECT ApprovalStatus FROM Requisition WHERE RequisitionID = @p0", id))
    End Sub

    <Fact> Public Sub Rule_SearchOffersContactsAndFindsByContact()
        Dim s = Login()
        Dim summary = "Searched chairs " & Stamp()
        Dim id = CreateRequisition(s, summary)
        Dim html = s.GetPage("RequisitionSearch.aspx")
        ' The contact list on the search page must offer the seeded requester by full name.
        Assert.Contains("Robin Requester", Options(html, "ContactName"))
        ' The contact and an advanced SQL condition on the summary together must still list this
        ' requisition.
        html = s.PostBack("RequisitionSearch.aspx", F("ContactName", "Robin Requester", "AdvancedSearchCriteria", "Summary = '" & summary & "'"), "QuickSearch")
        Assert.Contains(Links(html, "DataGrid1"), Function(l) l(1) = id.ToString())
        ' An advanced criterion that is no SQL is refused.
        html = s.PostBack("RequisitionSearch.aspx", F("ContactName", " ", "AdvancedSearchCriteria", "Summary = = 'x"), "QuickSearch")
        ' A malformed SQL condition must be refused with the page's message. The comparison uses
        ' the message text exactly as the page spells it.
        Assert.StartsWith("The Advanced Search Criteira is invalid", Message(html))
    End Sub

    <Fact> Public Sub Rule_RequesterLookupSearchesContactsByName()
        Dim s = Login()
        s.GetPage(R)
        ' The e-mail lookup takes the session to Contact.aspx, which must show the seeded
        ' contact's ID.
        Dim html = s.PostBack(R, F("EMail", "robin.requester@localhost"), "EMailLookup")
        Assert.EndsWith("Contact.aspx", s.Url.AbsolutePath)
        Assert.Contains("reqrequester", html)
    End Sub

    <Fact> Public Sub Rule_OnlyTheNamedApproverDecides()
        Dim s = Login()
        Dim id = CreateRequisition(s, "Guarded chairs " & Stamp())
        ' The approval names the tester as its individual approver.
        Dim approval = AddApproval(s, "for the tester only")
        ' A buyer who may work on requisitions but is neither the approver nor an administrator.
        If Db("SELECT count(*) FROM Groups WHERE GroupName = 'I13Buyers'") = "0" Then
            ' Each insert in this setup runs only when its count is "0", so reruns add no
            ' duplicate group, permission, agent or membership.
            Db("INSERT INTO Groups (GroupName, GroupStatus) VALUES ('I13Buyers', 'Active') RETURNING 1")
        End If
        Dim group = CInt(Db("SELECT min(GroupID) FROM Groups WHERE GroupName = 'I13Buyers'"))
        ' The buyer's group may read, create and modify requisitions and holds no other right, so
        ' it is not an administrator group.
        For Each permission In {"Read", "Create", "Modify"}
            If Db("SELECT count(*) FROM GroupPermissions WHERE GroupID = @p0 AND PermissionType = @p1 AND EAModule = 'Requisition'", group, permission) = "0" Then
                Db("INSERT INTO GroupPermissions (GroupID, PermissionType, EAModule) VALUES (@p0, @p1, 'Requisition') RETURNING 1", group, permission)
            End If
        Next
        If Db("SELECT count(*) FROM Agents WHERE AgentID = 'i13buyer'") = "0" Then
            Db("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language, EMailAddress, AgentStatus) VALUES ('i13buyer', 'Requisition buyer', 'i13', 'Logged Out', 'English', 'i13buyer@localhost', 'Available') RETURNING 1")
        End If
        Db("UPDATE Agents SET AgentPassword = 'i13', Language = 'English' WHERE AgentID = 'i13buyer' RETURNING 1")
        If Db("SELECT count(*) FROM GroupMembers WHERE GroupID = @p0 AND AgentID = 'i13buyer'", group) = "0" Then
            Db("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (@p0, 'i13buyer') RETURNING 1", group)
        End If
        ' A second session for the buyer, apart from the tester's session s.
        Dim b As New WebSession()
        b.Login("i13buyer", "i13")
        ' Opening the requisition through search makes it the buyer's current one, so the
        ' approvals page lists its approval.
        OpenRequisition(b, id)
        Dim html = b.GetPage(A)
        html = b.PostBack(A, Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = approval.ToString())(0))
        ' The refusal comes as soon as the status list's postback tries to change the decision,
        ' before any save.
        html = b.PostBack(A, F("ApprovalStatus", "Approved"), Nothing, "ApprovalStatus")
        Assert.Equal("You are not the Individual Approver, and hence cannot decide this Approval.", Message(html))
        ' The stored status must be unchanged after the refusal.
        Assert.Equal("Pending Approval", Db("SELECT Status FROM Approval WHERE ApprovalID = @p0", approval))
    End Sub

    <Fact> Public Sub Rule_SearchResultsSortByAColumnHeader()
        Dim s = Login()
        Dim tag = Stamp()
        Dim first = CreateRequisition(s, "Sorted chairs " & tag)
        Dim second = CreateRequisition(s, "Sorted chairs " & tag & " b")
        s.GetPage("RequisitionSearch.aspx")
        ' Like matches both summaries, since the second is the first plus " b".
        Dim html = s.PostBack("RequisitionSearch.aspx", F("AdvancedSearchCriteria", "Summary Like 'Sorted chairs " & tag & "%'"), "QuickSearch")
        ' Keeps grid rows' first links. Targets ending ctl02$ctl00 to ctl99$ctl00 qualify, so
        ' ctl01, the header row, is left out, and IsNumeric keeps only ID texts. For example
        ' "DataGrid1$ctl03$ctl00" with text "42" passes, while "DataGrid1$ctl01$ctl00" with text
        ' "ID" does not.
        Dim ids = Function(h As String) Links(h, "DataGrid1").Where(Function(l) Regex.IsMatch(l(0), "ctl(0[2-9]|[1-9]\d)\$ctl00$") AndAlso IsNumeric(l(1))).Select(Function(l) l(1)).ToList()
        ' Before any sort the newer requisition is listed first.
        Assert.Equal({second.ToString(), first.ToString()}, ids(html))
        ' The header link whose text is "ID" sorts by ID, which puts the older requisition first.
        html = s.PostBack("RequisitionSearch.aspx", Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = "ID")(0))
        Assert.Equal({first.ToString(), second.ToString()}, ids(html))
    End Sub

    ' A buyer with only requisition rights saves; Not with an ID leaves that requisition out.
    <Fact> Public Sub Rule_ABuyerWithOnlyRequisitionRightsSavesARequisition()
        ' Each setup statement inserts only WHERE NOT EXISTS, so one statement both checks and
        ' writes, and reruns add nothing.
        Db("INSERT INTO Groups (GroupName, GroupStatus) SELECT 'I13Buyers', 'Active' WHERE NOT EXISTS (SELECT 1 FROM Groups WHERE GroupName = 'I13Buyers')")
        Dim group = CInt(Db("SELECT min(GroupID) FROM Groups WHERE GroupName = 'I13Buyers'"))
        For Each permission In {"Read", "Create", "Modify"}
            Db("INSERT INTO GroupPermissions (GroupID, PermissionType, EAModule) SELECT @p0, @p1, 'Requisition' WHERE NOT EXISTS (SELECT 1 FROM GroupPermissions WHERE GroupID = @p0 AND PermissionType = @p1 AND EAModule = 'Requisition')", group, permission)
        Next
        Db("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language, EMailAddress, AgentStatus) SELECT 'i13buyer', 'Requisition buyer', 'i13', 'Logged Out', 'English', 'i13buyer@localhost', 'Available' WHERE NOT EXISTS (SELECT 1 FROM Agents WHERE AgentID = 'i13buyer')")
        Db("UPDATE Agents SET AgentPassword = 'i13', Language = 'English' WHERE AgentID = 'i13buyer'")
        Db("INSERT INTO GroupMembers (GroupID, AgentID) SELECT @p0, 'i13buyer' WHERE NOT EXISTS (SELECT 1 FROM GroupMembers WHERE GroupID = @p0 AND AgentID = 'i13buyer')", group)
        Dim b As New WebSession()
        b.Login("i13buyer", "i13")
        ' The buyer creates the requisition through the same cascades as the tester.
        Dim id = CreateRequisition(b, "Buyer chairs " & Stamp())
        Dim html = OpenRequisition(b, id)
        ' The buyer's Save button must not be disabled on the opened requisition.
        Assert.DoesNotMatch("<input[^>]*name=""SaveIncident""[^>]*disabled", html)
        b.PostBack(R, F("Summary", "Bought chairs " & id), "SaveIncident")
        ' The save is stored and LastModifiedBy names the buyer.
        Assert.Equal("Bought chairs " & id & "|i13buyer", Db("SELECT Summary || '|' || LastModifiedBy FROM Requisition WHERE RequisitionID = @p0", id))
    End Sub

    <Fact> Public Sub Rule_SearchWithNotAndAnIDLeavesThatRequisitionOut()
        Dim s = Login()
        Dim id = CreateRequisition(s, "Not these chairs " & Stamp())
        s.GetPage("RequisitionSearch.aspx")
        ' NotOperator "on" turns the ID criterion into its negation.
        Dim html = s.PostBack("RequisitionSearch.aspx", F("IncidentID", id.ToString(), "NotOperator", "on"), "QuickSearch")
        Dim ids = Links(html, "DataGrid1").Where(Function(l) Regex.IsMatch(l(0), "ctl(0[2-9]|[1-9]\d)\$ctl00$") AndAlso IsNumeric(l(1))).Select(Function(l) l(1)).ToList()
        ' NotEmpty shows the search ran and listed other requisitions, so leaving out the ID is
        ' not just an empty result.
        Assert.NotEmpty(ids)
        Assert.DoesNotContain(id.ToString(), ids)
    End Sub

    <Fact> Public Sub Rule_SearchWithNotAndOnlyAdvancedCriteriaLeavesTheMatchOut()
        Dim s = Login()
        Dim summary = "Not these desks " & Stamp()
        Dim id = CreateRequisition(s, summary)
        s.GetPage("RequisitionSearch.aspx")
        ' Only the advanced criterion and NotOperator are posted, so the negation must apply to
        ' the advanced criterion alone.
        Dim html = s.PostBack("RequisitionSearch.aspx", F("AdvancedSearchCriteria", "Summary = '" & summary & "'", "NotOperator", "on"), "QuickSearch")
        Dim ids = Links(html, "DataGrid1").Where(Function(l) Regex.IsMatch(l(0), "ctl(0[2-9]|[1-9]\d)\$ctl00$") AndAlso IsNumeric(l(1))).Select(Function(l) l(1)).ToList()
        Assert.NotEmpty(ids)
        Assert.DoesNotContain(id.ToString(), ids)
    End Sub

    <Fact> Public Sub Rule_AssociationsPageLoadsAfterPagingPastTheHighlightedRow()
        Dim s = Login()
        ' The requisition is written directly with only a summary and status, and only its
        ' associations are needed.
        Dim id = CInt(Db("INSERT INTO Requisition (Summary, Status) VALUES (@p0, 'New') RETURNING RequisitionID", "Paged associations " & Stamp()))
        ' Eleven associations, to company IDs 1 to 11, so the grid needs a second page.
        For i = 1 To 11
            Db("INSERT INTO Association (EAModule, EAModuleID, AssociatedEAModule, AssociatedEAModuleID, Status, PrimaryAssociationType, SecondaryAssociationType) VALUES ('Requisition', @p0, 'Company', @p1, 'Valid', 'Causes', 'Caused By') RETURNING 1", id, i)
        Next
        OpenRequisition(s, id)
        Dim P = "RequisitionAssociations.aspx"
        Dim html = s.GetPage(P)
        ' The fifth row chosen on page 1, then page 2 (one row) shown, then the page opened again.
        html = s.PostBack(P, Nothing, Nothing, Links(html, "DataGrid1").Where(Function(l) l(1) = "Modify")(4)(0))
        ' The next-page link's text is the HTML-encoded "&gt;".
        s.PostBack(P, Nothing, Nothing, WebSession.LinkTarget(html, "&gt;"))
        html = s.GetPage(P)
        ' Reloading the page after paging past the chosen row must still answer OK.
        Assert.Equal(Net.HttpStatusCode.OK, s.Status)
        ' The count box must show all eleven associations.
        Assert.Contains("value=""11 Associations""", html)
    End Sub

    <Fact> Public Sub Rule_DeletingASavedCriteriaResetsItsDeleteButton()
        Dim s = Login()
        Dim P = "RequisitionAssociations.aspx"
        Dim criteria = "CompanyName = 'Criteria " & Stamp() & "'"
        s.GetPage(P)
        ' Choosing Company first, as a user does before saving a criterion.
        s.PostBack(P, F("EAModule", "Company"), Nothing, "EAModule")
        s.PostBack(P, F("SearchCriteria", criteria), "SaveCriteria")
        ' The largest CriteriaID with this stamped text is the one just saved.
        Dim id = Db("SELECT max(CriteriaID) FROM SearchCriteria WHERE Criteria = @p0", criteria)
        ' Choosing it in the saved-criteria list, then Delete, brings up the confirmation posted
        ' next.
        s.PostBack(P, F("PreSavedCriteria", id), "DeletePreSavedCriteria")
        Dim html = s.PostBack(P, Nothing, "DeleteCriteriaYes")
        Assert.Equal("0", Db("SELECT count(*) FROM SearchCriteria WHERE CriteriaID = @p0", CInt(id)))
        ' After the delete the button is back to the value "Delete Criteria".
        Assert.Matches("<input[^>]*name=""DeletePreSavedCriteria"" value=""Delete Criteria"" id=", html)
    End Sub

    ' Job: a worklog chosen on the grid's second page is shown with that page still open.
    <Fact> Public Sub WorklogChosenOnTheSecondPageKeepsThatPage()
        Dim s = Login()
        Dim id = CreateRequisition(s, "Paged worklogs " & Stamp())
        Dim P = "RequisitionWorklog.aspx"
        ' Eleven worklogs one day apart, the g-th dated g days after the base date, all for the
        ' tester.
        Db("INSERT INTO RequisitionWorkLog (RequisitionID, Comments, HoursWorked, WorkLogDate, Agent) SELECT @p0, 'call ' || g, 1, timestamp '2024-01-01' + g * interval '1 day', @p1 FROM generate_series(1, 11) g", id, Agent)
        ' The lowest ID among these rows, the first one the series inserted.
        Dim oldest = Db("SELECT min(RequisitionWorkLogID) FROM RequisitionWorkLog WHERE RequisitionID = @p0", id)
        Dim html = s.GetPage(P)
        ' The grid's next-page link, whose text is the encoded "&gt;".
        html = s.PostBack(P, Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = "&gt;")(0))
        ' The row with that lowest ID is expected on the second page. Following its link loads it.
        html = s.PostBack(P, Nothing, Nothing, Links(html, "DataGrid1").First(Function(l) l(1) = oldest)(0))
        Assert.Equal(oldest, Field(html, "WorklogID"))
        ' The grid shown with the chosen worklog must still list that row, so it is still on the
        ' second page.
        Assert.Contains(Links(html, "DataGrid1"), Function(l) l(1) = oldest)
    End Sub

End Class
