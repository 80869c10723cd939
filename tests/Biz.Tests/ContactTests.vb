Imports System.Diagnostics
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>A browser with one cookie session: form postbacks (as WebSession) plus file uploads.</summary>
Public Class OrgBrowser
    Private ReadOnly Client As HttpClient
    Private ReadOnly Pages As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Property Url As Uri
    Public Property Status As HttpStatusCode

    Public Sub New()
        Client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(WebSession.BaseUrl), .Timeout = TimeSpan.FromMinutes(5)}
    End Sub

    Public Function GetPage(path As String) As String
        Return Keep(path, Client.GetAsync(path).Result)
    End Function

    Private Function Form(path As String, fields As Dictionary(Of String, String), button As String, target As String) As Dictionary(Of String, String)
        Dim html As String = Nothing
        If Not Pages.TryGetValue(path, html) Then html = GetPage(path)
        Dim f = WebSession.FormValues(html)
        f("__EVENTTARGET") = target
        f("__EVENTARGUMENT") = ""
        If button IsNot Nothing Then f(button) = button
        If fields IsNot Nothing Then
            For Each kv In fields : f(kv.Key) = kv.Value : Next
        End If
        Return f
    End Function

    ''' <summary>Clicks a button (or posts for target, a list or link) with fields changed.</summary>
    Public Function Post(path As String, Optional fields As Dictionary(Of String, String) = Nothing, Optional button As String = Nothing, Optional target As String = "") As String
        Return Keep(path, Client.PostAsync(path, New FormUrlEncodedContent(Form(path, fields, button, target))).Result)
    End Function

    ''' <summary>Clicks button with a file chosen in the file field.</summary>
    Public Function Upload(path As String, fields As Dictionary(Of String, String), button As String, fileField As String, fileName As String, content As String) As String
        Dim body As New MultipartFormDataContent()
        For Each kv In Form(path, fields, button, "")
            body.Add(New StringContent(kv.Value), kv.Key)
        Next
        body.Add(New ByteArrayContent(Text.Encoding.UTF8.GetBytes(content)), fileField, fileName)
        Return Keep(path, Client.PostAsync(path, body).Result)
    End Function

    ''' <summary>Clicks the first cell's link of a grid row (row 0 = first data row).</summary>
    Public Function GridClick(path As String, Optional row As Integer = 0) As String
        Return Post(path, target:=String.Format("DataGrid1$ctl{0:00}$ctl00", row + 2))
    End Function

    Public Function Login(user As String, password As String) As String
        GetPage("Login.aspx")
        Return Post("Login.aspx", New Dictionary(Of String, String) From {{"LoginID", user}, {"Password", password}}, "LoginButton")
    End Function

    Public Function Field(path As String, name As String) As String
        Dim v As String = Nothing
        WebSession.FormValues(Pages(path)).TryGetValue(name, v)
        Return v
    End Function

    Private Function Keep(path As String, response As HttpResponseMessage) As String
        Status = response.StatusCode
        Url = response.RequestMessage.RequestUri
        Dim html = response.Content.ReadAsStringAsync().Result
        Pages(path) = html
        Pages(Url.PathAndQuery.TrimStart("/"c)) = html
        Return html
    End Function
End Class

''' <summary>The organisation record pages: page, save/search/delete buttons, attribute save button, parent lists.</summary>
Public Class OrgPage
    Public Entity, Page, Save, Search, Delete, SaveAttribute, Clear As String
    Public Parents As String()
    Public Shared ReadOnly All As New Dictionary(Of String, OrgPage) From {
        {"Company", New OrgPage With {.Entity = "Company", .Clear = "ClearCompanyInfo", .Page = "Company.aspx", .Save = "SaveCompany", .Search = "SearchCompany", .Delete = "DeleteCompany", .SaveAttribute = "SaveAttribute", .Parents = {}}},
        {"BusinessUnit", New OrgPage With {.Entity = "BusinessUnit", .Clear = "ClearBusinessUnitInfo", .Page = "BusinessUnit.aspx", .Save = "SaveBusinessUnit", .Search = "SearchBusinessUnit", .Delete = "DeleteBusinessUnit", .SaveAttribute = "SaveBusinessUnitAttribute", .Parents = {"CompanyDropDown"}}},
        {"Site", New OrgPage With {.Entity = "Site", .Clear = "ClearOfficeInfo", .Page = "Site.aspx", .Save = "SaveOffice", .Search = "SearchOffice", .Delete = "DeleteOffice", .SaveAttribute = "SaveAttribute", .Parents = {"CompanyDropDown", "BusinessUnitDropDown"}}},
        {"Organization", New OrgPage With {.Entity = "Organization", .Clear = "ClearCompanyInfo", .Page = "Organization.aspx", .Save = "SaveCompany", .Search = "SearchOrganization", .Delete = "DeleteCompany", .SaveAttribute = "SaveAttribute", .Parents = {"CompanyDropDown", "BusinessUnitDropDown", "SiteDropDown"}}},
        {"Department", New OrgPage With {.Entity = "Department", .Clear = "ClearCompanyInfo", .Page = "Department.aspx", .Save = "SaveDepartment", .Search = "SearchCompany", .Delete = "DeleteDepartment", .SaveAttribute = "SaveAttribute", .Parents = {"CompanyDropDown", "BusinessUnitDropDown", "SiteDropDown", "OrganizationDropDown"}}}}
End Class

