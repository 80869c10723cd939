Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Service requests: templates, the request form, the console, search, worklog and attachments.</summary>
Public Class ServiceRequestTests
    ''' <summary>
    ''' Builds a form-field map from alternating name and value arguments, so Fields("A", "1", "B",
    ''' "2") gives A=1 and B=2. A repeated name keeps its last value, since the indexer overwrites
    ''' it. No arguments give an empty map. An odd count makes pairs(i + 1) index past the end and
    ''' throw.
    ''' </summary>
    Private Shared Function Fields(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 1 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    ''' <summary>
    ''' Each call logs in afresh and returns its own session. SignIn retries until the path ends
    ''' with "/Console.aspx", the page an admin lands on.
    ''' </summary>
    Private Shared Function Admin() As WebSession
        Return SignIn("admin", "admin", "/Console.aspx")
    End Function

    ''' <summary>A new contact in the Service Requesters group, signed in (lands on the service request console).</summary>
    Private Shared Function NewContact(ByRef id As String) As WebSession
        ' "src" plus the first 8 of the GUID's 32 hex digits gives an 11-character ID such as
        ' "src1a2b3c4d". The ID is fresh on every call, so contacts made by different tests or
        ' runs never share a login, and "latest request of this contact" queries see only this
        ' test's rows.
        id = "src" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' DbScalar is used here only for its insert; its result is dropped. The password 'pw'
        ' stored here must match the one passed to SignIn below.
        WebSession.DbScalar("insert into Contact (ContactID, ContactPassword, FirstName, LastName, EMail, Phone, CompanyName) values (@p0, 'pw', 'Pat', 'Requester', 'pat@example.test', '555-0111', 'Acme')", id)
        ' This insert-select adds a row only if a group named 'Service Requesters' exists. Without
        ' that membership the contact would not land on the service request console, and SignIn
        ' would return a session on some other page.
        WebSession.DbScalar("insert into GroupMembers (GroupID, AgentID) select GroupID, @p0 from Groups where GroupName = 'Service Requesters'", id)
        ' The expected home is the console. Tests that go on to pick templates rely on landing
        ' there.
        Return SignIn(id, "pw", "/ServiceRequestConsole.aspx")
    End Function

    ''' <summary>
    ''' Signs in, again up to twice when the login post fails on Mono with "Unable to reset abort because no
    ''' abort was requested" (an intermittent 500 of the redirect that ends the login; the session is then
    ''' left without its language).
    ''' </summary>
    Private Shared Function SignIn(id As String, password As String, home As String) As WebSession
        ' Stays Nothing only if the loop never runs. With three attempts it always holds the last
        ' session tried.
        Dim s As WebSession = Nothing
        ' Each attempt uses a brand-new WebSession, so a login that failed halfway leaves no
        ' cookies behind for the next try.
        For attempt = 1 To 3
            s = New WebSession()
            s.Login(id, password)
            ' Only the path is compared, so a query string on the landing URL does not matter. If
            ' all three attempts miss, the third session is still returned, and the caller's own
            ' URL assertion reports the failure.
            If s.Url.AbsolutePath.EndsWith(home) Then Exit For
        Next
        Return s
    End Function

    ''' <summary>Makes a template of the given type ("Incident", "Change", "Requisition") with custom fields; returns its (negative) ID.</summary>
    Private Shared Function MakeTemplate(s As WebSession, type As String, summary As String, ParamArray customFields() As String) As Integer
        ' The form page is loaded before any postback to it, as every test here does before
        ' posting to a page.
        s.GetPage("PreDefinedServiceRequest.aspx")
        s.PostBack("PreDefinedServiceRequest.aspx", Nothing, "StartNewIncident")
        If type <> "Incident" Then
            ' Incident is the form's default type, so only the other two switch the RequestType
            ' radio list. The suffix is the item index: "Change" gives "RequestType$1", and any
            ' other type, in practice "Requisition", gives "RequestType$2".
            s.PostBack("PreDefinedServiceRequest.aspx", Fields("RequestType", type), Nothing, "RequestType$" & If(type = "Change", "1", "2"))
        End If
        ' Saving the summary creates the template row. The custom fields that follow are attached
        ' to the template left on the form by this save.
        s.PostBack("PreDefinedServiceRequest.aspx", Fields("Summary", summary), "SaveIncident")
        ' customFields holds name/value pairs, so MakeTemplate(s, "Incident", "x", "Size", "",
        ' "Colour", "Red") saves two fields. An odd count throws on customFields(i + 1).
        For i = 0 To customFields.Length - 1 Step 2
            s.PostBack("PreDefinedServiceRequest.aspx", Fields("RequestField", customFields(i), "RequestFieldValue", customFields(i + 1)), "SaveAttribute")
        Next
        ' The type name is put into the SQL text as both table and column prefix, e.g. "select
        ' ChangeID from Change where ...". Only the three type names fit. Templates have negative
        ' IDs, so "< 0" keeps real requests that share the summary out of the lookup. Tests add a
        ' random tag to every summary so that one template matches.
        Return CInt(WebSession.DbScalar("select " & type & "ID from " & type & " where Summary = @p0 and " & type & "ID < 0", summary))
    End Function

    ' Test templates are removed again: the template list a contact sees is paged.
    Private Shared Sub DropTemplate(type As String, id As Integer)
        ' Custom fields go first, keyed by the template's ID, and then the template row itself.
        ' Either way, the template and its fields are gone once both statements run.
        WebSession.DbScalar("delete from Attribute where EAModuleID = @p0", id)
        WebSession.DbScalar("delete from " & type & " where " & type & "ID = @p0", id)
    End Sub

    ''' <summary>
    ''' Counts only fields whose EAModule equals the given type, so this count can check that a
    ''' delete took a template's fields with it.
    ''' </summary>
    Private Shared Function CustomFieldCount(type As String, id As Integer) As Long
        Return CLng(WebSession.DbScalar("select count(*) from Attribute where EAModule = @p0 and EAModuleID = @p1", type, id))
    End Function

    ''' <summary>Files an incident request from a new template as a new contact; returns the contact's session, ID and the request's ID.</summary>
    Private Shared Function FileRequest(summary As String, ByRef contact As String, ByRef incident As Integer) As WebSession
        ' The template has one empty custom field, so the request form asks for exactly one value
        ' before FinishRequest is accepted.
        Dim template = MakeTemplate(Admin(), "Incident", summary, "Laptop model", "")
        Dim c = NewContact(contact)
        ' PickTemplate asserts that the request form is open. The single field value is then
        ' posted straight with FinishRequest.
        PickTemplate(c, summary)
        c.PostBack("ServiceRequest.aspx", Fields("RequestFieldValue", "ThinkPad"), "FinishRequest")
        ' The template is dropped as soon as the request is filed. The checks that follow show the
        ' filed request keeps its own summary and field values after the template is gone.
        DropTemplate("Incident", template)
        ' The contact was created just above and has filed only this request, so the highest
        ' IncidentID for it is this request.
        incident = CInt(WebSession.DbScalar("select max(IncidentID) from Incident where ContactID = @p0", contact))
        Return c
    End Function

    ''' <summary>
    ''' Starts a request from the template showing summary on SelectServiceRequest. The list is rebound on the
    ''' click, so a template another test adds meanwhile can shift the rows: then it is picked again.
    ''' </summary>
    Private Shared Function PickTemplate(c As WebSession, summary As String) As String
        ' Holds the last response, so the method can return the request form's markup to callers
        ' that check its fields.
        Dim html As String = ""
        For attempt = 1 To 3
            html = c.GetPage("SelectServiceRequest.aspx")
            Assert.Contains(summary, html)
            ' Finds the grid row that holds the summary. "(?:(?!</tr>).)*" consumes any text that
            ' is not a row end, and Singleline lets "." cross line breaks. A match can therefore
            ' start only at the <tr> of the same row as the summary, because earlier rows end
            ' before reaching it.
            Dim row = Regex.Match(html, "<tr[^>]*>(?:(?!</tr>).)*" & Regex.Escape(summary), RegexOptions.Singleline).Value
            ' The row's first __doPostBack call carries its target between HTML-encoded quotes
            ' (&#39;). "[^&]+" captures up to the closing quote. If the row has no such link, the
            ' target is empty and the postback selects nothing.
            html = c.PostBack("SelectServiceRequest.aspx", Nothing, Nothing, Regex.Match(row, "__doPostBack\(&#39;([^&]+)&#39;").Groups(1).Value)
            ' Success means the opened form shows the summary, either as element text or as an
            ' input's value. If the shifted list opened a different template, the loop reloads the
            ' list and tries again, up to three times.
            If html.Contains(">" & summary & "<") Or html.Contains("value=""" & summary & """") Then Exit For
        Next
        Assert.EndsWith("/ServiceRequest.aspx", c.Url.AbsolutePath)
        Return html
    End Function

    ''' <summary>Opens a request from the console's grid.</summary>
    Private Shared Function OpenFromConsole(c As WebSession, id As Integer) As String
        ' The console is loaded first so LinkTarget can find the link whose text is the request
        ' ID. The request must be listed on the console's first page for this to work.
        Dim html = c.GetPage("ServiceRequestConsole.aspx")
        Return c.PostBack("ServiceRequestConsole.aspx", Nothing, Nothing, WebSession.LinkTarget(html, CStr(id)))
    End Function

    <Fact> Public Sub TemplatesAreMadeFoundAndDeleted()
        Dim s = Admin()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        ' Makes a template with two fields, "Laptop model" empty and "Docking station" set to
        ' "No". The tag keeps the summary unique across runs.
        Dim incident = MakeTemplate(s, "Incident", "New laptop " & tag, "Laptop model", "", "Docking station", "No")
        Assert.True(incident < 0)
        ' A template filed from the template page is marked with Inbound = 'ServiceRequest', which
        ' the assertion pins down.
        Assert.Equal("ServiceRequest", CStr(WebSession.DbScalar("select Inbound from Incident where IncidentID = @p0", incident)))
        ' Both name/value pairs became Attribute rows of this template.
        Assert.Equal(2L, CustomFieldCount("Incident", incident))

        ' A custom field needs a name.
        Dim html = s.PostBack("PreDefinedServiceRequest.aspx", Fields("RequestField", "", "RequestFieldValue", "x"), "SaveAttribute")
        ' Refused by name alone: the value "x" was supplied, so the empty field name is what the
        ' message reports.
        Assert.Contains("Please specify a Service Request field.", html)

        ' With the template's group cleared, the assignee list checked further down has no group
        ' to narrow it.
        WebSession.DbScalar("update Incident set AssignedToGroup = null where IncidentID = @p0", incident)
        ' The template search: a mistaken ID is refused, the right one finds the template. (The ID search spans
        ' incident, change and requisition templates, whose numbers coincide on a fresh database, so the
        ' change and requisition templates are made after it.)
        s.GetPage("PreDefinedServiceRequestSearch.aspx")
        ' A non-numeric ID is refused with a message instead of running the search.
        html = s.PostBack("PreDefinedServiceRequestSearch.aspx", Fields("IncidentID", "abc"), "QuickSearch")
        Assert.Contains("The IncidentID must be Numeric.", html)
        ' The search takes the ID as a positive number: a template stored as -12 is searched for
        ' as "12".
        html = s.PostBack("PreDefinedServiceRequestSearch.aspx", Fields("IncidentID", CStr(-incident)), "QuickSearch")
        ' "Displaying 1-n of m" appears only when the grid has rows, so this proves the negated ID
        ' found something.
        Assert.Matches("Displaying 1-\d+ of \d+", html)
        ' Sorted by a column header, the results still come back, and so does the same search run again.
        For Each header In {"Type", "ID", "Tier 2", "Tier 3", "Tier 4"}
            ' The header link's target is read from the previous search's page, which is why html
            ' is refreshed inside the loop.
            s.PostBack("PreDefinedServiceRequestSearch.aspx", Nothing, Nothing, WebSession.LinkTarget(html, header))
            html = s.PostBack("PreDefinedServiceRequestSearch.aspx", Fields("IncidentID", CStr(-incident)), "QuickSearch")
            Assert.Contains("New laptop " & tag, html)
        Next
        ' Clicking the template's row in the results opens it on the template form.
        html = s.PostBack("PreDefinedServiceRequestSearch.aspx", Nothing, Nothing, WebSession.RowLinkTarget(html, "New laptop " & tag))
        Assert.EndsWith("/PreDefinedServiceRequest.aspx", s.Url.AbsolutePath)
        Assert.Contains("New laptop " & tag, html)
        ' With no group an opened template's assignee list still offers every agent (so for a change and a requisition below).
        Assert.Contains(">admin<", Regex.Match(html, "name=""AssignedTo"".*?</select>", RegexOptions.Singleline).Value)

        ' Deleted after the confirmation.
        s.PostBack("PreDefinedServiceRequest.aspx", Nothing, "DeleteIncident")
        s.PostBack("PreDefinedServiceRequest.aspx", Nothing, "YesButton")
        ' The template row and all its custom fields are gone after Yes.
        Assert.Equal(0L, CLng(WebSession.DbScalar("select count(*) from Incident where IncidentID = @p0", incident)))
        Assert.Equal(0L, CustomFieldCount("Incident", incident))
        ' A change's completion text longer than its column is not saved, and the user is told.
        s.PostBack("PreDefinedServiceRequest.aspx", Nothing, "StartNewIncident")
        s.PostBack("PreDefinedServiceRequest.aspx", Fields("RequestType", "Change"), Nothing, "RequestType$1")
        ' "MsgBox" in the response shows that a message box was sent back instead of a silent
        ' save. The 101-character resolution is the input being refused.
        Assert.Contains("MsgBox", s.PostBack("PreDefinedServiceRequest.aspx", Fields("Summary", "Rule " & tag, "Resolution", New String("r"c, 101)), "SaveIncident"))
        ' MakeTemplate starts its own new form, so the refused change above leaves nothing behind
        ' for this template to inherit.
        Dim change = MakeTemplate(s, "Change", "Firewall rule " & tag, "Port", "")
        WebSession.DbScalar("update Change set AssignedToGroup = null where ChangeID = @p0", change)
        ' The page is reloaded after the group is cleared in the database, so the assignee list
        ' reflects a template with no group.
        Assert.Contains(">admin<", Regex.Match(s.GetPage("PreDefinedServiceRequest.aspx"), "name=""AssignedTo"".*?</select>", RegexOptions.Singleline).Value)
        Dim requisition = MakeTemplate(s, "Requisition", "Office chair " & tag)
        WebSession.DbScalar("update Requisition set AssignedToGroup = null where RequisitionID = @p0", requisition)
        Assert.Contains(">admin<", Regex.Match(s.GetPage("PreDefinedServiceRequest.aspx"), "name=""AssignedTo"".*?</select>", RegexOptions.Singleline).Value)
        ' VB's And evaluates both comparisons, so both IDs are checked together.
        Assert.True(change < 0 And requisition < 0)
        ' The change got one field and the requisition none, so only the change's count is
        ' checked.
        Assert.Equal(1L, CustomFieldCount("Change", change))
        ' Neither template went through the UI delete, so both are removed directly.
        DropTemplate("Change", change)
        DropTemplate("Requisition", requisition)
    End Sub

    <Fact> Public Sub ATemplatesCustomFieldIsPickedAndItsValueChanged()
        Dim s = Admin()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim incident = MakeTemplate(s, "Incident", "Monitor " & tag, "Screen size", "24")
        Dim html = s.GetPage("PreDefinedServiceRequest.aspx")
        ' Clicking the field's row in the template's field grid loads that field into the name and
        ' value boxes.
        html = s.PostBack("PreDefinedServiceRequest.aspx", Nothing, Nothing, WebSession.RowLinkTarget(html, "Screen size"))
        ' Saving with an existing field's name changes that field's value instead of adding a
        ' second row or reporting a duplicate.
        html = s.PostBack("PreDefinedServiceRequest.aspx", Fields("RequestField", "Screen size", "RequestFieldValue", "27"), "SaveAttribute")
        Assert.DoesNotContain("This Attribute already exists.", html)
        ' PostgreSQL's || joins count and value into one string, so one query checks both. "1|27"
        ' means exactly one field whose value is now 27.
        Assert.Equal("1|27", CStr(WebSession.DbScalar("select count(*) || '|' || max(AttributeValue) from Attribute where EAModule = 'Incident' and EAModuleID = @p0", incident)))
        DropTemplate("Incident", incident)
    End Sub

    <Fact> Public Sub TheTemplateSearchSavedWithItsBoxComesBackSelected()
        Dim s = Admin()
        s.GetPage("PreDefinedServiceRequestSearch.aspx")
        ' The checkbox makes the search be saved as well as run. Priority 2 is the criterion that
        ' should come back.
        s.PostBack("PreDefinedServiceRequestSearch.aspx", Fields("Priority", "2", "SaveSrchCheckBox", "on"), "QuickSearch")
        Dim html = s.GetPage("PreDefinedServiceRequestSearch.aspx")
        ' Only the Priority list's options are examined, so a "2" anywhere else on the page cannot
        ' satisfy the checks.
        Dim list = Regex.Match(html, "<select[^>]*id=""Priority""[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Assert.Matches("<option selected=""selected"" value=""2"">2</option>", list)
        ' The restored value must be selected on the existing option, not added as a second "2"
        ' option.
        Assert.Single(Regex.Matches(list, ">2</option>"))
    End Sub

    <Fact> Public Sub ARequisitionTemplateListsItsFieldsAndYesDeletesTemplatesWithTheirFields()
        Dim s = Admin()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim change = MakeTemplate(s, "Change", "Server rack " & tag, "Rack unit", "")
        ' Deletes the change template just made, which is still on the form.
        s.PostBack("PreDefinedServiceRequest.aspx", Nothing, "DeleteIncident")
        s.PostBack("PreDefinedServiceRequest.aspx", Nothing, "YesButton")
        Assert.Equal(0L, CLng(WebSession.DbScalar("select count(*) from Change where ChangeID = @p0", change)))
        ' Deleting a change template takes its custom fields with it, not only the row.
        Assert.Equal(0L, CustomFieldCount("Change", change))

        Dim requisition = MakeTemplate(s, "Requisition", "Desk lamp " & tag, "Bulb", "", "Colour", "")
        Dim html = s.GetPage("PreDefinedServiceRequest.aspx")
        Assert.Contains(">Bulb<", html)
        Assert.Contains(">Colour<", html)
        ' Fails if a disabled attribute follows the SaveAttribute control's name in its tag. For a
        ' requisition template the field editor must stay usable.
        Assert.DoesNotMatch("name=""SaveAttribute""[^>]*disabled", html)
        s.PostBack("PreDefinedServiceRequest.aspx", Nothing, "DeleteIncident")
        s.PostBack("PreDefinedServiceRequest.aspx", Nothing, "YesButton")
        Assert.Equal(0L, CLng(WebSession.DbScalar("select count(*) from Requisition where RequisitionID = @p0", requisition)))
        ' A requisition template's fields go with it too.
        Assert.Equal(0L, CustomFieldCount("Requisition", requisition))
    End Sub

    ' Saving a field keeps the form in session; a template opened next from the search must not take it.
    <Fact> Public Sub ATemplateOpenedFromTheSearchKeepsItsOwnSummary()
        Dim s = Admin()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        ' Made first, without fields.
        Dim first = MakeTemplate(s, "Incident", "Headphones " & tag)
        ' Made second, with a field save, so this template's form is what the session holds when
        ' the first one is opened.
        Dim second = MakeTemplate(s, "Incident", "Mouse pad " & tag, "Size", "")
        Try
            s.GetPage("PreDefinedServiceRequestSearch.aspx")
            ' The first template is looked up by its negated ID, as the search expects.
            Dim html = s.PostBack("PreDefinedServiceRequestSearch.aspx", Fields("IncidentID", CStr(-first)), "QuickSearch")
            html = s.PostBack("PreDefinedServiceRequestSearch.aspx", Nothing, Nothing, WebSession.RowLinkTarget(html, "Headphones " & tag))
            ' The opened form shows the first template's own summary, not the one left in session.
            Assert.Contains("value=""Headphones " & tag & """", html)
            ' Saving with no changed fields posts the form as loaded. If it had taken the
            ' session's form, the first template's summary would be overwritten here.
            s.PostBack("PreDefinedServiceRequest.aspx", Nothing, "SaveIncident")
            Assert.Equal("Headphones " & tag, CStr(WebSession.DbScalar("select Summary from Incident where IncidentID = @p0", first)))
        Finally
            ' Both templates are dropped in Finally, so a failed assertion does not leave them in
            ' the paged template list.
            DropTemplate("Incident", first)
            DropTemplate("Incident", second)
        End Try
    End Sub

    ' Opening a template leaves the lock another login holds on an incident it is editing.
    <Fact> Public Sub OpeningATemplateLeavesAnotherLoginsIncidentLock()
        Dim s = Admin()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim template = MakeTemplate(s, "Incident", "Monitor arm " & tag)
        ' An ID 100000 past the highest incident belongs to no existing incident. coalesce makes
        ' an empty table give 100000.
        Dim incident = CInt(WebSession.DbScalar("select coalesce(max(IncidentID), 0) + 100000 from Incident"))
        ' The lock names a made-up owner carrying the tag, so the cleanup below removes exactly
        ' this lock.
        WebSession.DbScalar("insert into RecordLock (EAModule, EAModuleID, LockOwner) values ('Incident', @p0, @p1)", incident, "lock" & tag)
        Try
            Assert.Contains("Monitor arm " & tag, s.GetPage("PreDefinedServiceRequest.aspx"))
            ' Exactly this lock, with the same owner, is still present after the template page
            ' loaded.
            Assert.Equal(1L, CLng(WebSession.DbScalar("select count(*) from RecordLock where EAModule = 'Incident' and EAModuleID = @p0 and LockOwner = @p1", incident, "lock" & tag)))
        Finally
            WebSession.DbScalar("delete from RecordLock where LockOwner = @p0", "lock" & tag)
            DropTemplate("Incident", template)
        End Try
    End Sub

    ' A template is its row's ID negated and -1 is EASave's answer for an expired licence: the next Incident,
    ' Change or Requisition number is never 1 (on a fresh database the first template would be -1).
    <Fact> Public Sub NoTemplateIsReadAsAnExpiredLicence()
        Dim s = Admin()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        For Each type In {"Incident", "Change", "Requisition"}
            ' The next number each sequence will hand out: last_value + increment_by once used, or
            ' start_value if last_value is null. For example, last_value 41 with increment 1 gives
            ' 42, and an unused sequence starting at 1 gives 1, which fails. Both table and column
            ' names are lowercased, as PostgreSQL stores unquoted names.
            Assert.True(CLng(WebSession.DbScalar("select coalesce(last_value + increment_by, start_value) from pg_sequences where schemaname || '.' || sequencename = pg_get_serial_sequence(lower(@p0), lower(@p0) || 'id')", type)) > 1)
            Dim id = MakeTemplate(s, type, "First " & type & " " & tag)
            ' Lowercased so the check does not depend on the message's capitalisation.
            Assert.DoesNotContain("license has expired", s.GetPage("PreDefinedServiceRequest.aspx").ToLower())
            ' Each type's template is dropped before the next type is made.
            DropTemplate(type, id)
        Next
    End Sub

    <Fact> Public Sub AContactFilesARequestFromATemplate()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        ' The request form will show the two fields one at a time: "Laptop model" first, then
        ' "Docking station".
        Dim template = MakeTemplate(Admin(), "Incident", "Laptop request " & tag, "Laptop model", "", "Docking station", "No")
        Dim id As String = Nothing
        Dim c = NewContact(id)
        Assert.EndsWith("/ServiceRequestConsole.aspx", c.Url.AbsolutePath)

        Dim html = PickTemplate(c, "Laptop request " & tag)
        Assert.EndsWith("/ServiceRequest.aspx", c.Url.AbsolutePath)
        ' The first field's name is shown in its box, so the wizard opens on the first field.
        Assert.Contains("value=""Laptop model""", html)

        ' First field over Next, second over Previous; a field left empty is refused at submit.
        c.PostBack("ServiceRequest.aspx", Fields("RequestFieldValue", "ThinkPad"), "NextButton")
        c.PostBack("ServiceRequest.aspx", Fields("RequestFieldValue", ""), "PreviousButton")
        ' Finishing with the second field still empty is refused. Both fields must hold a value.
        html = c.PostBack("ServiceRequest.aspx", Nothing, "FinishRequest")
        Assert.Contains("Please enter a value for each Request Field.", html)
        ' Back on field one: Next re-posts its value and moves to field two, whose value is set by
        ' the finishing post.
        html = c.PostBack("ServiceRequest.aspx", Fields("RequestFieldValue", "ThinkPad"), "NextButton")
        html = c.PostBack("ServiceRequest.aspx", Fields("RequestFieldValue", "Yes"), "FinishRequest")
        Assert.Contains("Your Service Request has been submitted", html)
        ' The template is dropped before the request's own rows are checked, so they are shown to
        ' live apart from the template.
        DropTemplate("Incident", template)

        ' The new contact has filed only this request, so its highest IncidentID is this request.
        Dim incident = CInt(WebSession.DbScalar("select max(IncidentID) from Incident where ContactID = @p0", id))
        Assert.Equal("Laptop request " & tag, CStr(WebSession.DbScalar("select Summary from Incident where IncidentID = @p0", incident)))
        ' Each field value is stored as an Attribute row of the new request, looked up by field
        ' name.
        Assert.Equal("ThinkPad", CStr(WebSession.DbScalar("select AttributeValue from Attribute where EAModule = 'Incident' and EAModuleID = @p0 and Attribute = 'Laptop model'", incident)))
        Assert.Equal("Yes", CStr(WebSession.DbScalar("select AttributeValue from Attribute where EAModule = 'Incident' and EAModuleID = @p0 and Attribute = 'Docking station'", incident)))

        ' The console lists it among my requests.
        html = c.GetPage("ServiceRequestConsole.aspx")
        Assert.Contains("Laptop request " & tag, html)
    End Sub
    <Fact> Public Sub ARequestIsCopiedModifiedAndPrinted()
        Dim contact As String = Nothing, incident As Integer
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        ' FileRequest returns the contact's session and fills in the contact ID and the request ID
        ' through its ByRef arguments.
        Dim c = FileRequest("Monitor request " & tag, contact, incident)
        Dim html = OpenFromConsole(c, incident)
        Assert.EndsWith("/ServiceRequest.aspx", c.Url.AbsolutePath)
        Assert.Contains("Monitor request " & tag, html)

        html = c.PostBack("ServiceRequest.aspx", Nothing, "CopyToNew")
        ' The copy is the contact's newest incident, so it has the highest ID.
        Dim copy = CInt(WebSession.DbScalar("select max(IncidentID) from Incident where ContactID = @p0", contact))
        Assert.True(copy > incident)
        ' The copy records its source's ID in Outbound.
        Assert.Equal(CStr(incident), CStr(WebSession.DbScalar("select Outbound from Incident where IncidentID = @p0", copy)))
        ' The source's single field value was copied onto the new request.
        Assert.Equal("ThinkPad", CStr(WebSession.DbScalar("select AttributeValue from Attribute where EAModule = 'Incident' and EAModuleID = @p0", copy)))
        ' After the copy, the form holds the copy's ID in its IncidentID box. The two alternatives
        ' accept either attribute order in the tag.
        Assert.Matches("name=""IncidentID""[^>]*value=""" & copy & """|value=""" & copy & """[^>]*name=""IncidentID""", html)

        ' A summary is required; then the copy is modified in place.
        html = c.PostBack("ServiceRequest.aspx", Fields("Summary", "", "Phone", ""), "SaveIncident")
        Assert.Contains("Please enter the Phone Number of the Contact.", html)
        ' With both filled, the save goes to the copy the form now holds.
        c.PostBack("ServiceRequest.aspx", Fields("Summary", "Two monitors " & tag, "Phone", "555-0111"), "SaveIncident")
        Assert.Equal("Two monitors " & tag, CStr(WebSession.DbScalar("select Summary from Incident where IncidentID = @p0", copy)))
        ' Still two requests, original and copy, so the save changed the copy in place instead of
        ' filing a third.
        Assert.Equal(2L, CLng(WebSession.DbScalar("select count(*) from Incident where ContactID = @p0", contact)))

        ' A resolution date that is no date is reported.
        OpenFromConsole(c, copy)
        ' "vbCritical" in the response marks the critical message box sent back for the bad date.
        Assert.Contains("vbCritical", c.PostBack("ServiceRequest.aspx", Fields("ResolutionDate", "next week"), "SaveIncident"))

        ' Printed: the report stand-in's PDF names the request.
        OpenFromConsole(c, incident)
        html = c.PostBack("ServiceRequest.aspx", Nothing, "PrintIncident")
        ' The response body is the PDF itself, which starts with "%PDF".
        Assert.StartsWith("%PDF", html)
        ' The printed report carries the request ID as its parameter, so the PDF names this
        ' request.
        Assert.Contains("ReportIncidentID = " & incident, html)
    End Sub
    <Fact> Public Sub TheConsoleListsMyRequestsAndApprovalsAreApprovedAndRejected()
        Dim requester As String = Nothing, incident As Integer
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim c = FileRequest("Desk phone " & tag, requester, incident)
        Dim html = c.GetPage("ServiceRequestConsole.aspx")
        Assert.Contains("Desk phone " & tag, html)
        ' A contact with no approvals sees no approver choice list.
        Assert.DoesNotContain("name=""ApproverRadioButtonList""", html)

        ' An approver: a contact whose group may approve incidents, named on two approvals of the request.
        Dim approver As String = Nothing
        Dim a = NewContact(approver)
        WebSession.DbScalar("insert into Groups (GroupName, GroupStatus) values (@p0, 'Active')", "SR approvers " & tag)
        ' The 'Approval' permission on 'Incident' lets this group's members act as incident
        ' approvers, which is what makes the console show them the approver list.
        WebSession.DbScalar("insert into GroupPermissions (GroupID, PermissionType, EAModule) select GroupID, 'Approval', 'Incident' from Groups where GroupName = @p0", "SR approvers " & tag)
        WebSession.DbScalar("insert into GroupMembers (GroupID, AgentID) select GroupID, @p1 from Groups where GroupName = @p0", "SR approvers " & tag, approver)
        For Each comment In {"first " & tag, "second " & tag}
            ' Two pending approvals naming the approver on the same request, told apart by their
            ' comments. The deadline is a day ahead.
            WebSession.DbScalar("insert into Approval (EAModule, EAModuleID, ApprovalType, ApproverName, Status, Comments, ApprovalDeadline, CreateDate) values ('Incident', @p0, 'Individual', @p1, 'Pending', @p2, now() + interval '1 day', now())", incident, approver, comment)
        Next

        html = a.GetPage("ServiceRequestConsole.aspx")
        Assert.Contains("name=""ApproverRadioButtonList""", html)
        ' Item 2 of the radio list, "Show my required Approvals", switches the grid to the
        ' approvals waiting on this login.
        html = a.PostBack("ServiceRequestConsole.aspx", Fields("ApproverRadioButtonList", "Show my required Approvals"), Nothing, "ApproverRadioButtonList$2")
        Assert.Contains("first " & tag, html)
        ' RowLink finds the "Approve?" link inside the row of the first approval, so the second
        ' one is untouched.
        html = a.PostBack("ServiceRequestConsole.aspx", Nothing, Nothing, RowLink(html, "first " & tag, "Approve?"))
        Assert.Equal("Approved", CStr(WebSession.DbScalar("select Status from Approval where Comments = @p0", "first " & tag)))
        ' One approval is still pending, so the request stays "Pending Approval" after the first
        ' approval.
        Assert.Equal("Pending Approval", CStr(WebSession.DbScalar("select ApprovalStatus from Incident where IncidentID = @p0", incident)))
        ' The approved row no longer appears in the refreshed approvals list.
        Assert.DoesNotContain("first " & tag, html)

        ' The second approval is picked from the list the previous click returned.
        html = a.PostBack("ServiceRequestConsole.aspx", Nothing, Nothing, RowLink(html, "second " & tag, "Reject?"))
        Assert.Equal("Rejected", CStr(WebSession.DbScalar("select Status from Approval where Comments = @p0", "second " & tag)))
        ' The rejection makes the request Rejected, even though an earlier approval was granted.
        Assert.Equal("Rejected", CStr(WebSession.DbScalar("select ApprovalStatus from Incident where IncidentID = @p0", incident)))
        ' DecidedBy records the approver's login.
        Assert.Equal(approver, CStr(WebSession.DbScalar("select DecidedBy from Approval where Comments = @p0", "second " & tag)))
    End Sub

    ''' <summary>The postback target of the link showing text in the grid row that shows rowText.</summary>
    Private Shared Function RowLink(html As String, rowText As String, text As String) As String
        ' Captures the whole row holding rowText, from its <tr> to its </tr>, using the same
        ' row-bounded pattern as PickTemplate. Searching for the link only inside this row means
        ' text such as "Approve?", repeated on every row, resolves to this row's link.
        Dim row = Regex.Match(html, "<tr[^>]*>(?:(?!</tr>).)*" & Regex.Escape(rowText) & "(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value
        Return WebSession.LinkTarget(row, text)
    End Function
    <Fact> Public Sub TheSearchFindsOpensAndSortsRequests()
        Dim contact As String = Nothing, incident As Integer
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        ' A request of its own; the copy made below gives the contact two requests to sort.
        Dim c = FileRequest("Printer request " & tag, contact, incident)
        OpenFromConsole(c, incident)
        c.PostBack("ServiceRequest.aspx", Nothing, "CopyToNew")
        ' The copy is the contact's newest change of IDs, so the highest IncidentID.
        Dim copy = CInt(WebSession.DbScalar("select max(IncidentID) from Incident where ContactID = @p0", contact))
        ' The copy's summary, with markup typed in it, is listed as typed.
        c.PostBack("ServiceRequest.aspx", Fields("Summary", "Toner a <b> c " & tag, "Phone", "555-0111"), "SaveIncident")
        ' The request, assigned to an agent and a group, lists each under its own heading.
        WebSession.DbScalar("update Incident set AssignedTo = 'admin', AssignedToGroup = @p1 where IncidentID = @p0", incident, "Desk " & tag)

        c.GetPage("ServiceRequestSearch.aspx")
        ' "x1" is not a number and is refused before searching.
        Dim html = c.PostBack("ServiceRequestSearch.aspx", Fields("IncidentID", "x1"), "QuickSearch")
        Assert.Contains("The Incident ID must be numeric.", html)
        html = c.PostBack("ServiceRequestSearch.aspx", Fields("IncidentID", CStr(incident)), "QuickSearch")
        Assert.Matches("Displaying 1-\d+ of \d+", html)
        Assert.Contains("Printer request " & tag, html)
        ' An empty ID searches without that criterion, which for this contact returns its two
        ' requests: the original and its copy.
        html = c.PostBack("ServiceRequestSearch.aspx", Fields("IncidentID", ""), "QuickSearch")
        Assert.Contains("Displaying 1-2 of 2", html)
        ' Looked for in the grid only: small IDs (a fresh database) also show as the Priority list's options.
        Dim grid As Func(Of String, String) = Function(h) Regex.Match(h, "<table[^>]*id=""DataGrid1"".*?</table>", RegexOptions.Singleline).Value
        Assert.Contains(">" & incident & "<", grid(html))
        Assert.Contains(">" & copy & "<", grid(html))
        ' The markup typed in the copy's summary appears HTML-encoded, so it shows as text.
        Assert.Contains(">Toner a &lt;b&gt; c " & tag & "<", grid(html))
        ' Returns the text of each td or th in a row, with inner tags removed and whitespace
        ' trimmed, in column order.
        Dim cells As Func(Of String, List(Of String)) = Function(row) Regex.Matches(row, "<t[dh]\b[^>]*>(.*?)</t[dh]>", RegexOptions.Singleline).Cast(Of Match)().Select(Function(m) Regex.Replace(m.Groups(1).Value, "<[^>]*>", "").Trim()).ToList()
        ' The header row is the grid's first row. Lowercasing makes the header lookups below
        ' independent of capitalisation.
        Dim heads = cells(Regex.Match(grid(html), "<tr.*?</tr>", RegexOptions.Singleline).Value).Select(Function(h) h.ToLower()).ToList()
        ' The data row whose cell text is exactly this request's ID.
        Dim mine = cells(Regex.Match(grid(html), "<tr[^>]*>(?:(?!</tr>).)*>" & incident & "<(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value)
        ' The header's index picks the same column in the data row. A missing header gives -1, and
        ' indexing the list with -1 throws.
        Assert.Equal("admin", mine(heads.IndexOf("assigned to")))
        Assert.Equal("Desk " & tag, mine(heads.IndexOf("assigned to group")))

        ' Sorted by the request ID one way, then the other.
        Dim header = WebSession.LinkTarget(html, "RequestID")
        ' True when the original is listed above the copy.
        Dim order As Func(Of String, Boolean) = Function(h) grid(h).IndexOf(">" & incident & "<") < grid(h).IndexOf(">" & copy & "<")
        html = c.PostBack("ServiceRequestSearch.aspx", Nothing, Nothing, header)
        Dim first = order(html)
        html = c.PostBack("ServiceRequestSearch.aspx", Nothing, Nothing, header)
        ' A second click on the same header reverses the order, whichever direction the first
        ' click chose.
        Assert.NotEqual(first, order(html))

        ' Clicking the copy's ID link in the results opens that request.
        html = c.PostBack("ServiceRequestSearch.aspx", Nothing, Nothing, WebSession.LinkTarget(html, CStr(copy)))
        Assert.EndsWith("/ServiceRequest.aspx", c.Url.AbsolutePath)
        Assert.Matches("name=""IncidentID""[^>]*value=""" & copy & """|value=""" & copy & """[^>]*name=""IncidentID""", html)
    End Sub
    <Fact> Public Sub AWorklogEntryIsAdded()
        Dim contact As String = Nothing, incident As Integer
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim c = FileRequest("Keyboard request " & tag, contact, incident)
        OpenFromConsole(c, incident)
        c.PostBack("ServiceRequest.aspx", Nothing, "Worklogs")
        Assert.EndsWith("/ServiceRequestWorklog.aspx", c.Url.AbsolutePath)

        ' "half" is not a number of hours, so the entry is refused with a format message.
        Dim html = c.PostBack("ServiceRequestWorklog.aspx", Fields("FreeTextBox1", "Called back " & tag, "WorklogDuration", "half"), "AddWorklog")
        Assert.Contains("The Duration is not the correct format.", html)
        ' Nothing was stored for the refused entry.
        Assert.Equal(0L, CLng(WebSession.DbScalar("select count(*) from IncidentWorkLog where IncidentID = @p0", incident)))

        html = c.PostBack("ServiceRequestWorklog.aspx", Fields("FreeTextBox1", "Called back " & tag, "WorklogDuration", "0.5"), "AddWorklog")
        ' The same entry with 0.5 is stored, and HoursWorked reads back as 0.5.
        Assert.Equal(0.5D, CDec(WebSession.DbScalar("select HoursWorked from IncidentWorkLog where IncidentID = @p0 and Comments = @p1", incident, "Called back " & tag)))
        ' The worklog's Agent is the contact who wrote it.
        Assert.Equal(contact, CStr(WebSession.DbScalar("select Agent from IncidentWorkLog where IncidentID = @p0", incident)))
        Assert.Contains("Called back " & tag, html)
        Assert.DoesNotContain("The Duration is not the correct format.", html)
    End Sub
    <Fact> Public Sub AFileIsAttachedShownSavedToDiskAndDeleted()
        Dim contact As String = Nothing, incident As Integer
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim c = FileRequest("Scanner request " & tag, contact, incident)
        OpenFromConsole(c, incident)
        Dim html = c.PostBack("ServiceRequest.aspx", Nothing, "Attach")
        Assert.EndsWith("/ServiceRequestAttachments.aspx", c.Url.AbsolutePath)

        ' No file chosen is refused; then the file is attached and listed.
        html = Upload(c, html, "", "")
        Assert.Contains("Please select a file to attach", html)
        html = Upload(c, html, "quote-" & tag & ".txt", "scanner quote " & tag)
        Dim name = "quote-" & tag & ".txt"
        ' The attachment list shows the file's name as an option's text.
        Assert.Contains(">" & name & "<", html)
        Dim stored = CStr(WebSession.DbScalar("select FileName from Attachments where EAModule = 'Incident' and EAModuleID = @p0", incident))
        ' The stored FileName is a path that ends with the uploaded name.
        Assert.EndsWith(name, stored)

        ' The page is reloaded before posting, so the postback carries the page's current form.
        c.GetPage("ServiceRequestAttachments.aspx")
        html = c.PostBack("ServiceRequestAttachments.aspx", Fields("AttachmentList", name), "ShowAttachment")
        ' The shown link's path holds "i" plus the request ID as the folder, then the file name.
        Assert.Contains("/i" & incident & "/" & name, html)
        html = c.PostBack("ServiceRequestAttachments.aspx", Fields("AttachmentList", name), "SaveAttachmentToDisk")
        ' Save-to-disk returns the file's raw bytes as the response, which read back as the
        ' uploaded text.
        Assert.Equal("scanner quote " & tag, html)
        ' Each save to disk writes one Audit row for the request.
        Assert.Equal(1L, CLng(WebSession.DbScalar("select count(*) from Audit where EAModule = 'Incident' and ID = @p0 and Action = 'Save Attachment to Disk'", incident)))

        ' Deleting asks first: nothing selected is refused, then Yes removes the row and the file.
        html = c.GetPage("ServiceRequestAttachments.aspx")
        ' Delete with nothing selected is refused before any confirmation.
        html = c.PostBack("ServiceRequestAttachments.aspx", Fields("AttachmentList", ""), "DeleteAttachment")
        Assert.Contains("Please select an Attachment to delete.", html)
        html = c.PostBack("ServiceRequestAttachments.aspx", Fields("AttachmentList", name), "DeleteAttachment")
        ' Delete with a file selected only asks, returning a form with a DeleteYes button.
        Assert.Contains("name=""DeleteYes""", html)
        ' Yes removes the row. The list in the response no longer shows the file.
        html = c.PostBack("ServiceRequestAttachments.aspx", Fields("AttachmentList", name), "DeleteYes")
        Assert.Equal(0L, CLng(WebSession.DbScalar("select count(*) from Attachments where EAModule = 'Incident' and EAModuleID = @p0", incident)))
        Assert.DoesNotContain(">" & name & "<", html)
    End Sub

    ''' <summary>Posts the attachments form as multipart with a file (WebSession posts url-encoded forms only).</summary>
    Private Shared Function Upload(s As WebSession, html As String, fileName As String, content As String) As String
        ' WebSession's HttpClient is read through reflection from its non-public instance field
        ' "Client". If the field is renamed, GetField returns Nothing and GetValue throws. The
        ' post goes to a relative URL, which HttpClient resolves against its base address, and it
        ' shares the same cookies as the session.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        Dim body As New Net.Http.MultipartFormDataContent()
        ' Starts from the page's current form fields, so hidden page state is posted back with the
        ' file.
        Dim form = WebSession.FormValues(html)
        ' Clears any pending postback target and names AddAttachment as the button pressed.
        form("__EVENTTARGET") = "" : form("__EVENTARGUMENT") = "" : form("AddAttachment") = "AddAttachment"
        ' Each form field becomes its own text part, named with the field's name.
        For Each f In form : body.Add(New Net.Http.StringContent(f.Value), f.Key) : Next
        ' MultipartFormDataContent.Add throws on an empty file name. An empty name is therefore
        ' sent as a pair of quotes, which the server reads as no file name.
        body.Add(New Net.Http.ByteArrayContent(Text.Encoding.UTF8.GetBytes(content)), "FileInput", If(fileName = "", """""", fileName))
        ' Blocks on both tasks. An empty file name leads to the refusal message the test expects.
        Return client.PostAsync("ServiceRequestAttachments.aspx", body).Result.Content.ReadAsStringAsync().Result
    End Function
    <Fact> Public Sub ChangeRequestsAreFiledByAContactAndByAnAgent()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim agent = Admin()
        ' The change template has one empty field, "Port".
        Dim template = MakeTemplate(agent, "Change", "Firewall change " & tag, "Port", "")
        Try
            Dim contact As String = Nothing
            Dim c = NewContact(contact)
            Dim html = PickTemplate(c, "Firewall change " & tag)
            Assert.Contains("value=""Port""", html)
            ' One field, so FinishRequest can be pressed straight away.
            html = c.PostBack("ServiceRequest.aspx", Fields("RequestFieldValue", "443"), "FinishRequest")
            Assert.Contains("Your Service Request has been submitted", html)
            ' The contact is new, so its highest ChangeID is this request.
            Dim change = CInt(WebSession.DbScalar("select max(ChangeID) from Change where ContactID = @p0", contact))
            Assert.Equal("Firewall change " & tag, CStr(WebSession.DbScalar("select Summary from Change where ChangeID = @p0", change)))
            ' Filing a change stores its field value as an Attribute row under the 'Change'
            ' module.
            Assert.Equal("443", CStr(WebSession.DbScalar("select AttributeValue from Attribute where EAModule = 'Change' and EAModuleID = @p0", change)))

            ' A file attached to the change request and deleted after Yes leaves neither its row nor its file.
            OpenFromConsole(c, change)
            html = c.PostBack("ServiceRequest.aspx", Nothing, "Attach")
            Dim name = "plan-" & tag & ".txt"
            html = Upload(c, html, name, "plan " & tag)
            Dim stored = CStr(WebSession.DbScalar("select FileName from Attachments where EAModule = 'Change' and EAModuleID = @p0", change))
            ' The stored path may use backslashes, which are turned into forward slashes before
            ' checking the file on disk.
            Assert.True(IO.File.Exists(stored.Replace("\", "/")), stored)
            c.GetPage("ServiceRequestAttachments.aspx")
            ' The save-to-disk response is the file's text.
            Assert.Equal("plan " & tag, c.PostBack("ServiceRequestAttachments.aspx", Fields("AttachmentList", name), "SaveAttachmentToDisk"))
            Assert.Equal(1L, CLng(WebSession.DbScalar("select count(*) from Audit where EAModule = 'Change' and ID = @p0 and Action = 'Save Attachment to Disk'", change)))
            c.GetPage("ServiceRequestAttachments.aspx")
            ' Delete only asks; the DeleteYes post removes the attachment.
            c.PostBack("ServiceRequestAttachments.aspx", Fields("AttachmentList", name), "DeleteAttachment")
            html = c.PostBack("ServiceRequestAttachments.aspx", Fields("AttachmentList", name), "DeleteYes")
            Assert.Equal(0L, CLng(WebSession.DbScalar("select count(*) from Attachments where EAModule = 'Change' and EAModuleID = @p0", change)))
            ' After Yes, the file itself is gone from disk as well as its row.
            Assert.False(IO.File.Exists(stored.Replace("\", "/")), stored)

            ' An agent files one for a caller: the caller's name is asked for first.
            html = PickTemplate(agent, "Firewall change " & tag)
            ' An agent filing a request must give the caller's details. Without them, the first
            ' name is reported missing.
            html = agent.PostBack("ServiceRequest.aspx", Fields("RequestFieldValue", "8443"), "FinishRequest")
            Assert.Contains("Please enter the First Name of the Contact.", html)
            ' The caller's details are entered with the field value, and the request is filed.
            html = agent.PostBack("ServiceRequest.aspx", Fields("RequestFieldValue", "8443", "FirstName", "Cal", "LastName", "Ler " & tag, "Phone", "555-0122", "EMail", "cal@example.test", "Status", "New"), "FinishRequest")
            Assert.Contains("Your Service Request has been submitted", html)
            ' An agent-filed change is found by the caller's tagged last name, since it has no new
            ' contact ID to look it up by.
            change = CInt(WebSession.DbScalar("select max(ChangeID) from Change where LastName = @p0", "Ler " & tag))
            Assert.Equal("8443", CStr(WebSession.DbScalar("select AttributeValue from Attribute where EAModule = 'Change' and EAModuleID = @p0", change)))
        Finally
            DropTemplate("Change", template)
        End Try
    End Sub
    <Fact> Public Sub ACopiedChangeRequestIsANewChangeRequestWithTheSourcesFields()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        ' The change template has one empty field, "Gateway".
        Dim template = MakeTemplate(Admin(), "Change", "VPN access " & tag, "Gateway", "")
        Try
            Dim contact As String = Nothing
            Dim c = NewContact(contact)
            PickTemplate(c, "VPN access " & tag)
            c.PostBack("ServiceRequest.aspx", Fields("RequestFieldValue", "vpn1"), "FinishRequest")
            Dim change = CInt(WebSession.DbScalar("select max(ChangeID) from Change where ContactID = @p0", contact))
            OpenFromConsole(c, change)
            Dim html = c.PostBack("ServiceRequest.aspx", Nothing, "CopyToNew")
            ' The copy is the contact's newest change.
            Dim copy = CInt(WebSession.DbScalar("select max(ChangeID) from Change where ContactID = @p0", contact))
            Assert.True(copy > change)
            ' Copying a change makes another change. No incident appears for the contact.
            Assert.Equal(0L, CLng(WebSession.DbScalar("select count(*) from Incident where ContactID = @p0", contact)))
            Assert.Equal("vpn1", CStr(WebSession.DbScalar("select AttributeValue from Attribute where EAModule = 'Change' and EAModuleID = @p0", copy)))
            ' The form box named IncidentID holds the copy's ChangeID, so that one box serves all
            ' three request types.
            Assert.Matches("name=""IncidentID""[^>]*value=""" & copy & """|value=""" & copy & """[^>]*name=""IncidentID""", html)

            ' Not while another login holds the copy's lock; then Modify changes the copy in place.
            WebSession.DbScalar("insert into RecordLock (EAModule, EAModuleID, LockOwner) values ('Change', @p0, @p1)", copy, "lock" & tag)
            ' While the lock is held, the save is refused with the lock owner's name.
            Assert.Contains("currently locked by lock" & tag, c.PostBack("ServiceRequest.aspx", Fields("Summary", "VPN for two " & tag), "SaveIncident"))
            ' The refused save left the copy's summary as it was copied.
            Assert.Equal("VPN access " & tag, CStr(WebSession.DbScalar("select Summary from Change where ChangeID = @p0", copy)))
            WebSession.DbScalar("delete from RecordLock where LockOwner = @p0", "lock" & tag)
            ' After the lock is removed, the copy is reopened before saving.
            OpenFromConsole(c, copy)
            c.PostBack("ServiceRequest.aspx", Fields("Summary", "VPN for two " & tag), "SaveIncident")
            Assert.Equal("VPN for two " & tag, CStr(WebSession.DbScalar("select Summary from Change where ChangeID = @p0", copy)))
            ' Still two changes, so the save modified the copy and made no new one.
            Assert.Equal(2L, CLng(WebSession.DbScalar("select count(*) from Change where ContactID = @p0", contact)))
        Finally
            DropTemplate("Change", template)
        End Try
    End Sub
    <Fact> Public Sub ARequisitionRequestIsFiledByAContactWithItsCustomFields()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim template = MakeTemplate(Admin(), "Requisition", "Office chair " & tag, "Chair colour", "", "Armrests", "")
        Try
            ' Both empty fields of the requisition template were saved.
            Assert.Equal(2L, CustomFieldCount("Requisition", template))
            Dim contact As String = Nothing
            Dim c = NewContact(contact)
            Dim html = PickTemplate(c, "Office chair " & tag)
            Assert.Contains("value=""Chair colour""", html)
            ' First field, "Chair colour", gets "Blue"; Next moves to "Armrests", whose value
            ' comes with FinishRequest.
            c.PostBack("ServiceRequest.aspx", Fields("RequestFieldValue", "Blue"), "NextButton")
            html = c.PostBack("ServiceRequest.aspx", Fields("RequestFieldValue", "Yes"), "FinishRequest")
            Assert.Contains("Your Service Request has been submitted", html)
            Dim requisition = CInt(WebSession.DbScalar("select max(RequisitionID) from Requisition where ContactID = @p0", contact))
            Assert.Equal("Office chair " & tag, CStr(WebSession.DbScalar("select Summary from Requisition where RequisitionID = @p0", requisition)))
            Assert.Equal("Blue", CStr(WebSession.DbScalar("select AttributeValue from Attribute where EAModule = 'Requisition' and EAModuleID = @p0 and Attribute = 'Chair colour'", requisition)))
            Assert.Equal("Yes", CStr(WebSession.DbScalar("select AttributeValue from Attribute where EAModule = 'Requisition' and EAModuleID = @p0 and Attribute = 'Armrests'", requisition)))
            ' The console lists it among my requests and opens it.
            html = OpenFromConsole(c, requisition)
            Assert.EndsWith("/ServiceRequest.aspx", c.Url.AbsolutePath)
            ' The opened requisition shows its summary in the summary box.
            Assert.Contains("value=""Office chair " & tag & """", html)
        Finally
            DropTemplate("Requisition", template)
        End Try
    End Sub
    ' Rules the jobs rest on: a contact sees only his own requests; an approval decision rolls up to the request.
    <Fact> Public Sub AContactSeesOnlyHisOwnRequestsAndTheLastApprovalDecidesTheRequest()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim mine As String = Nothing, myIncident As Integer, other As String = Nothing, otherIncident As Integer
        ' Two different new contacts each file one request.
        Dim c = FileRequest("Headset " & tag, mine, myIncident)
        FileRequest("Webcam " & tag, other, otherIncident)

        Dim html = c.GetPage("ServiceRequestConsole.aspx")
        Assert.Contains("Headset " & tag, html)
        ' The other contact's request is absent from this contact's console.
        Assert.DoesNotContain("Webcam " & tag, html)
        c.GetPage("ServiceRequestSearch.aspx")
        html = c.PostBack("ServiceRequestSearch.aspx", Fields("IncidentID", CStr(otherIncident)), "QuickSearch")
        ' Searching by the other contact's request ID still does not show it.
        Assert.DoesNotContain("Webcam " & tag, html)

        ' One approval, approved: the request is Approved.
        WebSession.DbScalar("insert into Approval (EAModule, EAModuleID, ApprovalType, ApproverName, Status, Comments, ApprovalDeadline, CreateDate) values ('Incident', @p0, 'Individual', 'admin', 'Pending', @p1, now() + interval '1 day', now())", myIncident, "only " & tag)
        Dim a = Admin()
        a.GetPage("ServiceRequestConsole.aspx")
        html = a.PostBack("ServiceRequestConsole.aspx", Fields("ApproverRadioButtonList", "Show my required Approvals"), Nothing, "ApproverRadioButtonList$2")
        ' Admin's approvals list may span pages. The "&gt;" link, an HTML-encoded ">", is followed
        ' to the next page, up to 20 pages, until the tagged approval shows.
        For page = 1 To 20
            If html.Contains("only " & tag) Then Exit For
            html = a.PostBack("ServiceRequestConsole.aspx", Nothing, Nothing, WebSession.LinkTarget(html, "&gt;"))
        Next
        a.PostBack("ServiceRequestConsole.aspx", Nothing, Nothing, RowLink(html, "only " & tag, "Approve?"))
        ' With the only approval approved, the request itself becomes Approved.
        Assert.Equal("Approved", CStr(WebSession.DbScalar("select ApprovalStatus from Incident where IncidentID = @p0", myIncident)))
    End Sub
    <Fact> Public Sub AWorklogCommentIsShownAsItsText()
        Dim contact As String = Nothing, incident As Integer
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim c = FileRequest("Mouse request " & tag, contact, incident)
        OpenFromConsole(c, incident)
        c.PostBack("ServiceRequest.aspx", Nothing, "Worklogs")
        ' The comment contains markup-like text that must come back as text.
        Dim html = c.PostBack("ServiceRequestWorklog.aspx", Fields("FreeTextBox1", "Press <Enter> " & tag, "WorklogDuration", "1"), "AddWorklog")
        ' The comment is HTML-encoded in the listing, so "<Enter>" shows as typed.
        Assert.Contains("Press &lt;Enter&gt; " & tag, html)
    End Sub

    ' A requisition step approved from the console runs the requisition approval notifications.
    <Fact> Public Sub ApprovingARequisitionStepFromTheConsoleRunsItsApprovalNotification()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim approver As String = Nothing
        Dim a = NewContact(approver)
        WebSession.DbScalar("insert into Groups (GroupName, GroupStatus) values (@p0, 'Active')", "SR req approvers " & tag)
        WebSession.DbScalar("insert into GroupPermissions (GroupID, PermissionType, EAModule) select GroupID, 'Approval', 'Requisition' from Groups where GroupName = @p0", "SR req approvers " & tag)
        WebSession.DbScalar("insert into GroupMembers (GroupID, AgentID) select GroupID, @p1 from Groups where GroupName = @p0", "SR req approvers " & tag, approver)
        ' The requisition is inserted directly, with a positive ID, and returns that ID. It is a
        ' real request, not a template.
        Dim req = CInt(WebSession.DbScalar("insert into Requisition (Summary, Status, ContactID) values (@p0, 'New', @p1) returning RequisitionID", "Chair " & tag, approver))
        WebSession.DbScalar("insert into Approval (EAModule, EAModuleID, ApprovalType, ApproverName, Status, Comments, ApprovalDeadline, CreateDate) values ('Requisition', @p0, 'Individual', @p1, 'Pending', @p2, now() + interval '1 day', now())", req, approver, "req " & tag)
        ' A notification rule for approvals of requisitions. Its criterion matches only this
        ' test's approval comment, and its recipient address is tagged.
        Dim rule = CInt(WebSession.DbScalar("insert into Notifications (EAModule, NotificationCriteria, NotifyWho, EMailSubject, EMailBody, Enabled) values ('Approval, Requisition', @p0, @p1, 'Approved', 'Approved', 'TRUE') returning NotificationID", "Approval.Comments = 'req " & tag & "'", "req" & tag & "@example.test"))
        a.GetPage("ServiceRequestConsole.aspx")
        Dim html = a.PostBack("ServiceRequestConsole.aspx", Fields("ApproverRadioButtonList", "Show my required Approvals"), Nothing, "ApproverRadioButtonList$2")
        ' Approving through the console's "Approve?" link is what must run the rule.
        a.PostBack("ServiceRequestConsole.aspx", Nothing, Nothing, RowLink(html, "req " & tag, "Approve?"))
        ' The rule is deleted before the assertions, so a failing check does not leave it active
        ' for later approvals.
        WebSession.DbScalar("delete from Notifications where NotificationID = @p0", rule)
        Assert.Equal("Approved", CStr(WebSession.DbScalar("select Status from Approval where Comments = @p0", "req " & tag)))
        ' Exactly one NotificationAudit row shows the rule ran once for this approval.
        Assert.Equal("1", CStr(WebSession.DbScalar("select count(*) from NotificationAudit where NotificationID = @p0", rule)))
    End Sub
End Class
