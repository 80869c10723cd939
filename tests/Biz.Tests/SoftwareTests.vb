Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Software: each job from the login page, then the rules they rest on.</summary>
Public Class SoftwareTests

    ''' <summary>
    ''' Reads the arguments as key, value pairs, so F("a", "1", "b", "2") gives a→1, b→2. A trailing
    ''' odd key is dropped because the loop stops at Length - 2, and a repeated key keeps its last
    ''' value.
    ''' </summary>
    Private Shared Function F(ParamArray kv() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To kv.Length - 2 Step 2 : d(kv(i)) = kv(i + 1) : Next
        Return d
    End Function

    Private Shared Function Unique(prefix As String) As String
        ' Drops the first eight digits of the tick count and keeps the fast-changing rest. For
        ' example, ticks 638712345678901234 give "SW-5678901234", so reruns against the same
        ' database do not collide on names.
        Return prefix & "-" & DateTime.Now.Ticks.ToString().Substring(8)
    End Function

    Private Shared Function Msg(html As String) As String
        ' Collects the quoted text of every MsgBox call in the page's script and joins the texts
        ' with " | ". The result is "" when the page raised no message, which lets a test assert
        ' that a post passed validation.
        Return String.Join(" | ", Regex.Matches(html, "MsgBox\s+""\s*([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>The messages in lower case (the translations differ in the case of a word).</summary>
    Private Shared Function LMsg(html As String) As String
        Return Msg(html).ToLowerInvariant()
    End Function

    ''' <summary>The first value of a query as text ("" for none).</summary>
    Private Shared Function Q(sql As String, ParamArray args() As Object) As String
        ' The statements refer to their arguments as @p0, @p1 and so on, in order. Tests that
        ' build SQL by concatenation only splice in ids that came back from earlier queries.
        Return Convert.ToString(WebSession.DbScalar(sql, args))
    End Function

    Private Shared Function Field(html As String, name As String) As String
        Dim v As String = Nothing
        ' TryGetValue leaves v as Nothing when the form has no such field, so a missing field
        ' fails an equality assert rather than throwing.
        WebSession.FormValues(html).TryGetValue(name, v)
        Return v
    End Function

    Private Shared Function Admin() As WebSession
        Dim s As New WebSession()
        ' A browser sends the page it came from; the schedule page reads Request.UrlReferrer on first load.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        client.DefaultRequestHeaders.Referrer = New Uri(WebSession.BaseUrl & "Console.aspx")
        s.Login("admin", "admin")
        Return s
    End Function

    ''' <summary>The postback target of the grid link whose text is text.</summary>
    Private Shared Function RowLink(html As String, text As String, Optional grid As String = "DataGrid1") As String
        ' Matches the anchor emitted by an ASP.NET grid link, with the quotes HTML-encoded as
        ' &#39;, and requires the link text to be exactly text. For example, text "42" matches a
        ' link posting back to DataGrid1$ctl02$ctl00 and returns that target. grid is inserted
        ' unescaped, so it is read as a pattern.
        Dim m = Regex.Match(html, "__doPostBack\(&#39;(" & grid & "\$ctl\d+\$ctl\d+)&#39;,&#39;&#39;\)""[^>]*>" & Regex.Escape(text) & "</a>")
        ' Fails the test here with the missing text named, rather than later with an empty event
        ' target.
        Assert.True(m.Success, "no grid link " & text)
        Return m.Groups(1).Value
    End Function

    ''' <summary>A company with two contacts of its own (the vendor lists read Company and Contact).</summary>
    Private Shared Function NewVendor() As String
        ' The company name doubles as the prefix of its contact ids, which is how NewSoftware can
        ' pick "<company>-a" and "<company>-b" without querying.
        Dim company = Unique("Vendor")
        WebSession.DbScalar("insert into Company (CompanyName) values (@p0)", company)
        WebSession.DbScalar("insert into Contact (ContactID, FirstName, LastName, CompanyName) values (@p0, 'Pat', 'Vendor', @p1), (@p2, 'Sam', 'Vendor', @p1)",
                            company & "-a", company, company & "-b")
        Return company
    End Function

    ''' <summary>A new software product saved from Software.aspx with its vendors; returns its SoftwareID.</summary>
    Private Shared Function NewSoftware(s As WebSession, name As String, vendor As String) As String
        ' The first GET gives the form state that the postbacks build on. The create button then
        ' clears the page for a new record.
        s.GetPage("Software.aspx")
        s.PostBack("Software.aspx", Nothing, "CreateNewSoftware")
        ' Each vendor list is posted as its own change event so the page fills the matching
        ' contact list. The contacts chosen in the save below must already be offered.
        s.PostBack("Software.aspx", F("Publisher", vendor), eventTarget:="Publisher")
        s.PostBack("Software.aspx", F("Reseller", vendor), eventTarget:="Reseller")
        s.PostBack("Software.aspx", F("Support", vendor), eventTarget:="Support")
        ' Status is posted before the save, presumably so "Installed" is among the reasons listed
        ' for Deployed when StatusReason is sent.
        s.PostBack("Software.aspx", F("Status", "Deployed"), eventTarget:="Status")
        s.PostBack("Software.aspx", F("SoftwareName", name, "StatusReason", "Installed", "Quantity", "5", "Priority", "2",
                                      "PublisherContact", vendor & "-a", "ResellerContact", vendor & "-b", "SupportContact", vendor & "-a"), "SaveSoftware")
        ' Looks the new record up by its unique name. The result is "" when the save did not
        ' insert, which the callers assert against.
        Return Q("select SoftwareID from Software where SoftwareName = @p0", name)
    End Function

    ''' <summary>Finds the software by its name on the search page and opens it.</summary>
    Private Shared Function OpenSoftware(s As WebSession, id As String, name As String) As String
        s.GetPage("SoftwareSearch.aspx")
        ' AssetID is the quick-search box, and the software name is typed into it.
        Dim html = s.PostBack("SoftwareSearch.aspx", F("AssetID", name), "QuickSearch")
        Assert.Contains(">" & name & "<", html)
        ' The result row's link shows the SoftwareID, so clicking the link whose text is id opens
        ' that exact record. The returned HTML is the opened software page.
        Return s.PostBack("SoftwareSearch.aspx", Nothing, eventTarget:=RowLink(html, id))
    End Function

    <Fact> Public Sub SoftwareIsCreatedFoundChangedAndDeleted()
        Dim s = Admin()
        Dim vendor = NewVendor()
        Dim name = Unique("SW")
        ' the page checks for a missing name
        s.GetPage("Software.aspx")
        ' A save with a description but no SoftwareName must be refused with the name message.
        Assert.Contains("Please specify the Software Name", Msg(s.PostBack("Software.aspx", F("Description", "no name"), "SaveSoftware")))
        ' vendor company -> its contacts
        Dim html = s.GetPage("Software.aspx")
        ' Choosing the vendor as Publisher posts back and must list both of its contacts. Here the
        ' second contact, "-b", is checked.
        html = s.PostBack("Software.aspx", F("Publisher", vendor), eventTarget:="Publisher")
        Assert.Contains(">" & vendor & "-b<", html)
        Dim id = NewSoftware(s, name, vendor)
        Assert.NotEqual("", id)
        ' Fields are joined with || in the order Publisher, contact, Reseller, contact, Support,
        ' contact, reason. With vendor V this is "V|V-a|V|V-b|V|V-a|Installed", matching the
        ' contacts NewSoftware chose.
        Assert.Equal(vendor & "|" & vendor & "-a|" & vendor & "|" & vendor & "-b|" & vendor & "|" & vendor & "-a|Installed",
                     Q("select Publisher||'|'||PublisherContact||'|'||Reseller||'|'||ResellerContact||'|'||Support||'|'||SupportContact||'|'||StatusReason from Software where SoftwareID = " & id))
        ' found by the search, opened, changed
        html = OpenSoftware(s, id, name)
        Assert.Equal(name, Field(html, "SoftwareName"))
        ' DBID is the form field that carries the open record's id. It must equal the id found in
        ' the database, not just any record.
        Assert.Equal(id, Field(html, "DBID"))
        ' Only Description is posted, and the open record is expected to be updated in place
        ' rather than a new row inserted.
        s.PostBack("Software.aspx", F("Description", "changed by test"), "SaveSoftware")
        Assert.Equal("changed by test", Q("select Description from Software where SoftwareID = " & id))
        ' deleted only after Yes
        html = s.PostBack("Software.aspx", Nothing, "DeleteSoftware")
        ' Pressing delete only asks. The row is still there until the Yes confirmation is posted.
        Assert.Equal("1", Q("select count(*) from Software where SoftwareID = " & id))
        s.PostBack("Software.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Software where SoftwareID = " & id))
    End Sub

    ''' <summary>A new software product, opened from the search page (the tabs work on the open record).</summary>
    Private Shared Function OpenNewSoftware(s As WebSession) As String
        Dim name = Unique("SW")
        Dim id = NewSoftware(s, name, NewVendor())
        ' The opened page is discarded. What matters is that the session now has this software
        ' open for the tab pages.
        OpenSoftware(s, id, name)
        Return id
    End Function

    <Fact> Public Sub LicenceIsAddedChangedAssignedAndDeleted()
        Dim s = Admin()
        Dim id = OpenNewSoftware(s)
        Dim tag = Unique("LPC")
        ' The returning clause hands back the new key, so Q yields the AssetID as text without a
        ' second query.
        Dim assetId = Q("insert into Asset (Asset, AssetName) values (@p0, @p1) returning AssetID", tag, "PC " & tag)
        ' ComponentAssetID holds the asset's code, tag, not its numeric AssetID. That is what ties
        ' the component to the asset the licence picks below.
        Dim componentId = Q("insert into Component (Component, ComponentName, ComponentAssetID) values (@p0, @p1, @p2) returning ComponentID", "D" & tag, "Disk " & tag, tag)
        ' the page checks for a missing licence name
        Dim html = s.GetPage("SoftwareLicenses.aspx")
        ' Site must be among the offered licence types before it is posted in the save.
        Assert.Contains(">Site<", html)
        Assert.Contains("Please specify the License Name", Msg(s.PostBack("SoftwareLicenses.aspx", F("LicenseKey", "K"), "SaveLicense")))
        html = s.PostBack("SoftwareLicenses.aspx", F("LicenseName", "Seats", "LicenseType", "Site", "LicenseKey", "KEY-1", "Quantity", "3"), "SaveLicense")
        ' The software is new, so its single licence is the one just saved.
        Dim licence = Q("select IndividualLicenseID from IndividualLicense where SoftwareID = " & id)
        Assert.Equal("Seats|Site|KEY-1|3", Q("select LicenseName||'|'||LicenseType||'|'||LicenseKey||'|'||Quantity from IndividualLicense where IndividualLicenseID = " & licence))
        ' selected from the grid and changed
        html = s.PostBack("SoftwareLicenses.aspx", Nothing, eventTarget:=RowLink(html, licence))
        Assert.Equal("KEY-1", Field(html, "LicenseKey"))
        html = s.PostBack("SoftwareLicenses.aspx", F("LicenseKey", "KEY-2"), "SaveLicense")
        Assert.Equal("KEY-2", Q("select LicenseKey from IndividualLicense where IndividualLicenseID = " & licence))
        ' assigned to an asset, which lists its components, and to one of them
        html = s.PostBack("SoftwareLicenses.aspx", Nothing, eventTarget:=RowLink(html, licence))
        ' Changing Asset posts back and fills the component list with that asset's components,
        ' shown by their codes.
        html = s.PostBack("SoftwareLicenses.aspx", F("Asset", assetId), eventTarget:="Asset")
        Assert.Contains(">D" & tag & "<", html)
        ' The component is saved onto the licence selected in the grid, together with the asset
        ' chosen just before.
        s.PostBack("SoftwareLicenses.aspx", F("Component", componentId), "SaveLicense")
        ' The licence row stores both ids and the display names. For example, "17|PC
        ' LPC-1|9|DLPC-1" for asset 17 and component 9.
        Assert.Equal(assetId & "|PC " & tag & "|" & componentId & "|D" & tag,
                     Q("select AssetID||'|'||AssetName||'|'||ComponentID||'|'||ComponentName from IndividualLicense where IndividualLicenseID = " & licence))
        ' deleted only after Yes
        html = s.PostBack("Software.aspx", Nothing, "DeleteSoftware")
        ' deleted only after Yes
        html = s.PostBack("SoftwareLicenses.aspx", Nothing, eventTarget:=RowLink(s.GetPage("SoftwareLicenses.aspx"), licence))
        ' On this page the delete button is named RemoveComponent, and it only asks for
        ' confirmation.
        s.PostBack("SoftwareLicenses.aspx", Nothing, "RemoveComponent")
        Assert.Equal("1", Q("select count(*) from IndividualLicense where IndividualLicenseID = " & licence))
        ' YesClick is this page's confirm button. After it the licence row must be gone.
        s.PostBack("SoftwareLicenses.aspx", Nothing, "YesClick")
        Assert.Equal("0", Q("select count(*) from IndividualLicense where IndividualLicenseID = " & licence))
    End Sub

    <Fact> Public Sub AssociationIsAddedOpenedAndDeleted()
        Dim s = Admin()
        Dim vendor = NewVendor()
        Dim otherName = Unique("SWO")
        ' The other software is created first, so the one opened afterwards is the open record the
        ' association belongs to.
        Dim other = NewSoftware(s, otherName, vendor)
        Dim id = OpenNewSoftware(s)
        Const page = "SoftwareAssociations.aspx"
        s.GetPage(page)
        ' the page checks for a missing record id
        Dim html = s.PostBack(page, F("AssociatedEAModule", "Software", "AssociatedID", other, "EAModuleID", ""), "AddAssociation")
        Assert.Contains("Please enter the Associated EAModule ID", Msg(html))
        html = s.PostBack(page, F("AssociatedEAModule", "Software", "AssociatedID", other, "EAModuleID", other,
                                  "AssociationType", "Related To", "Status", "Valid", "Description", "same suite"), "AddAssociation")
        ' The grid's pager text confirms exactly one association is listed for the open software.
        Assert.Contains("Displaying 1-1 of 1", html)
        ' EAModuleID is the open software's id and AssociatedEAModuleID is the other one's, so the
        ' link is stored from the open record's side.
        Assert.Equal("1", Q("select count(*) from Association where EAModule = 'Software' and EAModuleID = " & id & " and AssociatedEAModuleID = " & other))
        ' deleted only after Yes
        s.PostBack(page, Nothing, eventTarget:="DataGrid1$ctl02$ctl01")
        s.PostBack(page, Nothing, "DeleteAssociation")
        Assert.Equal("1", Q("select count(*) from Association where EAModule = 'Software' and EAModuleID = " & id))
        s.PostBack(page, Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Association where EAModule = 'Software' and EAModuleID = " & id))
        ' opened: the linked software shows in the software page
        s.PostBack(page, F("AssociatedEAModule", "Software", "AssociatedID", other, "EAModuleID", other,
                           "AssociationType", "Related To", "Status", "Valid"), "AddAssociation")
        ' Following the first link of the row navigates away to the linked module's page.
        s.PostBack(page, Nothing, eventTarget:="DataGrid1$ctl02$ctl00")
        ' The session ends up on Software.aspx, and the record loaded there is the other software,
        ' not the one that owns the association.
        Assert.EndsWith("Software.aspx", s.Url.AbsolutePath)
        Assert.Equal(otherName, Field(s.GetPage("Software.aspx"), "SoftwareName"))
    End Sub

    <Fact> Public Sub AssociationSearchListsSoftware()
        Dim s = Admin()
        Dim other = NewSoftware(s, Unique("SWO"), NewVendor())
        OpenNewSoftware(s)
        Const page = "SoftwareAssociations.aspx"
        s.GetPage(page)
        ' Choosing the module posts back first, so the page is set up for a Software search before
        ' the criteria are sent.
        s.PostBack(page, F("EAModule", "Software"), eventTarget:="EAModule")
        ' SearchCriteria is sent as a condition on SoftwareID, naming the other software.
        Dim html = s.PostBack(page, F("EAModule", "Software", "SearchCriteria", "SoftwareID = " & other), "Search")
        ' Results appear in Datagrid2, spelled with a lowercase g, as a link whose text is the
        ' software id.
        Assert.Matches("__doPostBack\(&#39;Datagrid2\$ctl\d+\$ctl\d+&#39;,&#39;&#39;\)""[^>]*>" & other & "<", html)
    End Sub

    ''' <summary>Posts the page's form as multipart with one file (an empty part when content is Nothing), as a browser does.</summary>
    Private Shared Function PostFile(s As WebSession, page As String, html As String, button As String, fileName As String, content As String) As String
        ' Uses the session's own HttpClient so the upload goes out with the same client as the
        ' session's other requests.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        ' Starts from every field of the given page's form so the page sees a full postback, view
        ' state included.
        Dim form = WebSession.FormValues(html)
        ' Clears the postback target and argument and sends the button as name = value, the way
        ' ASP.NET tells which submit button was pressed.
        form("__EVENTTARGET") = "" : form("__EVENTARGUMENT") = "" : form(button) = button
        Using body As New Net.Http.MultipartFormDataContent()
            ' Each form field becomes a plain text part named after the field.
            For Each kv In form : body.Add(New Net.Http.StringContent(kv.Value), kv.Key) : Next
            Dim file As New Net.Http.ByteArrayContent(Text.Encoding.UTF8.GetBytes(If(content, "")))
            file.Headers.ContentType = New Net.Http.Headers.MediaTypeHeaderValue("text/plain")
            ' The part name and file name are quoted by hand. When content is Nothing, the file
            ' name is empty and the body is zero bytes, which is what a browser sends with no file
            ' chosen.
            file.Headers.ContentDisposition = New Net.Http.Headers.ContentDispositionHeaderValue("form-data") With {
                .Name = """FileInput""", .FileName = """" & If(content Is Nothing, "", fileName) & """"}
            body.Add(file)
            ' Blocks on the async calls and returns the response body as text. The multipart
            ' content is disposed on leaving Using.
            Return client.PostAsync(page, body).Result.Content.ReadAsStringAsync().Result
        End Using
    End Function

    <Fact> Public Sub AttachmentIsUploadedShownDownloadedAndDeleted()
        Dim s = Admin()
        Dim id = OpenNewSoftware(s)
        Const page = "SoftwareAttachments.aspx"
        Dim name = Unique("readme") & ".txt"
        ' the page checks for a missing file
        Dim html = PostFile(s, page, s.GetPage(page), "AddAttachment", name, Nothing)
        Assert.Contains("Please select a file to attach", Msg(html))
        html = PostFile(s, page, s.GetPage(page), "AddAttachment", name, "install notes")
        Assert.Contains(">" & name & "<", html)
        ' The attachment row is filed under module Software and the open record's id.
        Assert.Equal("1", Q("select count(*) from Attachments where EAModule = 'Software' and EAModuleID = " & id))
        s.GetPage(page)
        html = s.PostBack(page, F("AttachmentList", name), "ShowAttachment")
        Assert.Contains("window.open('", html)
        ' The page answers with a script opening the file under a folder named Software plus the
        ' id. The address ends with "/Software<id>/<name>".
        Assert.Contains("/Software" & id & "/" & name & "')", html)
        html = s.PostBack(page, F("AttachmentList", name), "SaveToDisk")
        ' SaveToDisk returns the stored bytes themselves as the response body, so the text equals
        ' what was uploaded.
        Assert.Equal("install notes", html)
        s.GetPage(page)
        ' Delete only asks. DeleteYes is this page's confirmation, and after it the file is gone
        ' from both the list and the table.
        s.PostBack(page, F("AttachmentList", name), "DeleteAttachment")
        Assert.Equal("1", Q("select count(*) from Attachments where EAModule = 'Software' and EAModuleID = " & id))
        html = s.PostBack(page, F("AttachmentList", name), "DeleteYes")
        Assert.DoesNotContain(">" & name & "<", html)
        Assert.Equal("0", Q("select count(*) from Attachments where EAModule = 'Software' and EAModuleID = " & id))
    End Sub

    <Fact> Public Sub AttributeIsSavedChangedAndDeleted()
        Dim s = Admin()
        Dim id = OpenNewSoftware(s)
        Const page = "SoftwareAttributes.aspx"
        ' One count query is reused for every check of this software's attribute rows.
        Dim count = "select count(*) from Attribute where EAModule = 'Software' and EAModuleID = " & id
        s.GetPage(page)
        ' the page checks for a missing value
        Dim html = s.PostBack(page, F("Attribute", "Edition", "AttributeValue", ""), "SaveAttribute")
        Assert.Contains("Please specify an Attribute Value", Msg(html))
        html = s.PostBack(page, F("Attribute", "Edition", "AttributeValue", "Professional"), "SaveAttribute")
        Assert.Equal("Professional", Q("select AttributeValue from Attribute where EAModule = 'Software' and EAModuleID = " & id))
        Dim attr = Q("select AttributeID from Attribute where EAModule = 'Software' and EAModuleID = " & id)
        ' selected and changed
        html = s.PostBack(page, Nothing, eventTarget:=RowLink(html, attr))
        Assert.Equal("Professional", Field(html, "AttributeValue"))
        s.PostBack(page, F("AttributeValue", "Enterprise"), "SaveAttribute")
        Assert.Equal("Enterprise", Q("select AttributeValue from Attribute where EAModule = 'Software' and EAModuleID = " & id))
        ' A change of the selected attribute updates its row, and the count staying at one shows
        ' no second row was inserted.
        Assert.Equal("1", Q(count))
        ' deleted only after Yes
        html = s.PostBack(page, Nothing, eventTarget:=RowLink(s.GetPage(page), attr))
        s.PostBack(page, Nothing, "DeleteAttribute")
        Assert.Equal("1", Q(count))
        s.PostBack(page, Nothing, "Yes")
        Assert.Equal("0", Q(count))
    End Sub

    <Fact> Public Sub FinanceLineIsSavedAndDeleted()
        Dim s = Admin()
        Dim id = OpenNewSoftware(s)
        Const page = "SoftwareFinance.aspx"
        Dim count = "select count(*) from Finance where EAModule = 'Software' and EAModuleID = " & id
        s.GetPage(page)
        ' the page checks for a missing cost centre
        Dim html = s.PostBack(page, F("CostCenterCode", "", "CostAmount", "10"), "SaveFinance")
        Assert.Contains("Please select a Cost Center Code", Msg(html))
        ' Picking the code posts back and fills in its name. The code SW-100 and the name Software
        ' Licensing must already exist in the test database.
        html = s.PostBack(page, F("CostCenterCode", "SW-100"), eventTarget:="CostCenterCode")
        Assert.Contains(">Software Licensing<", html)
        html = s.PostBack(page, F("CostAmount", "99.50", "Description", "yearly renewal", "CostCategory", "Licensing", "CostDate", "12/1/2026"), "SaveFinance")
        Assert.Contains("yearly renewal", html)
        ' The amount is stored with its two decimals as posted, and the cost centre name is kept
        ' on the row next to its code.
        Assert.Equal("99.50|SW-100|Software Licensing", Q("select CostAmount||'|'||CostCenterCode||'|'||CostCenterName from Finance where EAModule = 'Software' and EAModuleID = " & id))
        ' deleted only after Yes
        s.PostBack(page, Nothing, eventTarget:="DataGrid1$ctl02$ctl00")
        s.PostBack(page, Nothing, "RemoveFinance")
        ' Answering No must leave the line in place. The delete is then asked again and confirmed.
        s.PostBack(page, Nothing, "No")
        Assert.Equal("1", Q(count))
        s.PostBack(page, Nothing, "RemoveFinance")
        s.PostBack(page, Nothing, "Yes")
        Assert.Equal("0", Q(count))
    End Sub

    <Fact> Public Sub ScheduleEntryIsSavedAndDeleted()
        Dim s = Admin()
        Dim id = OpenNewSoftware(s)
        Const page = "SoftwareSchedule.aspx"
        Dim count = "select count(*) from Schedule where EAModule = 'Software' and EAModuleID = " & id
        s.GetPage(page)
        ' the page checks for a missing schedule type
        Dim html = s.PostBack(page, F("Name", "Upgrade"), "SaveSchedule")
        Assert.Contains("Please select a Schedule Type", Msg(html))
        html = s.PostBack(page, F("ScheduleType", "One Time", "Name", "Upgrade", "Description", "to version 2", "ScheduledStartDate", "12/20/2026"), "SaveSchedule")
        ' The new entry is stored under module Software with the open record's id.
        Assert.Equal("Upgrade|to version 2|One Time", Q("select Name||'|'||Description||'|'||ScheduleType from Schedule where EAModule = 'Software' and EAModuleID = " & id))
        Dim entry = Q("select ScheduleID from Schedule where EAModule = 'Software' and EAModuleID = " & id)
        ' selected and changed
        html = s.PostBack(page, Nothing, eventTarget:=RowLink(html, entry))
        Assert.Equal("to version 2", Field(html, "Description"))
        html = s.PostBack(page, F("Description", "to version 3"), "SaveSchedule")
        Assert.Equal("to version 3", Q("select Description from Schedule where ScheduleID = " & entry))
        ' deleted only after Yes
        s.PostBack(page, Nothing, eventTarget:=RowLink(s.GetPage(page), entry))
        s.PostBack(page, Nothing, "RemoveSchedule")
        ' No keeps the entry. A second delete confirmed with Yes removes it.
        s.PostBack(page, Nothing, "No")
        Assert.Equal("1", Q(count))
        s.PostBack(page, Nothing, "RemoveSchedule")
        s.PostBack(page, Nothing, "Yes")
        Assert.Equal("0", Q(count))
    End Sub

    <Fact> Public Sub AuditPageShowsTheChangesMade()
        Dim s = Admin()
        Dim id = OpenNewSoftware(s)
        Dim html = s.PostBack("Software.aspx", F("Description", "first text"), "SaveSoftware")
        ' The first save moves Description from empty to "first text" and the second to "second
        ' text". Priority goes from the 2 NewSoftware set to 4.
        s.PostBack("Software.aspx", F("Description", "second text", "Priority", "4"), "SaveSoftware")
        ' Each save that changes Description writes its own audit row, so two saves give a count
        ' of 2.
        Assert.Equal("2", Q("select count(*) from Audit where EAModule = 'Software' and ID = " & id & " and AuditField = 'Description'"))
        html = s.GetPage("SoftwareAudit.aspx")
        ' The audit grid shows the old and new values in adjacent cells. For example, the second
        ' change reads "first text" then "second text".
        Assert.Contains("<td>first text</td><td>second text</td>", html)
        Assert.Contains(">Priority<", html)
        ' The Priority change is listed with its old value 2 and new value 4.
        Assert.Contains("<td>2</td><td>4</td>", html)
        ' a session with no software open has no audit trail to show
        Assert.DoesNotContain("second text", Admin().GetPage("SoftwareAudit.aspx"))
    End Sub

    <Fact> Public Sub CompliancePageFiltersAndExports()
        Dim s = Admin()
        Dim sla = Unique("SWSLA")
        ' An enabled Incident SLA with a unique name is added so the SLA filter has a known entry
        ' to pick.
        WebSession.DbScalar("insert into SLA (SLAName, EAModule, Enabled) values (@p0, 'Incident', 'TRUE')", sla)
        Try
            ' The checks run inside Try so the SLA row is deleted even when an assertion fails.
            ComplianceFiltersAndExports(s, sla)
        Finally
            WebSession.DbScalar("delete from SLA where SLAName = @p0", sla)
        End Try
    End Sub

    Private Shared Sub ComplianceFiltersAndExports(s As WebSession, sla As String)
        Const page = "SoftwareCompliance.aspx"
        Dim html = s.GetPage(page)
        ' the filters: licensed modules, the SLAs, violation or within
        Assert.Contains(">Incident<", html)
        Assert.Contains(">" & sla & "<", html)
        Assert.Contains(">Violation<", html)
        ' The filters are posted with no button pressed. A valid date range must raise no message
        ' and be echoed back into the form.
        html = s.PostBack(page, F("EAModule", "Incident", "SLA", sla, "Status", "Violation", "StartDate", "1/1/2026", "EndDate", "12/31/2026"))
        Assert.Equal("", Msg(html))
        Assert.Equal("1/1/2026", Field(html, "StartDate"))
        ' The chosen SLA comes back selected in its drop-down.
        Assert.Contains("<option selected=""selected"" value=""" & sla & """>", html)
        ' exported through the report stand-in, as PDF and as a spreadsheet
        Dim pdf = s.PostBack(page, F("ExportToApplication", "Adobe Acrobat (v5+)"), "PrintReport")
        ' The PDF export is returned as the response body itself, starting with the PDF header.
        Assert.StartsWith("%PDF-", pdf)
        Assert.Contains("Report: SLAStatistic.rpt", pdf)
        ' The report is run with the logged-in user as ReportAgentID.
        Assert.Contains("ReportAgentID = admin", pdf)
        ' The page is fetched again before the second export, since the last response was the PDF
        ' rather than the page.
        s.GetPage(page)
        Assert.Contains("Report: SLAStatistic.rpt", s.PostBack(page, F("ExportToApplication", "Microsoft Excel"), "PrintReport"))
    End Sub

    ' ---- rules the jobs rest on ----------------------------------------------------------------

    <Fact> Public Sub SoftwareSaveChecksQuantityAndDates()
        Dim s = Admin()
        s.GetPage("Software.aspx")
        Dim name = Unique("SWR")
        ' Quantity is checked in two ways: a decimal like 2.5 gets the Integer message, and a word
        ' like "two" gets the whole-number message.
        Assert.Contains("The Quantity is not an Integer", Msg(s.PostBack("Software.aspx", F("SoftwareName", name, "Quantity", "2.5"), "SaveSoftware")))
        Assert.Contains("The Quantity is not a whole number", Msg(s.PostBack("Software.aspx", F("SoftwareName", name, "Quantity", "two"), "SaveSoftware")))
        ' LMsg is used because the wording's case differs between translations. 13/45/2026 has no
        ' valid month or day in either order.
        Assert.Contains("the purchase date is not a proper date format", LMsg(s.PostBack("Software.aspx", F("SoftwareName", name, "Quantity", "2", "PurchaseDate", "13/45/2026"), "SaveSoftware")))
        ' None of the three refused saves may have inserted the record.
        Assert.Equal("0", Q("select count(*) from Software where SoftwareName = @p0", name))
    End Sub

    <Fact> Public Sub SoftwareDeleteAsksFirstAndRemovesItsOwnRowsAndFolder()
        Dim s = Admin()
        Dim id = OpenNewSoftware(s)
        ' A component row is needed only for its id, which serves as a second module id.
        Dim other = Q("insert into Component (Component, ComponentName) values ('keep', 'keep') returning ComponentID")
        ' rows of the software, and rows of a component that happens to have the same id
        For Each m In {"Software", "Component"}
            Dim mid = If(m = "Software", id, other)
            ' Each of the four tab tables gets one row under Software with the software id and one
            ' under Component with the component id.
            WebSession.DbScalar("insert into Finance (EAModule, EAModuleID, Description) values (@p0, " & mid & ", 'x')", m)
            WebSession.DbScalar("insert into Attribute (EAModule, EAModuleID, Attribute, AttributeValue) values (@p0, " & mid & ", 'a', 'b')", m)
            WebSession.DbScalar("insert into Association (EAModule, EAModuleID, AssociatedEAModule, AssociatedEAModuleID) values (@p0, " & mid & ", 'Incident', 1)", m)
            WebSession.DbScalar("insert into Attachments (EAModule, EAModuleID, FileName) values (@p0, " & mid & ", 'f.txt')", m)
        Next
        ' The component's association and attachment are moved onto the software's numeric id.
        ' They then differ from the software's rows only by EAModule, so a delete that ignored the
        ' module would remove them too.
        WebSession.DbScalar("update Association set EAModuleID = " & id & " where EAModule = 'Component' and EAModuleID = " & other)
        WebSession.DbScalar("update Attachments set EAModuleID = " & id & " where EAModule = 'Component' and EAModuleID = " & other)
        WebSession.DbScalar("insert into IndividualLicense (SoftwareID, LicenseName) values (" & id & ", 'L')")
        ' The attachment folder is the configured AttachmentUNC root plus "Software" and the id,
        ' the same shape as the attachment address checked in the upload test.
        Dim folder = IO.Path.Combine(Q("select AttachmentUNC from EAConfiguration where ConfigurationID = 1"), "Software" & id)
        IO.Directory.CreateDirectory(folder)
        ' A file inside makes the folder non-empty, so its removal must take the contents with it.
        IO.File.WriteAllText(IO.Path.Combine(folder, "f.txt"), "x")
        ' No keeps it
        s.PostBack("Software.aspx", Nothing, "DeleteSoftware")
        s.PostBack("Software.aspx", Nothing, "No")
        Assert.Equal("1", Q("select count(*) from Software where SoftwareID = " & id))
        ' Yes removes the record, its licences and tab rows, its folder, and writes the audit row
        s.PostBack("Software.aspx", Nothing, "DeleteSoftware")
        s.PostBack("Software.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Software where SoftwareID = " & id))
        Assert.Equal("0", Q("select count(*) from IndividualLicense where SoftwareID = " & id))
        For Each t In {"Finance", "Attribute", "Association", "Attachments"}
            Assert.Equal("0", Q("select count(*) from " & t & " where EAModule = 'Software' and EAModuleID = " & id))
        Next
        ' Yes removes the folder along with the rows.
        Assert.False(IO.Directory.Exists(folder))
        ' The delete is recorded as one Audit row with Action 'Delete' for this id.
        Assert.Equal("1", Q("select count(*) from Audit where EAModule = 'Software' and ID = " & id & " and Action = 'Delete'"))
        ' the component's association and attachment with the same id stay
        Assert.Equal("1", Q("select count(*) from Association where EAModule = 'Component' and EAModuleID = " & id))
        Assert.Equal("1", Q("select count(*) from Attachments where EAModule = 'Component' and EAModuleID = " & id))
        ' The component rows carried over to the software id are removed by hand once checked.
        WebSession.DbScalar("delete from Association where EAModule = 'Component' and EAModuleID = " & id)
        WebSession.DbScalar("delete from Attachments where EAModule = 'Component' and EAModuleID = " & id)
    End Sub

    <Fact> Public Sub LicenceSaveChecksQuantityCostAndDates()
        Dim s = Admin()
        Dim id = OpenNewSoftware(s)
        s.GetPage("SoftwareLicenses.aspx")
        ' A licence with a name but a quantity of 1.5 is refused as not an Integer.
        Assert.Contains("The Quantity is not an Integer", Msg(s.PostBack("SoftwareLicenses.aspx", F("LicenseName", "L", "Quantity", "1.5"), "SaveLicense")))
        Assert.Contains("The Cost is not a number", Msg(s.PostBack("SoftwareLicenses.aspx", F("LicenseName", "L", "Quantity", "1", "Cost", "lots"), "SaveLicense")))
        ' Cost is sent empty so the cost check passes and the expiry date is what gets refused. An
        ' empty cost is therefore accepted.
        Assert.Contains("the expiry date is not a proper date format", LMsg(s.PostBack("SoftwareLicenses.aspx", F("LicenseName", "L", "Cost", "", "ExpiryDate", "soon"), "SaveLicense")))
        ' All three refused saves leave the software without any licence.
        Assert.Equal("0", Q("select count(*) from IndividualLicense where SoftwareID = " & id))
    End Sub

    <Fact> Public Sub SearchChecksDatesAndFindsByNamePrefix()
        Dim s = Admin()
        Dim name = Unique("SWS")
        Dim id = NewSoftware(s, name, NewVendor())
        s.GetPage("SoftwareSearch.aspx")
        ' An unreadable received date is refused before any search is run.
        Assert.Contains("the received date is not a proper date format", LMsg(s.PostBack("SoftwareSearch.aspx", F("AssetID", name, "ReceivedDate", "later"), "QuickSearch")))
        ' The name minus its last two characters still finds it; for example, "SWS-5678901234" is
        ' searched as "SWS-56789012". The date is cleared so it no longer blocks the search.
        Dim html = s.PostBack("SoftwareSearch.aspx", F("AssetID", name.Substring(0, name.Length - 2), "ReceivedDate", ""), "QuickSearch")
        Assert.Contains(">" & name & "<", html)
        ' A term that is not a prefix of the name must not list it.
        Assert.DoesNotContain(">" & name & "<", s.PostBack("SoftwareSearch.aspx", F("AssetID", "no-such-" & name), "QuickSearch"))
    End Sub

    <Fact> Public Sub SearchOpensTheRowClickedNotTheNewest()
        Dim s = Admin()
        Dim vendor = NewVendor()
        Dim name = Unique("QA")
        Dim id = NewSoftware(s, name, vendor)
        ' A second, newer software is saved after the first, so opening must follow the clicked
        ' row rather than the latest record.
        NewSoftware(s, Unique("SWN"), vendor)
        Assert.Equal(id, Field(OpenSoftware(s, id, name), "DBID"))
    End Sub

    ' The Software association and schedule pages.

    <Fact> Public Sub AssociationOpenedForChangeKeepsItsOtherEnd()
        Dim s = Admin()
        Dim other = NewSoftware(s, Unique("SWO"), NewVendor())
        Dim id = OpenNewSoftware(s)
        Const page = "SoftwareAssociations.aspx"
        s.GetPage(page)
        s.PostBack(page, F("AssociatedEAModule", "Software", "AssociatedID", other, "EAModuleID", other,
                           "AssociationType", "Related To", "Status", "Valid", "Description", "first"), "AddAssociation")
        ' Selecting the row loads the association, its other end included, into the form.
        s.PostBack(page, Nothing, eventTarget:="DataGrid1$ctl02$ctl01")
        ' Only the description is posted. No message means the required module id was taken from
        ' the selected row.
        Assert.Equal("", Msg(s.PostBack(page, F("Description", "changed"), "AddAssociation")))
        ' The associated id is still the other software's, and the description is replaced.
        Assert.Equal(other & "|changed", Q("select AssociatedEAModuleID||'|'||Description from Association where EAModule = 'Software' and EAModuleID = " & id))
    End Sub

    <Fact> Public Sub ScheduleTierListsKeepOneBlankOnPostBack()
        Dim s = Admin()
        OpenNewSoftware(s)
        Const page = "SoftwareSchedule.aspx"
        s.GetPage(page)
        ' Two plain postbacks with no button exercise the list rebuilding that happens on every
        ' postback.
        s.PostBack(page, F("Name", "x"))
        Dim html = s.PostBack(page, F("Name", "y"))
        ' Singleline lets the lazy match span the options up to the first closing tag. If Tier2
        ' were missing, the group would be "" and the count 0, failing the check.
        Dim tier2 = Regex.Match(html, "<select\b[^>]*name=""Tier2""[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        ' Exactly one option, the blank, must remain after two postbacks.
        Assert.Equal(1, Regex.Matches(tier2, "<option").Count)
    End Sub

    ' Attribute search, status reasons of an opened software, an attachment name with an apostrophe.

    <Fact> Public Sub AttributeSearchListsOnlyTheMatchingAttributes()
        Dim s = Admin()
        Dim id = OpenNewSoftware(s)
        ' Two attributes are inserted directly: only "Language Pack" starts with the search text
        ' "Lang".
        WebSession.DbScalar("insert into Attribute (EAModule, EAModuleID, Attribute, AttributeValue) values ('Software', " & id & ", 'Seats', '10'), ('Software', " & id & ", 'Language Pack', 'fr')")
        s.GetPage("SoftwareAttributes.aspx")
        Dim html = s.PostBack("SoftwareAttributes.aspx", F("Attribute", "Lang"), "Search")
        Assert.Contains("<td>Language Pack</td>", html)
        Assert.DoesNotContain("<td>Seats</td>", html)
    End Sub

    <Fact> Public Sub OpenedSoftwareListsTheStatusReasonsAndKeepsItsOwn()
        Dim s = Admin()
        ' An extra reason for Deployed is added so the list offers more than the record's own
        ' reason.
        WebSession.DbScalar("insert into StatusReason (EAModule, Status, Reason) values ('Software', 'Deployed', 'Patched')")
        Try
            Dim name = Unique("SWR")
            Dim id = NewSoftware(s, name, NewVendor())
            Dim html = OpenSoftware(s, id, name)
            ' The opened record's status reasons include the added one.
            Assert.Contains(">Patched</option>", html)
            ' The record's own reason "Installed" stays selected, not the first one listed.
            Assert.Equal("Installed", Field(html, "StatusReason"))
            s.PostBack("Software.aspx", F("Description", "reason kept"), "SaveSoftware")
            ' Saving another field leaves the stored reason unchanged.
            Assert.Equal("Installed", Q("select StatusReason from Software where SoftwareID = " & id))
        Finally
            ' Runs in Finally so the shared StatusReason table is restored even when an assertion
            ' fails.
            WebSession.DbScalar("delete from StatusReason where EAModule = 'Software' and Reason = 'Patched'")
        End Try
    End Sub

    <Fact> Public Sub AttachmentWithAnApostropheOpensItsOwnAddress()
        Dim s = Admin()
        Dim id = OpenNewSoftware(s)
        Const page = "SoftwareAttachments.aspx"
        ' The name carries an apostrophe, which must be escaped inside the script's quoted
        ' address.
        Dim name = Unique("o'brien") & ".txt"
        PostFile(s, page, s.GetPage(page), "AddAttachment", name, "notes")
        s.GetPage(page)
        ' The greedy group runs to the last "')", so an escaped apostrophe inside the address does
        ' not end the match early.
        Dim m = Regex.Match(s.PostBack(page, F("AttachmentList", name), "ShowAttachment"), "window\.open\('(.*)'\)")
        Assert.True(m.Success)
        Assert.EndsWith("/Software" & id & "/" & name, Regex.Unescape(m.Groups(1).Value))
    End Sub

End Class