Public Class ContactTests
    ' Steps as a user takes them: build a company with a business unit, site, organisation and department under it.
    Private Shared Function F(ParamArray kv() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To kv.Length - 2 Step 2 : d(kv(i)) = kv(i + 1) : Next
        Return d
    End Function

    Private Shared Function Unique() As String
        Return Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>The first value of a query as text (Nothing for NULL); args bind to @p0, @p1, ...</summary>
    Private Shared Function Db(sql As String, ParamArray args() As Object) As String
        Dim v = WebSession.DbScalar(sql, args)
        Return If(v Is Nothing OrElse IsDBNull(v), Nothing, v.ToString())
    End Function

    ''' <summary>Opens the page, clears it, picks each parent in turn (each pick fills the next list), types the name, saves; returns the new ID.</summary>
    Private Shared Function Create(b As OrgBrowser, entity As String, name As String, parentIds As IList(Of Integer)) As Integer
        Dim p = OrgPage.All(entity)
        b.GetPage(p.Page)
        b.Post(p.Page, button:=p.Clear)
        For i = 0 To p.Parents.Length - 1
            Dim html = b.Post(p.Page, F(p.Parents(i), parentIds(i).ToString()), target:=p.Parents(i))
            If i < p.Parents.Length - 1 Then Assert.Matches("name=""" & p.Parents(i + 1) & """[^>]*>.*?<option[^>]*value=""" & parentIds(i + 1) & """", Regex.Replace(html, "\s+", " "))
        Next
        b.Post(p.Page, F("Name", name), p.Save)
        Return CInt(Db("select " & entity & "ID from " & entity & " where " & entity & "Name = @p0", name))
    End Function

    ''' <summary>Searches by name and opens the first row found.</summary>
    Private Shared Function FindAndOpen(b As OrgBrowser, entity As String, name As String) As String
        Dim p = OrgPage.All(entity)
        b.GetPage(p.Page)
        Dim html = b.Post(p.Page, F("Name", name), p.Search)
        Assert.Contains(">" & name & "<", html)
        html = b.GridClick(p.Page)
        Assert.Equal(name, b.Field(p.Page, "Name"))
        Return html
    End Function

    Private Shared Function Chain(b As OrgBrowser, u As String) As List(Of Integer)
        Dim ids As New List(Of Integer)
        For Each e In {"Company", "BusinessUnit", "Site", "Organization", "Department"}
            ids.Add(Create(b, e, e.Substring(0, 3) & u, ids))
        Next
        Return ids
    End Function

    Private Shared Function Admin() As OrgBrowser
        Dim b As New OrgBrowser()
        b.Login("admin", "admin")
        Return b
    End Function

    ' An agent (password pw) in a group of his own that holds the given rights, each "Type Module"; returns the group's ID.
    Private Shared Function AgentWithRights(id As String, name As String, ParamArray rights() As String) As Integer
        Db("insert into Agents (AgentID, Name, AgentPassword, Status, Language) values (@p0, @p1, 'pw', 'Logged Out', 'English')", id, name)
        Dim g = CInt(Db("insert into Groups (GroupName, GroupStatus) values (@p0, 'Active') returning GroupID", id))
        Db("insert into GroupMembers (GroupID, AgentID) values (@p0, @p1)", g, id)
        For Each r In rights
            Db("insert into GroupPermissions (GroupID, PermissionType, EAModule) values (@p0, @p1, @p2)", g, r.Split(" "c)(0), r.Split(" "c)(1))
        Next
        Return g
    End Function

    ' Job: a company is created, found, changed (its new name reaching its children) and deleted;
    ' the harmless mistake: saving without a name.
    <Fact> Public Sub CompanyIsCreatedFoundRenamedAndDeleted()
        Dim b = Admin(), u = Unique()
        b.GetPage("Company.aspx")
        Assert.Contains("Please enter the Company Name", b.Post("Company.aspx", F("Name", ""), "SaveCompany"))
        Dim ids = Chain(b, u)
        FindAndOpen(b, "Company", "Com" & u)
        b.Post("Company.aspx", F("Name", "ComNew" & u), "SaveCompany")
        Assert.Equal("ComNew" & u, Db("select CompanyName from Company where CompanyID = @p0", ids(0)))
        For Each child In {"BusinessUnit", "Site", "Organization", "Department"}
            Assert.Equal("ComNew" & u, Db("select CompanyName from " & child & " where CompanyID = @p0", ids(0)))
        Next
        FindAndOpen(b, "Company", "ComNew" & u)
        b.Post("Company.aspx", button:="DeleteCompany")
        b.Post("Company.aspx", button:="Yes")
        Assert.Equal("0", Db("select count(*) from Company where CompanyID = @p0", ids(0)))
        Assert.Null(Db("select CompanyName from BusinessUnit where BusinessUnitID = @p0", ids(1)))
    End Sub

    ' Rule: a new name typed with a trailing space reaches the company's children as saved, trimmed.
    <Fact> Public Sub CompanyRenamedWithATrailingSpaceKeepsItsChildrenInStep()
        Dim b = Admin(), u = Unique()
        Dim ids As New List(Of Integer) From {Create(b, "Company", "Com" & u, {})}
        ids.Add(Create(b, "BusinessUnit", "Bus" & u, ids))
        FindAndOpen(b, "Company", "Com" & u)
        b.Post("Company.aspx", F("Name", "ComNew" & u & " "), "SaveCompany")
        Assert.Equal("ComNew" & u, Db("select CompanyName from BusinessUnit where BusinessUnitID = @p0", ids(1)))
    End Sub

    ' Rule: so does a new organisation name: its departments get it as saved, trimmed.
    <Fact> Public Sub OrganizationRenamedWithATrailingSpaceKeepsItsChildrenInStep()
        Dim b = Admin(), u = Unique()
        Dim ids = Chain(b, u)
        FindAndOpen(b, "Organization", "Org" & u)
        b.Post("Organization.aspx", F("Name", "OrgNew" & u & " "), "SaveCompany")
        Assert.Equal("OrgNew" & u, Db("select OrganizationName from Department where DepartmentID = @p0", ids(4)))
    End Sub

    ' Rule: a status changed before a look-up is still picked on the way back, and is saved.
    <Fact> Public Sub CompanyStatusPickedBeforeALookUpIsSaved()
        Dim b = Admin(), u = Unique()
        Dim id = Create(b, "Company", "Com" & u, {})
        FindAndOpen(b, "Company", "Com" & u)
        b.Post("Company.aspx", F("Status", "Supplier"), "SaveCompany")
        FindAndOpen(b, "Company", "Com" & u)
        b.Post("Company.aspx", F("Status", "Vendor"), "BusinessUnitLookUp")
        b.GetPage("Company.aspx")
        b.Post("Company.aspx", button:="SaveCompany")
        Assert.Equal("Vendor", Db("select Status from Company where CompanyID = @p0", id))
    End Sub

    ' Job: under a company a business unit, a site, an organisation and a department, each with the
    ' cascades that fill the next list, found, changed and deleted.
    <Theory>
    <InlineData("BusinessUnit", 1)>
    <InlineData("Site", 2)>
    <InlineData("Organization", 3)>
    <InlineData("Department", 4)>
    Public Sub LevelIsCreatedFoundRenamedAndDeleted(entity As String, level As Integer)
        Dim b = Admin(), u = Unique()
        Dim ids = Chain(b, u)
        Dim name = entity.Substring(0, 3) & u, newName = entity.Substring(0, 3) & "New" & u
        Assert.Equal("Com" & u, Db("select CompanyName from " & entity & " where " & entity & "ID = @p0", ids(level)))
        FindAndOpen(b, entity, name)
        ' The page says so in a message box (its text comes from the translations) and saves nothing.
        Assert.Contains("<script language=""vbscript"">MsgBox", b.Post(OrgPage.All(entity).Page, F("Name", ""), OrgPage.All(entity).Save))
        Assert.Equal(name, Db("select " & entity & "Name from " & entity & " where " & entity & "ID = @p0", ids(level)))
        b.Post(OrgPage.All(entity).Page, F("Name", newName), OrgPage.All(entity).Save)
        Assert.Equal(newName, Db("select " & entity & "Name from " & entity & " where " & entity & "ID = @p0", ids(level)))
        If level < 4 Then Assert.Equal(newName, Db("select " & entity & "Name from Department where DepartmentID = @p0", ids(4)))
        FindAndOpen(b, entity, newName)
        b.Post(OrgPage.All(entity).Page, button:=OrgPage.All(entity).Delete)
        b.Post(OrgPage.All(entity).Page, button:="Yes")
        Assert.Equal("0", Db("select count(*) from " & entity & " where " & entity & "ID = @p0", ids(level)))
    End Sub

    ' Rule: deleting a level deletes the associations on either side of it, and no company's.
    <Theory>
    <InlineData("BusinessUnit", 1)>
    <InlineData("Site", 2)>
    <InlineData("Organization", 3)>
    <InlineData("Department", 4)>
    Public Sub LevelDeleteTakesItsOwnAssociationsOnly(entity As String, level As Integer)
        Dim b = Admin(), u = Unique()
        Dim ids = Chain(b, u)
        Dim add = "insert into Association (EAModule, EAModuleID, AssociatedEAModule, AssociatedEAModuleID, PrimaryAssociationType) values ('Asset', 1, @p0, @p1, @p2)"
        Db(add, entity, ids(level), "to " & u)
        Db(add, "Company", ids(level), "co " & u)
        FindAndOpen(b, entity, entity.Substring(0, 3) & u)
        b.Post(OrgPage.All(entity).Page, button:=OrgPage.All(entity).Delete)
        b.Post(OrgPage.All(entity).Page, button:="Yes")
        Assert.Equal("0", Db("select count(*) from Association where PrimaryAssociationType = @p0", "to " & u))
        Assert.Equal("1", Db("select count(*) from Association where PrimaryAssociationType = @p0", "co " & u))
        Db("delete from Association where PrimaryAssociationType = @p0", "co " & u)
    End Sub

    ' Rule: a department's date emptied and saved is stored empty; deleting the department leaves the
    ' attachment folder of the company with the same ID alone.
    <Fact> Public Sub DepartmentDateClearedAndDeleteKeepsTheSameIdCompanysFiles()
        Dim b = Admin(), u = Unique()
        Dim ids = Chain(b, u)
        FindAndOpen(b, "Department", "Dep" & u)
        b.Post("Department.aspx", F("StartDate", "2024-01-15"), "SaveDepartment")
        Assert.NotNull(Db("select StartDate from Department where DepartmentID = @p0", ids(4)))
        b.Post("Department.aspx", F("StartDate", ""), "SaveDepartment")
        Assert.Null(Db("select StartDate from Department where DepartmentID = @p0", ids(4)))
        Dim keep = IO.Path.Combine(Db("select AttachmentUNC from EAConfiguration"), "Company" & ids(4), "keep" & u & ".txt")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(keep)) : IO.File.WriteAllText(keep, u)
        b.Post("Department.aspx", button:="DeleteDepartment")
        b.Post("Department.aspx", button:="Yes")
        Assert.Equal("0", Db("select count(*) from Department where DepartmentID = @p0", ids(4)))
        Assert.True(IO.File.Exists(keep), "company files kept")
        IO.File.Delete(keep)
    End Sub

    ' Job: on each record page an attachment, an attribute and a journal entry are added and deleted.
    <Theory>
    <InlineData("Company")>
    <InlineData("BusinessUnit")>
    <InlineData("Site")>
    <InlineData("Organization")>
    <InlineData("Department")>
    Public Sub RecordTabsAddAndDelete(entity As String)
        Dim b = Admin(), u = Unique()
        Dim ids = Chain(b, u)
        Dim p = OrgPage.All(entity)
        Dim id = ids(Array.IndexOf({"Company", "BusinessUnit", "Site", "Organization", "Department"}, entity))
        FindAndOpen(b, entity, entity.Substring(0, 3) & u)
        If entity = "Organization" Then
            ' An attribute name longer than its column is not saved, and the user is told.
            b.Post(p.Page, button:="AttributesButton")
            Assert.Contains("MsgBox", b.Post(p.Page, F("Attribute", New String("x"c, 256), "AttributeValue", "Gold"), p.SaveAttribute))
        End If
        TabsAddAndDelete(b, p.Page, entity, id, p.SaveAttribute, u)
    End Sub

    Public Shared Sub TabsAddAndDelete(b As OrgBrowser, page As String, entity As String, id As Integer, saveAttribute As String, u As String)
        b.Post(page, button:="JournalEntriesButton")
        b.Post(page, F("JournalEntry", "note " & u), "SaveJournal")
        Assert.Equal("1", Db("select count(*) from JournalEntry where EAModule = @p0 and EAModuleID = @p1 and JournalEntry = @p2", entity, id, "note " & u))
        b.GridClick(page)
        b.Post(page, button:="DeleteJournalEntry")
        b.Post(page, button:="DeleteJournalEntryYes")
        Assert.Equal("0", Db("select count(*) from JournalEntry where EAModule = @p0 and EAModuleID = @p1", entity, id))

        b.Post(page, button:="AttributesButton")
        b.Post(page, F("Attribute", "Tier" & u, "AttributeValue", "Gold"), saveAttribute)
        Assert.Equal("Gold", Db("select AttributeValue from Attribute where EAModule = @p0 and EAModuleID = @p1 and Attribute = @p2", entity, id, "Tier" & u))
        b.GridClick(page)
        b.Post(page, button:="DeleteAttribute")
        b.Post(page, button:="DeleteAttributeYes")
        Assert.Equal("0", Db("select count(*) from Attribute where EAModule = @p0 and EAModuleID = @p1", entity, id))

        b.Post(page, button:="Attachments")
        b.Upload(page, F("AttachmentComments", "file " & u), "AddAttachment", "FileInput", "note" & u & ".txt", "hello " & u)
        Dim file = (Db("select FileName from Attachments where EAModule = @p0 and EAModuleID = @p1", entity, id))
        Assert.EndsWith("note" & u & ".txt", file)
        b.GridClick(page)
        Assert.Equal("hello " & u, b.Post(page, button:="SaveToDisk"))
        b.GetPage(page) : b.Post(page, button:="Attachments") : b.GridClick(page)
        b.Post(page, button:="DeleteAttachment")
        b.Post(page, button:="DeleteYes")
        Assert.Equal("0", Db("select count(*) from Attachments where EAModule = @p0 and EAModuleID = @p1", entity, id))
    End Sub

    ' Rule: each pick in a parent list fills the next list with that parent's children only.
    <Fact> Public Sub CascadeListsOnlyTheChosenParentsChildren()
        Dim b = Admin(), u = Unique(), v = Unique()
        Dim a = Chain(b, u), other = Chain(b, v)
        b.GetPage("Department.aspx")
        Dim html = b.Post("Department.aspx", F("CompanyDropDown", a(0).ToString()), target:="CompanyDropDown")
        Dim list = Regex.Match(html, "<select[^>]*name=""BusinessUnitDropDown""[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Assert.Contains("Bus" & u, list)
        Assert.DoesNotContain("Bus" & v, list)
        ' An organisation straight under each company: after switching companies only the chosen one's is listed.
        Db("insert into Organization (OrganizationName, CompanyID) values (@p0, @p1), (@p2, @p3) returning 1", "Top" & u, a(0), "Top" & v, other(0))
        b.Post("Department.aspx", F("CompanyDropDown", other(0).ToString()), target:="CompanyDropDown")
        html = b.Post("Department.aspx", F("CompanyDropDown", a(0).ToString()), target:="CompanyDropDown")
        list = Regex.Match(html, "<select[^>]*name=""OrganizationDropDown""[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Assert.Contains("Top" & u, list)
        Assert.DoesNotContain("Top" & v, list)
    End Sub

    ' Creates a contact in the chain's department (each pick fills the next list); returns its Contact_ID.
    Private Shared Function CreateContact(b As OrgBrowser, ids As List(Of Integer), contactId As String, lastName As String, Optional phone As String = "555-0100") As String
        b.GetPage("Contact.aspx")
        b.Post("Contact.aspx", button:="ClearContactButton")
        Dim lists = {"CompanyDropDown", "BusinessUnitDropdown", "SiteDropDown", "OrganizationDropDown"}
        For i = 0 To 3
            b.Post("Contact.aspx", F(lists(i), ids(i).ToString()), target:=lists(i))
        Next
        b.Post("Contact.aspx", F("ContactID", contactId, "FirstName", "Ann", "LastName", lastName, "Email", contactId & "@example.test",
                                 "Phone", phone, "Password", "pw" & contactId, "DepartmentDropDown", ids(4).ToString()), "SaveContactButton")
        Return Db("select Contact_ID from Contact where ContactID = @p0", contactId)
    End Function

    Private Shared Sub OpenContact(b As OrgBrowser, lastName As String)
        b.GetPage("Contact.aspx")
        b.Post("Contact.aspx", button:="ClearContactButton")
        Assert.Contains(lastName, b.Post("Contact.aspx", F("LastName", lastName), "SearchContactButton"))
        b.GridClick("Contact.aspx")
        Assert.Equal(lastName, b.Field("Contact.aspx", "LastName"))
    End Sub

    ' Job: a contact is created in that organisation, found, changed, chosen for an incident and
    ' deleted; the harmless mistake: saving without a phone number.
    <Fact> Public Sub ContactIsCreatedFoundChangedChosenAndDeleted()
        Dim b = Admin(), u = Unique()
        Dim ids = Chain(b, u)
        Assert.Null(CreateContact(b, ids, "c" & u, "L" & u, phone:=""))
        Assert.Contains("Please enter the Phone Number", b.Post("Contact.aspx", button:="SaveContactButton"))
        Dim id = CreateContact(b, ids, "c" & u, "L" & u)
        Assert.Equal("Org" & u & "|Dep" & u, Db("select OrganizationName || '|' || DepartmentName from Contact where Contact_ID = @p0", CInt(id)))
        OpenContact(b, "L" & u)
        b.Post("Contact.aspx", F("FirstName", "Anne"), "SaveContactButton")
        Assert.Equal("Anne", Db("select FirstName from Contact where Contact_ID = @p0", CInt(id)))
        OpenContact(b, "L" & u)
        b.Post("Contact.aspx", button:="SelectContact")
        Assert.EndsWith("/Incident.aspx", b.Url.AbsolutePath)
        ' The delete removes the contact's own attachment folder, not the same-numbered company's.
        Dim unc = Db("select AttachmentUNC from EAConfiguration")
        For Each d In {"Contact", "Company"} : IO.Directory.CreateDirectory(IO.Path.Combine(unc, d & id)) : IO.File.WriteAllText(IO.Path.Combine(unc, d & id, u & ".txt"), u) : Next
        OpenContact(b, "L" & u)
        b.Post("Contact.aspx", button:="DeleteContactButton")
        b.Post("Contact.aspx", button:="Yes")
        Assert.Equal("0", Db("select count(*) from Contact where ContactID = @p0", "c" & u))
        Assert.False(IO.Directory.Exists(IO.Path.Combine(unc, "Contact" & id)))
        Assert.True(IO.File.Exists(IO.Path.Combine(unc, "Company" & id, u & ".txt"))) : IO.File.Delete(IO.Path.Combine(unc, "Company" & id, u & ".txt"))
    End Sub

    ' Rule: a state picked before a look-up is still picked on the way back, and is saved.
    <Fact> Public Sub ContactStatePickedBeforeALookUpIsSaved()
        Dim b = Admin(), u = Unique()
        Dim id = Db("insert into Contact (ContactID, FirstName, LastName, Phone, Email, StateProv) values (@p0, 'Ann', @p1, '555-0100', @p2, 'Ontario') returning Contact_ID", "c" & u, "L" & u, "c" & u & "@example.test")
        OpenContact(b, "L" & u)
        b.Post("Contact.aspx", F("State", "Quebec"), target:="FrequentlyAsked")
        b.GetPage("Contact.aspx")
        b.Post("Contact.aspx", button:="SaveContactButton")
        Assert.Equal("Quebec", Db("select StateProv from Contact where Contact_ID = @p0", CInt(id)))
    End Sub

    ' Job: on the contact page an attachment, an attribute and a journal entry are added and deleted.
    <Fact> Public Sub ContactTabsAddAndDelete()
        Dim b = Admin(), u = Unique()
        Dim id = CreateContact(b, Chain(b, u), "c" & u, "L" & u)
        OpenContact(b, "L" & u)
        TabsAddAndDelete(b, "Contact.aspx", "Contact", CInt(id), "SaveAttribute", u)
    End Sub

    ' Job: a signed-in contact lists their own open incidents, then only the open priority 1 ones, from their
    ' profile page's two links (ContactSearch.aspx), and opens one as a request.
    <Fact> Public Sub ContactListsOwnOpenAndPriority1IncidentsAndOpensOne()
        Dim u = Unique()
        Db("insert into Contact (ContactID, ContactPassword, FirstName, LastName) values (@p0, 'pw', 'Ann', @p1) returning 1", "c" & u, "L" & u)
        For Each row In {({"open", "Open", "3"}), ({"urgent", "Open", "1"}), ({"closed", "Closed", "1"})}
            Db("insert into Incident (Summary, Status, Priority, ContactID) values (@p0, @p1, @p2, @p3) returning 1", row(0) & " " & u, row(1), CInt(row(2)), "c" & u)
        Next
        Dim c As New OrgBrowser()
        c.Login("c" & u, "pw")
        c.GetPage("ChangeContactProfile.aspx")
        Dim html = c.Post("ChangeContactProfile.aspx", target:="LinkButton2")
        Assert.Equal("/ContactSearch.aspx", c.Url.AbsolutePath)
        Assert.Contains("open " & u, html) : Assert.Contains("urgent " & u, html) : Assert.DoesNotContain("closed " & u, html)
        c.GetPage("ChangeContactProfile.aspx")
        html = c.Post("ChangeContactProfile.aspx", target:="LinkButton1")
        Assert.Contains("urgent " & u, html) : Assert.DoesNotContain("open " & u, html) : Assert.DoesNotContain("closed " & u, html)
        c.GridClick("ContactSearch.aspx")
        Assert.Equal("/ServiceRequest.aspx", c.Url.AbsolutePath)
        Assert.Equal("urgent " & u, c.Field("ServiceRequest.aspx", "Summary"))
    End Sub

    ' Job: a contact is e-mailed with an attachment from its incident: the mail reaches the loopback
    ' SMTP server and a work-log entry is written. The way in is the Incident page.
    <Fact> Public Sub ContactIsEMailedWithAnAttachment()
        Dim b = Admin(), u = Unique()
        CreateContact(b, Chain(b, u), "c" & u, "L" & u)
        Dim incident = CInt(Db("insert into Incident (Summary, Status, ContactID, FirstName, LastName) values (@p0, 'Open', @p1, 'Ann', @p2) returning IncidentID", "mail " & u, "c" & u, "L" & u))
        OpenContact(b, "L" & u)
        Assert.Contains("mail " & u, b.Post("Contact.aspx", target:="ShowOpenIncidents"))
        b.GridClick("Contact.aspx")
        Assert.Equal("/Incident.aspx", b.Url.AbsolutePath)
        Assert.True(b.Status = HttpStatusCode.OK, "the incident opens on Incident.aspx")
        b.Post("Incident.aspx", button:="EMailContact")
        Assert.EndsWith("/EMailContact.aspx", b.Url.AbsolutePath)
        b.Upload("EMailContact.aspx", Nothing, "AddAttachment", "FileInput", "att" & u & ".txt", "attached " & u)
        Assert.Equal("1", Db("select count(*) from Attachments where EAModule = 'Incident' and EAModuleID = @p0 and Comments = 'EMail Contact Attachment'", incident))
        b.Post("EMailContact.aspx", F("EMailAddress", "c" & u & "@example.test", "Subject", "Hello " & u, "FreeTextBox1", "Body " & u), "SendFeedback")
        Assert.Contains("E-Mail sent to c" & u & "@example.test", Db("select Comments from IncidentWorkLog where IncidentID = @p0", incident))
        Dim mail = IO.Directory.GetFiles(MailDir()).Select(Function(f) IO.File.ReadAllText(f)).FirstOrDefault(Function(m) m.Contains("Subject: Hello " & u))
        Assert.NotNull(mail)
        Assert.Contains("filename=""att" & u & ".txt""", mail)
    End Sub

    ' The loopback SMTP server's mailbox: BIZ_MAIL/new (./test sets BIZ_MAIL to the maildir, var/mail), else var/mail/new of the checkout the tests run from, else /work/main's.
    Private Shared Function MailDir() As String
        Dim d = Environment.GetEnvironmentVariable("BIZ_MAIL")
        If Not String.IsNullOrEmpty(d) Then Return IO.Path.Combine(d, "new")
        Dim dir = New IO.DirectoryInfo(AppContext.BaseDirectory)
        While dir IsNot Nothing
            If IO.Directory.Exists(IO.Path.Combine(dir.FullName, "var", "mail", "new")) Then Return IO.Path.Combine(dir.FullName, "var", "mail", "new")
            dir = dir.Parent
        End While
        Return "/work/main/var/mail/new"
    End Function

    ' Job: the contact console opens its pages (buttons and their picture buttons alike).
    <Theory>
    <InlineData("Company", "ImageButton2", "Company.aspx")>
    <InlineData("BusinessUnit", "Imagebutton1", "BusinessUnit.aspx")>
    <InlineData("Sites", "Imagebutton3", "Site.aspx")>
    <InlineData("Organizations", "Imagebutton4", "Organization.aspx")>
    <InlineData("Departments", "Imagebutton5", "Department.aspx")>
    <InlineData("Contact", "Imagebutton6", "Contact.aspx")>
    Public Sub ContactConsoleOpensItsPages(button As String, picture As String, page As String)
        Dim b = Admin()
        b.GetPage("ContactManagementConsole.aspx")
        b.Post("ContactManagementConsole.aspx", button:=button)
        Assert.Equal("/" & page, b.Url.AbsolutePath)
        Assert.Equal(HttpStatusCode.OK, b.Status)
        b.GetPage("ContactManagementConsole.aspx")
        b.Post("ContactManagementConsole.aspx", F(picture & ".x", "3", picture & ".y", "3"))
        Assert.Equal("/" & page, b.Url.AbsolutePath)
    End Sub

    ' Job: a contact signs in and changes their own profile; the harmless mistake: a blank e-mail address.
    <Fact> Public Sub ContactChangesOwnProfile()
        Dim a = Admin(), u = Unique()
        Dim id = CreateContact(a, Chain(a, u), "c" & u, "L" & u)
        Dim c As New OrgBrowser()
        c.Login("c" & u, "pwc" & u)
        c.GetPage("ChangeContactProfile.aspx")
        Assert.Equal("c" & u, c.Field("ChangeContactProfile.aspx", "ContactID"))
        Assert.Contains("Please enter the E-Mail Address", c.Post("ChangeContactProfile.aspx", F("Email", ""), "SaveSettings"))
        c.Post("ChangeContactProfile.aspx", F("Email", "new" & u & "@example.test", "City", "Springfield"), "SaveSettings")
        Assert.Equal("new" & u & "@example.test|Springfield", Db("select EMail || '|' || City from Contact where Contact_ID = @p0", CInt(id)))
        Assert.Equal("Springfield", c.Field("ChangeContactProfile.aspx", "City"))
        ' The language list was saved as shown (blank): the pages still speak English.
        Assert.Contains("Please enter the E-Mail Address", c.Post("ChangeContactProfile.aspx", F("Email", ""), "SaveSettings"))
        ' A pager number too long for its column: the failed save says why.
        Assert.Contains("too long", c.Post("ChangeContactProfile.aspx", F("Email", "new" & u & "@example.test", "Pager", New String("5"c, 101)), "SaveSettings"))
    End Sub

    ' Job: the contact changes their own password, from their profile page through Change Password.
    <Fact> Public Sub ContactChangesOwnPassword()
        Dim a = Admin(), u = Unique()
        CreateContact(a, Chain(a, u), "c" & u, "L" & u)
        Dim c As New OrgBrowser()
        c.Login("c" & u, "pwc" & u)
        c.GetPage("ChangeContactProfile.aspx")
        c.Post("ChangeContactProfile.aspx", target:="ChangePassword")
        Assert.Equal("/ChangePassword.aspx", c.Url.AbsolutePath)
        c.Post("ChangePassword.aspx", F("OldPassword", "pwc" & u, "NewPassword", "new" & u, "ConfirmPassword", "new" & u), "ChangePasswordButton")
        Assert.Equal("new" & u, Db("select ContactPassword from Contact where ContactID = @p0", "c" & u))
        Dim again As New OrgBrowser()
        again.Login("c" & u, "new" & u)
        Assert.NotEqual("/Login.aspx", again.Url.AbsolutePath)
    End Sub

    ' The directory LDAPContact searches: slapd (Debian packages slapd, ldap-utils) on BIZ_LDAP_PORT (3895) at
    ' 127.0.0.1, base dc=biz,dc=local, admin cn=admin,dc=biz,dc=local / secret, with the attributes the page's
    ' queries name. Started here (config under /tmp/biz-slapd-<port>) when nothing answers on the port; an
    ' LDAPSettings row points the page at it.
    Private Shared ReadOnly LdapPort As String = If(Environment.GetEnvironmentVariable("BIZ_LDAP_PORT"), "3895")
    Private Const LdapBase As String = "dc=biz,dc=local"
    Private Const LdapAdmin As String = "cn=admin,dc=biz,dc=local"
    Private Const LdapPassword As String = "secret"

    Private Shared Function Run(file As String, args As String, Optional input As String = Nothing) As String
        Dim psi As New ProcessStartInfo(file, args) With {.RedirectStandardOutput = True, .RedirectStandardError = True, .RedirectStandardInput = input IsNot Nothing, .UseShellExecute = False}
        Using p = Process.Start(psi)
            If input IsNot Nothing Then p.StandardInput.Write(input) : p.StandardInput.Close()
            Dim out = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
            p.WaitForExit()
            Return out
        End Using
    End Function

    Private Shared Function LdapUp() As Boolean
        Try
            Using c As New Sockets.TcpClient()
                Return c.ConnectAsync("127.0.0.1", CInt(LdapPort)).Wait(1000) AndAlso c.Connected
            End Using
        Catch
            Return False
        End Try
    End Function

    Private Shared Sub EnsureDirectory()
        If Not LdapUp() Then
            Dim dir = "/tmp/biz-slapd-" & LdapPort
            IO.Directory.CreateDirectory(dir & "/db")
            IO.File.WriteAllText(dir & "/ad.schema", String.Join(vbLf,
                "attributetype ( 1.3.6.1.4.1.99999.5.1 NAME 'sAMAccountName' EQUALITY caseIgnoreMatch SUBSTR caseIgnoreSubstringsMatch SYNTAX 1.3.6.1.4.1.1466.115.121.1.15 SINGLE-VALUE )",
                "attributetype ( 1.3.6.1.4.1.99999.5.2 NAME 'company' EQUALITY caseIgnoreMatch SUBSTR caseIgnoreSubstringsMatch SYNTAX 1.3.6.1.4.1.1466.115.121.1.15 )",
                "attributetype ( 1.3.6.1.4.1.99999.5.3 NAME 'department' EQUALITY caseIgnoreMatch SUBSTR caseIgnoreSubstringsMatch SYNTAX 1.3.6.1.4.1.1466.115.121.1.15 )",
                "attributetype ( 1.3.6.1.4.1.99999.5.4 NAME 'objectCategory' EQUALITY caseIgnoreMatch SYNTAX 1.3.6.1.4.1.1466.115.121.1.15 SINGLE-VALUE )",
                "objectclass ( 1.3.6.1.4.1.99999.5.10 NAME 'user' AUXILIARY MAY ( sAMAccountName $ company $ department $ objectCategory ) )",
                "objectclass ( 1.3.6.1.4.1.99999.5.11 NAME 'contact' AUXILIARY )",
                "objectclass ( 1.3.6.1.4.1.99999.5.12 NAME 'computer' AUXILIARY )", ""))
            IO.File.WriteAllText(dir & "/slapd.conf", String.Join(vbLf,
                "include /etc/ldap/schema/core.schema", "include /etc/ldap/schema/cosine.schema",
                "include /etc/ldap/schema/inetorgperson.schema", "include " & dir & "/ad.schema",
                "pidfile " & dir & "/slapd.pid", "moduleload back_mdb", "database mdb", "suffix """ & LdapBase & """",
                "rootdn """ & LdapAdmin & """", "rootpw " & LdapPassword, "directory " & dir & "/db", ""))
            Run("/usr/sbin/slapd", "-f " & dir & "/slapd.conf -h ldap://127.0.0.1:" & LdapPort & "/")
            For i = 1 To 50
                If LdapUp() Then Exit For
                Threading.Thread.Sleep(100)
            Next
            LdapAdd("dn: " & LdapBase & vbLf & "objectClass: dcObject" & vbLf & "objectClass: organization" & vbLf & "o: Biz" & vbLf & "dc: biz" & vbLf & vbLf &
                    "dn: ou=People," & LdapBase & vbLf & "objectClass: organizationalUnit" & vbLf & "ou: People" & vbLf)
        End If
        Db("insert into LDAPSettings (LDAPTarget, LDAPServer, LDAPUser, LDAPPassword) select 'Test directory ' || @p0, @p1, @p2, @p3 where not exists (select 1 from LDAPSettings where LDAPServer = @p1)",
           LdapPort, "127.0.0.1:" & LdapPort & "/" & LdapBase, LdapAdmin, LdapPassword)
    End Sub

    Private Shared Sub LdapAdd(ldif As String)
        Run("/usr/bin/ldapadd", "-x -c -H ldap://127.0.0.1:" & LdapPort & " -D " & LdapAdmin & " -w " & LdapPassword, ldif)
    End Sub

    ' A person in the directory, with the attributes the LDAPContact page reads.
    Private Shared Sub AddPerson(account As String, first As String, last As String)
        LdapAdd(String.Join(vbLf, "dn: cn=" & first & " " & last & ",ou=People," & LdapBase, "objectClass: inetOrgPerson", "objectClass: user",
            "cn: " & first & " " & last, "sn: " & last, "givenName: " & first, "sAMAccountName: " & account, "mail: " & account & "@example.test",
            "telephoneNumber: 555-0101", "l: Springfield", "st: Ontario", "postalCode: K1A 0A1", "title: Analyst", "company: Acme", "department: Support",
            "objectCategory: person", ""))
    End Sub

    ' Job: LDAPContact searches the directory, lists the people it finds and imports one as a contact
    ' and one as an agent.
    <Fact> Public Sub LdapPeopleAreFoundAndImportedAsContactAndAgent()
        EnsureDirectory()
        Dim u = Unique()
        AddPerson("a" & u, "Alice", "Dir" & u)
        AddPerson("b" & u, "Bob", "Dir" & u)
        Dim b = Admin()
        b.GetPage("LDAPContact.aspx")
        Dim source = "127.0.0.1:" & LdapPort & "/" & LdapBase
        Dim html = b.Post("LDAPContact.aspx", F("DataSources", source, "LastName", "Dir" & u), "SearchContactButton")
        Assert.Contains("Alice Dir" & u, html)
        Assert.Contains("Bob Dir" & u, html)
        Assert.Contains(">a" & u & "<", html)

        b.GridClick("LDAPContact.aspx", 0)
        Assert.Equal("a" & u, b.Field("LDAPContact.aspx", "ContactID"))
        Assert.Equal("a" & u & "@example.test", b.Field("LDAPContact.aspx", "Email"))
        b.Post("LDAPContact.aspx", button:="SaveContactButton")
        Assert.Equal("Alice|Dir" & u & "|555-0101", Db("select FirstName || '|' || LastName || '|' || Phone from Contact where ContactID = @p0", "a" & u))

        b.GetPage("LDAPContact.aspx")
        b.Post("LDAPContact.aspx", F("DataSources", source, "LastName", "Dir" & u), "SearchContactButton")
        b.GridClick("LDAPContact.aspx", 1)
        Assert.Contains("Please enter the Phone Number", b.Post("LDAPContact.aspx", F("Phone", ""), "SaveContactButton"))
        Assert.Equal("0", Db("select count(*) from Contact where ContactID = @p0", "b" & u))
        b.GridClick("LDAPContact.aspx", 1)
        Assert.Equal("b" & u, b.Field("LDAPContact.aspx", "ContactID"))
        b.Post("LDAPContact.aspx", button:="SaveAgent")
        Assert.Equal("Bob|Dir" & u & "|b" & u & "@example.test", Db("select FirstName || '|' || LastName || '|' || EMailAddress from Agents where AgentID = @p0", "b" & u))

        ' The imported contact, found again and given its DBID, is changed and saved.
        Dim alice = Db("update Contact set ContactPassword = @p1 where ContactID = @p0 returning Contact_ID", "a" & u, "pw" & u)
        b.Post("LDAPContact.aspx", button:="ClearContactButton")
        b.Post("LDAPContact.aspx", F("DataSources", source, "LastName", "Dir" & u), "SearchContactButton")
        b.GridClick("LDAPContact.aspx", 0)
        Assert.Equal("a" & u, b.Field("LDAPContact.aspx", "ContactID"))
        b.Post("LDAPContact.aspx", F("DBID", alice, "City", "Shelbyville"), "SaveContactButton")
        ' The password, which this page does not show, is kept when its box is left empty.
        Assert.Equal("Shelbyville|pw" & u & "|1", Db("select City || '|' || ContactPassword || '|' || count(*) over () from Contact where ContactID = @p0", "a" & u))
    End Sub

    ' Job: an agent imported on LDAPContact is changed and saved again from the same page; the change is kept.
    <Fact> Public Sub LdapAgentSavedAgainKeepsTheChange()
        EnsureDirectory()
        Dim u = Unique()
        AddPerson("c" & u, "Carl", "Dir" & u)
        Dim b = Admin()
        b.GetPage("LDAPContact.aspx")
        b.Post("LDAPContact.aspx", F("DataSources", "127.0.0.1:" & LdapPort & "/" & LdapBase, "LastName", "Dir" & u), "SearchContactButton")
        b.GridClick("LDAPContact.aspx", 0)
        b.Post("LDAPContact.aspx", button:="SaveAgent")
        b.Post("LDAPContact.aspx", F("Title", "Lead"), "SaveAgent")
        Assert.Equal("1|Lead", Db("select count(*) || '|' || max(Title) from Agents where AgentID = @p0", "c" & u))
        ' With another agent's number in the DBID box, Save Agent for the next person leaves that agent as it was.
        AddPerson("e" & u, "Eve", "Dir" & u)
        Dim other = Db("insert into Agents (AgentID, FirstName, LastName) values (@p0, 'Dan', @p1) returning AgentIDInt", "d" & u, "Dir" & u)
        b.Post("LDAPContact.aspx", button:="ClearContactButton")
        b.Post("LDAPContact.aspx", F("DataSources", "127.0.0.1:" & LdapPort & "/" & LdapBase, "FirstName", "Eve", "LastName", "Dir" & u), "SearchContactButton")
        b.GridClick("LDAPContact.aspx", 0)
        Assert.Equal("e" & u, b.Field("LDAPContact.aspx", "ContactID"))
        b.Post("LDAPContact.aspx", F("DBID", other), "SaveAgent")
        Assert.Equal("d" & u & "|Dan", Db("select AgentID || '|' || FirstName from Agents where AgentIDInt = @p0", CInt(other)))
    End Sub

    ' Rule: a site renamed and then renamed back brings its new name to its children both times.
    <Fact> Public Sub SiteRenamedAndRenamedBackKeepsItsChildrenInStep()
        Dim b = Admin(), u = Unique()
        Dim ids = Chain(b, u)
        FindAndOpen(b, "Site", "Sit" & u)
        b.Post("Site.aspx", F("Name", "SitNew" & u), "SaveOffice")
        b.Post("Site.aspx", F("Name", "Sit" & u), "SaveOffice")
        Assert.Equal("Sit" & u, Db("select SiteName from Department where DepartmentID = @p0", ids(4)))
    End Sub

    ' Rule: an agent who may modify sites (the Contact module) but not create them changes an existing site.
    <Fact> Public Sub SiteIsChangedByAnAgentWhoMayModifyButNotCreate()
        Dim b = Admin(), u = Unique()
        Dim ids As New List(Of Integer) From {Create(b, "Company", "Com" & u, {})}
        ids.Add(Create(b, "BusinessUnit", "Bus" & u, ids))
        ids.Add(Create(b, "Site", "Sit" & u, ids))
        AgentWithRights("se" & u, "Site Editor", "Read Contact", "Modify Contact")
        Dim e As New OrgBrowser()
        e.Login("se" & u, "pw")
        FindAndOpen(e, "Site", "Sit" & u)
        e.Post("Site.aspx", F("Name", "SitNew" & u), "SaveOffice")
        Assert.Equal("SitNew" & u, Db("select SiteName from Site where SiteID = @p0", ids(2)))
    End Sub

    ' Rule: an agent who may modify organisations (the Contact module) but not create them changes an existing organisation.
    <Fact> Public Sub OrganizationIsChangedByAnAgentWhoMayModifyButNotCreate()
        Dim b = Admin(), u = Unique()
        Dim ids As New List(Of Integer) From {Create(b, "Company", "Com" & u, {})}
        ids.Add(Create(b, "BusinessUnit", "Bus" & u, ids))
        ids.Add(Create(b, "Site", "Sit" & u, ids))
        ids.Add(Create(b, "Organization", "Org" & u, ids))
        AgentWithRights("oe" & u, "Org Editor", "Read Contact", "Modify Contact")
        Dim e As New OrgBrowser()
        e.Login("oe" & u, "pw")
        FindAndOpen(e, "Organization", "Org" & u)
        e.Post("Organization.aspx", F("Name", "OrgNew" & u), "SaveCompany")
        Assert.Equal("OrgNew" & u, Db("select OrganizationName from Organization where OrganizationID = @p0", ids(3)))
    End Sub

    ' Rule: an agent who may read changes but not contacts or assets is told so, and stays on the change page,
    ' when he clicks its contact search or its view-assets button.
    <Fact> Public Sub ChangeContactAndAssetLinksRefuseAnAgentWithoutReadPermission()
        Dim u = Unique()
        Dim g = AgentWithRights("cr" & u, "Change Reader", "Read Change")
        Dim e As New OrgBrowser()
        e.Login("cr" & u, "pw")
        Dim id = Db("insert into Change (Summary, Status) values (@p0, 'New') returning ChangeID", "cr" & u)
        For Each button In {"ViewLN", "ViewAssets", "ViewContactid"}
            e.GetPage("ChangeSearch.aspx")
            e.Post("ChangeSearch.aspx", F("ChangeID", id), "ChangeIDLookup")
            Dim html = e.Post("Change.aspx", button:=button)
            Assert.EndsWith("/Change.aspx", e.Url.AbsolutePath)
            Assert.Contains("You do not have permission to view the Contact Management module.", html)
        Next
        ' With the Read right on Change taken away while the change is open, Request Fields does not open its page.
        e.GetPage("Change.aspx")
        Db("delete from GroupPermissions where GroupID = @p0", g)
        e.Post("Change.aspx", button:="Attributes")
        Assert.DoesNotContain("ChangeAttributes", e.Url.AbsolutePath)
    End Sub

    ' Rule: a Global note with markup in it reads as typed on another agent's notepad, and opens unchanged.
    <Fact> Public Sub GlobalNoteWithMarkupReadsAsTypedOnAnotherAgentsNotepad()
        Dim u = Unique(), text = "<b>bold</b> & co " & u
        Db("insert into Agents (AgentID, Name, AgentPassword, Status, Language) values (@p0, 'Note Writer', 'pw', 'Logged Out', 'English')", "nw" & u)
        Try
            Dim w As New OrgBrowser()
            w.Login("nw" & u, "pw")
            w.GetPage("Notepad.aspx")
            w.Post("Notepad.aspx", F("Description", text, "NoteValue", "a < b", "NoteAgent", "Global"), "SaveNotepad")
            Dim id = Db("select NotepadID from Notepad where NoteDescription = @p0", text)
            Dim b = Admin()
            Dim html = b.GetPage("Notepad.aspx")
            Assert.Contains("&lt;b&gt;bold&lt;/b&gt; &amp; co " & u, html)
            Assert.DoesNotContain("<b>bold</b>", html)
            html = b.Post("Notepad.aspx", target:=WebSession.LinkTarget(html, id))
            Assert.Equal(text, WebUtility.HtmlDecode(Regex.Match(html, "value=""([^""]*)""[^<]*name=""Description""").Groups(1).Value))
            Assert.Equal("a < b", b.Field("Notepad.aspx", "NoteValue"))
        Finally
            Db("delete from Notepad where NoteDescription = @p0", text)
        End Try
    End Sub
End Class
