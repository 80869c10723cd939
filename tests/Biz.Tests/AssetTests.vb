Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Assets and components: each job from the login page, then the rules they rest on.</summary>
Public Class AssetTests

    ''' <summary>
    ''' Builds a field map from alternating name and value arguments. For example, F("AssetID",
    ''' "A1", "Priority", "2") gives {AssetID: A1, Priority: 2}. If the last name has no value, it
    ''' is dropped. A repeated name keeps its later value. No arguments give an empty map, because
    ''' the loop from 0 to -2 never runs.
    ''' </summary>
    Private Shared Function F(ParamArray kv() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To kv.Length - 2 Step 2 : d(kv(i)) = kv(i + 1) : Next
        Return d
    End Function

    ''' <summary>
    ''' Keeps the trailing digits of the clock's tick count, so each call in a run gives a different
    ''' tag. For example, ticks 638712345678901234 give "5678901234", and the prefix "AT" makes
    ''' "AT-5678901234". Two calls only clash if they read the same tick.
    ''' </summary>
    Private Shared Function Unique(prefix As String) As String
        Return prefix & "-" & DateTime.Now.Ticks.ToString().Substring(8)
    End Function

    ''' <summary>
    ''' Collects the text of every MsgBox "..." call the server wrote into the page, joined with " |
    ''' ". A page with no such call gives "". A message that itself contains a double quote is not
    ''' matched.
    ''' </summary>
    Private Shared Function Msg(html As String) As String
        Return String.Join(" | ", Regex.Matches(html, "MsgBox\s+""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>The first value of a query as text ("" for none).</summary>
    Private Shared Function Q(sql As String, ParamArray args() As Object) As String
        ' Convert.ToString turns Nothing and DBNull into "", so a NULL column reads as "". The
        ' detach and unlink checks below depend on this.
        Return Convert.ToString(WebSession.DbScalar(sql, args))
    End Function

    ''' <summary>
    ''' FormValues parses the page's form fields. When the field is missing, TryGetValue leaves v as
    ''' Nothing, so the result is Nothing, not "". An empty result therefore means the field exists
    ''' but is blank.
    ''' </summary>
    Private Shared Function Field(html As String, name As String) As String
        Dim v As String = Nothing
        WebSession.FormValues(html).TryGetValue(name, v)
        Return v
    End Function

    ''' <summary>A session of this part's own administrator (a member of Administrators, English), so that other
    ''' parts' tests logging admin out or changing its profile do not touch these tests.</summary>
    Private Shared Function Admin() As WebSession
        ' The insert is guarded by NOT EXISTS, so repeated runs do not fail on the key. The update
        ' that follows then resets password, language, names and statuses on every call, undoing
        ' whatever an earlier test left.
        WebSession.DbScalar("INSERT INTO Agents (AgentID, Name, AgentPassword, Status, Language) SELECT 'i9admin', 'Asset Tester', 'i9pw', 'Logged Out', 'English' " &
                            "WHERE NOT EXISTS (SELECT 1 FROM Agents WHERE AgentID = 'i9admin')")
        WebSession.DbScalar("UPDATE Agents SET AgentPassword = 'i9pw', Language = 'English', FirstName = 'Asset', LastName = 'Tester', EMailAddress = 'i9admin@localhost', " &
                            "AgentStatus = 'Available', AssignmentAvailability = 'Available', NotificationMethod = 'E-Mail', ProfileStatus = 'Enabled' WHERE AgentID = 'i9admin'")
        ' The group membership row is added only when absent, so the account never gets two rows
        ' for group 1.
        WebSession.DbScalar("INSERT INTO GroupMembers (GroupID, AgentID) SELECT 1, 'i9admin' WHERE NOT EXISTS (SELECT 1 FROM GroupMembers WHERE GroupID = 1 AND AgentID = 'i9admin')")
        Dim s As New WebSession()
        s.Login("i9admin", "i9pw")
        Return s
    End Function

    ''' <summary>A new asset saved from Asset.aspx with class Hardware/Laptop, status Down/Hardware fault.</summary>
    Private Shared Function NewAsset(s As WebSession, tag As String) As String
        ' The form is fetched and then cleared first, because the page keeps an unsaved entry
        ' between visits. Without the clear, a leftover entry could be saved along with the new
        ' one.
        s.GetPage("Asset.aspx")
        s.PostBack("Asset.aspx", Nothing, "ClearButton")
        ' The class postback must come before the save, since it fills the type list that Laptop
        ' is picked from. Likewise, the status postback fills the reason list for Hardware fault.
        ' The page returned after the save is handed back so callers can read its messages.
        s.PostBack("Asset.aspx", F("AssetClass", "Hardware"), eventTarget:="AssetClass")
        s.PostBack("Asset.aspx", F("Status", "Down"), eventTarget:="Status")
        Return s.PostBack("Asset.aspx", F("AssetID", tag, "AssetName", "Test " & tag, "AssetType", "Laptop",
                                          "StatusReason", "Hardware fault", "Priority", "2"), "SaveAsset")
    End Function

    ''' <summary>The postback target of the grid link whose text is text.</summary>
    Private Shared Function RowLink(html As String, text As String) As String
        ' Matches the anchor whose whole inner text equals text. Its postback call carries the
        ' grid control name between HTML-encoded apostrophes (&#39;). The text is escaped, so tags
        ' containing regex characters still match literally.
        Dim m = Regex.Match(html, "__doPostBack\(&#39;(DataGrid1\$ctl\d+\$ctl\d+)&#39;,&#39;&#39;\)""[^>]*>" & Regex.Escape(text) & "</a>")
        Assert.True(m.Success, "no grid link " & text)
        Return m.Groups(1).Value
    End Function

    ''' <summary>Finds the asset by its tag on the search page and opens it.</summary>
    Private Shared Function OpenAsset(s As WebSession, tag As String) As String
        s.GetPage("AssetSearch.aspx")
        ' The Contains check makes sure the quick search listed this tag. The click below then
        ' uses a fixed grid control name rather than one found by text. It therefore depends on
        ' that search putting the tag in that row.
        Dim html = s.PostBack("AssetSearch.aspx", F("AssetID", tag), "QuickSearch")
        Assert.Contains(">" & tag & "<", html)
        Return s.PostBack("AssetSearch.aspx", Nothing, eventTarget:="DataGrid1$ctl02$ctl00")
    End Function


    ''' <summary>A new component saved from Component.aspx with class Hardware/Disk, status Down/Hardware fault.</summary>
    Private Shared Function NewComponent(s As WebSession, id As String) As String
        s.GetPage("Component.aspx")
        s.PostBack("Component.aspx", Nothing, "ClearButton")
        s.PostBack("Component.aspx", F("ComponentClass", "Hardware"), eventTarget:="ComponentClass")
        s.PostBack("Component.aspx", F("Status", "Down"), eventTarget:="Status")
        Return s.PostBack("Component.aspx", F("ComponentID", id, "ComponentName", "Test " & id, "Type", "Disk",
                                              "StatusReason", "Hardware fault", "Priority", "2"), "SaveComponent")
    End Function

    ''' <summary>Finds the component by its ID on the search page and opens it.</summary>
    Private Shared Function OpenComponent(s As WebSession, id As String) As String
        s.GetPage("ComponentSearch.aspx")
        Dim html = s.PostBack("ComponentSearch.aspx", F("ComponentID", id), "QuickSearch")
        ' Unlike OpenAsset, this finds the link by the component ID's own text, so row order in
        ' the results does not matter.
        Return s.PostBack("ComponentSearch.aspx", Nothing, eventTarget:=RowLink(html, id))
    End Function

    ''' <summary>The postback target of the first link in the grid row that shows text.</summary>
    Private Shared Function RowAction(html As String, text As String, Optional grid As String = "DataGrid1") As String
        ' Only the first table with the grid's id is searched, cut at the first closing table tag.
        ' Only rows written as a bare <tr> are tested. The first row containing >text< wins, and
        ' the last postback link of that row is returned.
        Dim table = Regex.Match(html, "<table[^>]*id=""" & grid & """.*?</table>", RegexOptions.Singleline).Value
        For Each row As Match In Regex.Matches(table, "<tr>(.*?)</tr>", RegexOptions.Singleline)
            If row.Value.Contains(">" & text & "<") Then
                Dim links = Regex.Matches(row.Value, "__doPostBack\(&#39;(" & grid & "\$ctl\d+\$ctl\d+)&#39;")
                Return links(links.Count - 1).Groups(1).Value
            End If
        Next
        ' Assert.Fail throws, so a missing row ends the test here with the grid and text named.
        ' The Return after it is never reached.
        Assert.Fail("no row " & text & " in " & grid)
        Return Nothing
    End Function

    ''' <summary>The value of the option whose text is text in the list name.</summary>
    Private Shared Function OptionValue(html As String, name As String, text As String) As String
        ' Option values, not their visible text, are what the lists post back. The select is found
        ' by its name attribute, and the option by its exact text. If there is no such list, the
        ' inner text is "" and the assertion below fails.
        Dim list = Regex.Match(html, "<select\b[^>]*name=""" & name & """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Dim m = Regex.Match(list, "<option[^>]*value=""([^""]*)""[^>]*>" & Regex.Escape(text) & "</option>")
        Assert.True(m.Success, "no option " & text & " in " & name)
        Return m.Groups(1).Value
    End Function

    ''' <summary>Posts the page's form as last fetched with a file in the FileInput field (multipart, as a browser
    ''' uploads), through the session's own client.</summary>
    Private Shared Function Upload(s As WebSession, path As String, html As String, fileName As String, content As String, button As String) As String
        ' Reads the WebSession's non-public Client instance field by reflection to reach its
        ' HttpClient. If that field is renamed, GetField returns Nothing and the call throws.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        Dim form As New Net.Http.MultipartFormDataContent()
        ' Every name and value that FormValues reads from the fetched page becomes a string part.
        ' The posted form therefore carries the same state a browser would send.
        For Each kv In WebSession.FormValues(html)
            form.Add(New Net.Http.StringContent(kv.Value), kv.Key)
        Next
        ' The button goes in as a part named after itself, with its own name as value, which is
        ' how a browser reports the clicked submit button.
        form.Add(New Net.Http.StringContent(button), button)
        Dim file As New Net.Http.ByteArrayContent(Text.Encoding.UTF8.GetBytes(content))
        file.Headers.ContentType = New Net.Http.Headers.MediaTypeHeaderValue("text/plain")
        ' The name and file name are quoted by hand. With an empty file name and empty content, as
        ' the missing-file check uses, the part carries no real file.
        file.Headers.ContentDisposition = New Net.Http.Headers.ContentDispositionHeaderValue("form-data") With {.Name = """FileInput""", .FileName = """" & fileName & """"}
        form.Add(file)
        ' The request runs synchronously through .Result. The raw response body is returned, just
        ' as PostBack results are used elsewhere.
        Return client.PostAsync(path, form).Result.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>The postback targets of the links in the grid row that shows text.</summary>
    Private Shared Function RowLinks(html As String, text As String, Optional grid As String = "DataGrid1") As List(Of String)
        ' Same table and row search as RowAction, but it returns every postback link of the first
        ' matching row in page order. Callers take (0) for the first link or Last() for the final
        ' one.
        Dim table = Regex.Match(html, "<table[^>]*id=""" & grid & """.*?</table>", RegexOptions.Singleline).Value
        For Each row As Match In Regex.Matches(table, "<tr>(.*?)</tr>", RegexOptions.Singleline)
            If row.Value.Contains(">" & text & "<") Then
                Return Regex.Matches(row.Value, "__doPostBack\(&#39;(" & grid & "\$ctl\d+\$ctl\d+)&#39;").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
            End If
        Next
        Assert.Fail("no row " & text & " in " & grid)
        Return Nothing
    End Function

    Private Shared Function Enabled(html As String, name As String) As Boolean
        ' The input is found by its name attribute. A missing input gives "" and so counts as not
        ' enabled. Any occurrence of "disabled" inside the tag, in any attribute, counts as
        ' disabled.
        Dim tag = Regex.Match(html, "<input\b[^>]*\bname=""" & name & """[^>]*>").Value
        Return tag <> "" AndAlso Not tag.Contains("disabled")
    End Function

    <Fact> Public Sub AssetIsCreatedFoundChangedTemplatedAndDeleted()
        Dim s = Admin()
        Dim tag = Unique("AT")
        ' the page checks for a missing AssetID
        s.GetPage("Asset.aspx")
        ' The alternation accepts either message, so the test passes whichever check the page
        ' makes first on an entry with no ID.
        Assert.Matches("Please enter the AssetID|select a Categorization", Msg(s.PostBack("Asset.aspx", F("AssetName", "no id"), "SaveAsset")))
        ' categorised and saved: class -> type, status -> reason cascade
        Dim html = s.GetPage("Asset.aspx")
        ' Each cascade postback must return the child list filled: class gives type Laptop, and
        ' status gives reason Hardware fault. The save that follows can only pick those values
        ' after both postbacks.
        html = s.PostBack("Asset.aspx", F("AssetClass", "Hardware"), eventTarget:="AssetClass")
        Assert.Contains(">Laptop<", html)
        html = s.PostBack("Asset.aspx", F("Status", "Down"), eventTarget:="Status")
        Assert.Contains(">Hardware fault<", html)
        html = s.PostBack("Asset.aspx", F("AssetID", tag, "AssetName", "Test " & tag, "AssetType", "Laptop",
                                          "StatusReason", "Hardware fault", "Priority", "2"), "SaveAsset")
        ' The database, not the page, is checked, so the test proves the chosen type and reason
        ' were stored. @p0 is bound to the first extra argument of Q.
        Assert.Equal("Laptop", Q("select Type from Asset where Asset = @p0", tag))
        Assert.Equal("Hardware fault", Q("select StatusReason from Asset where Asset = @p0", tag))
        ' found by the search, opened, changed
        html = OpenAsset(s, tag)
        Assert.Equal(tag, Field(html, "AssetID"))
        ' Opening an existing asset must fill the reason list for its saved status with no
        ' postback, which the Under repair option shows.
        Assert.Contains(">Under repair<", html)
        ' Only Location is posted. The row changed is the opened one, as the check by tag below
        ' shows.
        html = s.PostBack("Asset.aspx", F("Location", "Room 7"), "SaveAsset")
        Assert.Equal("Room 7", Q("select Location from Asset where Asset = @p0", tag))
        ' opened in a new session from a change's asset list, which names the asset alone
        Dim owner = "i9o" & Guid.NewGuid().ToString("N").Substring(0, 8)
        WebSession.DbScalar("INSERT INTO Contact (ContactID, FirstName, LastName) VALUES (@p0, 'Ann', 'Lee')", owner)
        WebSession.DbScalar("UPDATE Asset SET Owner = @p1 WHERE Asset = @p0", tag, owner)
        ' A second session has never opened the asset. The Asset page it reaches must therefore
        ' load the asset from the change's list alone, and not from earlier session state.
        Dim v = Admin()
        v.GetPage("Change.aspx")
        v.PostBack("Change.aspx", F("ContactID", owner), eventTarget:="ContactID")
        html = v.PostBack("Change.aspx", F("AssetDropDownList", tag), "ViewAssets")
        Assert.EndsWith("/Asset.aspx", v.Url.AbsolutePath)
        Assert.Equal(tag, Field(html, "AssetID"))
        Assert.Equal("Room 7", Field(html, "Location"))
        ' saved as a template, a new asset made from it
        Dim tpl = Unique("TPL")
        ' Saving as a template moves the session to PreDefinedAsset.aspx. The row is stored in
        ' Asset with a negative AssetID, which the next check requires.
        html = s.PostBack("Asset.aspx", F("AssetID", tpl, "AssetName", tpl), "SavePreDefinedAsset")
        Assert.Contains("PreDefinedAsset.aspx", s.Url.ToString())
        Assert.True(CInt(WebSession.DbScalar("select AssetID from Asset where Asset = @p0", tpl)) < 0)
        html = s.PostBack("PreDefinedAsset.aspx", Nothing, eventTarget:=RowLink(html, tpl))
        Assert.Equal("Room 7", Field(html, "Location"))
        ' A form opened from a template has an empty DBID but does have the template's Location.
        ' Saving it therefore creates a new row rather than overwriting the template.
        Assert.Equal("", Field(html, "DBID"))
        Dim copy = Unique("AC")
        html = s.PostBack("Asset.aspx", F("AssetID", copy), "SaveAsset")
        ' The filter AssetID > 0 makes sure the copy is a real asset, not another template, and
        ' that it inherited Room 7.
        Assert.Equal("Room 7", Q("select Location from Asset where Asset = @p0 and AssetID > 0", copy))
        ' a change's asset list opens the asset it names, not the one this session opened last
        html = OpenAsset(s, copy)
        s.GetPage("Change.aspx")
        s.PostBack("Change.aspx", F("ContactID", owner), eventTarget:="ContactID")
        Assert.Equal(tag, Field(s.PostBack("Change.aspx", F("AssetDropDownList", tag), "ViewAssets"), "AssetID"))
        ' deleted after Yes
        html = OpenAsset(s, copy)
        ' DeleteAsset only asks for confirmation, so the row count stays 1 until Yes is posted.
        html = s.PostBack("Asset.aspx", Nothing, "DeleteAsset")
        Assert.Equal("1", Q("select count(*) from Asset where Asset = @p0", copy))
        s.PostBack("Asset.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Asset where Asset = @p0", copy))
        ' The template is removed directly by its negative AssetID, since no page step above
        ' deletes it.
        WebSession.DbScalar("delete from Asset where Asset = @p0 and AssetID < 0", tpl)
    End Sub

    ' The advanced criteria's OR stays inside them: a quick-search field filled too still narrows the rows.
    <Fact> Public Sub AdvancedCriteriaWithOrAreNarrowedByTheQuickFields()
        Dim s = Admin()
        Dim a = Unique("OA"), b = Unique("OB")
        NewAsset(s, a) : NewAsset(s, b)
        s.GetPage("AssetSearch.aspx")
        ' The criteria match both a and b, while the quick field asks for a only. If they were
        ' joined as "quick AND x OR y", SQL would read that as "(quick AND x) OR y" and b would
        ' show. The grid must therefore hold a and not b.
        Dim html = s.PostBack("AssetSearch.aspx", F("AssetID", a, "AdvancedSearchCriteria", "Asset = '" & b & "' or Asset = '" & a & "'"), "QuickSearch")
        ' Only the results grid is searched, so a tag echoed back in the search fields does not
        ' count as a found row.
        Dim grid = Regex.Match(html, "<table[^>]*id=""DataGrid1"".*?</table>", RegexOptions.Singleline).Value
        Assert.Contains(">" & a & "<", grid)
        Assert.DoesNotContain(">" & b & "<", grid)
    End Sub

    ' Results older than the user's own asset save still open the clicked asset.
    <Fact> Public Sub OwnSaveAfterTheSearchStillOpensTheClickedAsset()
        Dim s = Admin()
        Dim tag = Unique("AS")
        NewAsset(s, tag)
        s.GetPage("AssetSearch.aspx")
        ' The search results are in place before the pause.
        Assert.Contains(">" & tag & "<", s.PostBack("AssetSearch.aspx", F("AssetID", tag), "QuickSearch"))
        ' The pause puts 1.5 seconds between the search and the later save, so the save is
        ' strictly newer than the results being clicked.
        Threading.Thread.Sleep(1500)
        ' This save of a different asset happens between the search and the click, on the Asset
        ' page.
        NewAsset(s, Unique("AN"))
        ' The fixed row link must still open the searched tag, not the asset saved just before.
        ' The URL and AssetID checks below confirm this.
        Dim html = s.PostBack("AssetSearch.aspx", Nothing, eventTarget:="DataGrid1$ctl02$ctl00")
        Assert.EndsWith("/Asset.aspx", s.Url.AbsolutePath)
        Assert.Equal(tag, Field(html, "AssetID"))
    End Sub

    <Fact> Public Sub ComponentIsCreatedFoundChangedTemplatedAttachedDetachedAndDeleted()
        Dim s = Admin()
        Dim id = Unique("CT"), tag = Unique("0CA") ' sorts first in the available assets (Asset Asc, 20 a page)
        NewAsset(s, tag)
        ' the page checks for a missing component ID
        s.GetPage("Component.aspx")
        ' The alternation accepts either message for a component entry with no ID.
        Assert.Matches("Please enter the Component ID|select a Categorization", Msg(s.PostBack("Component.aspx", F("ComponentName", "no id"), "SaveComponent")))
        ' categorised and saved: class -> type, status -> reason
        s.GetPage("Component.aspx")
        ' Class and status postbacks must each fill their child list before NewComponent picks
        ' Disk and Hardware fault.
        Assert.Contains(">Disk<", s.PostBack("Component.aspx", F("ComponentClass", "Hardware"), eventTarget:="ComponentClass"))
        Assert.Contains(">Under repair<", s.PostBack("Component.aspx", F("Status", "Down"), eventTarget:="Status"))
        NewComponent(s, id)
        Assert.Equal("Disk", Q("select Type from Component where Component = @p0", id))
        ' found, opened, changed
        Dim html = OpenComponent(s, id)
        Assert.Equal(id, Field(html, "ComponentID"))
        ' Only Location is posted; the save goes to the component just opened.
        s.PostBack("Component.aspx", F("Location", "Shelf 9"), "SaveComponent")
        Assert.Equal("Shelf 9", Q("select Location from Component where Component = @p0", id))
        ' saved as a template, a new component made from it
        Dim tpl = Unique("CTPL")
        ' The component page's template button is named SavePreDefined, unlike the asset page. Its
        ' template also gets a negative ComponentID.
        html = s.PostBack("Component.aspx", F("ComponentID", tpl, "ComponentName", tpl), "SavePreDefined")
        Assert.Contains("PreDefinedComponent.aspx", s.Url.ToString())
        Assert.True(CInt(Q("select ComponentID from Component where Component = @p0", tpl)) < 0)
        html = s.PostBack("PreDefinedComponent.aspx", Nothing, eventTarget:=RowLink(html, tpl))
        Assert.Equal("Shelf 9", Field(html, "Location"))
        Dim copy = Unique("CC")
        s.PostBack("Component.aspx", F("ComponentID", copy), "SaveComponent")
        Assert.Equal("Shelf 9", Q("select Location from Component where Component = @p0 and ComponentID > 0", copy))
        ' attached to the asset and detached again
        OpenComponent(s, copy)
        ' The Asset button leads to ComponentAsset.aspx, where AvailableAssets lists the assets
        ' this component can join.
        s.PostBack("Component.aspx", Nothing, "Asset")
        html = s.PostBack("ComponentAsset.aspx", Nothing, "AvailableAssets")
        ' RowAction selects tag's row through its last link, and the Add button is only expected
        ' to be enabled once a row is selected.
        html = s.PostBack("ComponentAsset.aspx", Nothing, eventTarget:=RowAction(html, tag))
        Assert.True(Enabled(html, "AddAsset"))
        html = s.PostBack("ComponentAsset.aspx", Nothing, "AddAsset")
        ' ComponentAssetID holds the asset's tag text, not its numeric AssetID.
        Assert.Equal(tag, Q("select ComponentAssetID from Component where Component = @p0", copy))
        ' After adding, the page lists the component's own asset. Selecting that row again is what
        ' RemoveAsset acts on, and YesClick confirms it.
        html = s.PostBack("ComponentAsset.aspx", Nothing, eventTarget:=RowAction(html, tag))
        s.PostBack("ComponentAsset.aspx", Nothing, "RemoveAsset")
        s.PostBack("ComponentAsset.aspx", Nothing, "YesClick")
        ' After detaching, the column is NULL, and coalesce turns it into "".
        Assert.Equal("", Q("select coalesce(ComponentAssetID, '') from Component where Component = @p0", copy))
        ' deleted after Yes
        OpenComponent(s, copy)
        ' As with assets, the component row stays until Yes confirms the delete.
        s.PostBack("Component.aspx", Nothing, "DeleteComponent")
        Assert.Equal("1", Q("select count(*) from Component where Component = @p0", copy))
        s.PostBack("Component.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Component where Component = @p0", copy))
        WebSession.DbScalar("delete from Component where Component = @p0 and ComponentID < 0", tpl)
    End Sub

    <Fact> Public Sub ComponentEntryIsKeptWhenLeavingAndClearedByClear()
        Dim s = Admin()
        s.GetPage("Component.aspx")
        ' The clear starts from an empty entry, so only the values posted next can come back.
        s.PostBack("Component.aspx", Nothing, "ClearButton")
        ' an unsaved entry, priority included, is back after a visit to the search page
        s.PostBack("Component.aspx", F("ComponentName", "kept", "Priority", "2"), "SearchButton")
        Dim html = s.GetPage("Component.aspx")
        Assert.Equal("kept", Field(html, "ComponentName"))
        Assert.Equal("2", Field(html, "Priority"))
        ' and Clear empties it
        html = s.PostBack("Component.aspx", Nothing, "ClearButton")
        Assert.Equal("", Field(html, "Priority"))
    End Sub

    <Fact> Public Sub PreDefinedAttributesAreMaintainedAndUsedOnBothAttributeTabs()
        Dim s = Admin()
        Dim name = Unique("Attr"), cname = Unique("CAttr")
        ' the admin page checks for a value, then saves names and values for Asset and Component
        s.GetPage("PreDefinedAttribute.aspx")
        ' SaveRisk is this page's save button. An empty value is refused with a message before
        ' anything is stored.
        Assert.Contains("Please enter the Attribute Value", Msg(s.PostBack("PreDefinedAttribute.aspx", F("Modules", "Asset", "AttributeName", name, "AttributeValue", ""), "SaveRisk")))
        s.PostBack("PreDefinedAttribute.aspx", F("Modules", "Asset", "AttributeName", name, "AttributeValue", "Blue"), "SaveRisk")
        ' The page is fetched again so the Component entry is posted from a fresh form, not the
        ' one just saved for Asset.
        s.GetPage("PreDefinedAttribute.aspx")
        s.PostBack("PreDefinedAttribute.aspx", F("Modules", "Component", "AttributeName", cname, "AttributeValue", "Green"), "SaveRisk")
        Assert.Equal("Green", Q("select AttributeValue from PreDefinedAttribute where EAModule = 'Component' and AttributeName = @p0", cname))

        ' asset attribute: name and value picked from the lists, saved, selected, deleted after Yes
        Dim tag = Unique("AA")
        NewAsset(s, tag)
        OpenAsset(s, tag)
        Dim html = s.PostBack("Asset.aspx", Nothing, "Attributes")
        ' Picking the name fills the value list. The value is then chosen by its option value,
        ' looked up from its text Blue, and copied into the AttributeValue field.
        html = s.PostBack("AssetAttributes.aspx", F("AttributesList", name), eventTarget:="AttributesList")
        html = s.PostBack("AssetAttributes.aspx", F("ValuesList", OptionValue(html, "ValuesList", "Blue")), eventTarget:="ValuesList")
        Assert.Equal("Blue", Field(html, "AttributeValue"))
        html = s.PostBack("AssetAttributes.aspx", Nothing, "SaveAttribute")
        Dim assetId = Q("select AssetID from Asset where Asset = @p0", tag)
        ' The numeric AssetID is pasted into the SQL because Attribute rows point to their record
        ' by EAModule and EAModuleID.
        Assert.Equal("Blue", Q("select AttributeValue from Attribute where EAModule = 'Asset' and EAModuleID = " & assetId & " and Attribute = @p0", name))
        html = s.PostBack("AssetAttributes.aspx", Nothing, eventTarget:=RowAction(html, name))
        s.PostBack("AssetAttributes.aspx", Nothing, "DeleteAttribute")
        s.PostBack("AssetAttributes.aspx", Nothing, "Yes")
        ' The new asset had only this attribute, so a count of 0 for the whole asset proves the
        ' delete removed it.
        Assert.Equal("0", Q("select count(*) from Attribute where EAModule = 'Asset' and EAModuleID = " & assetId))

        ' component attribute: the page checks for a name, then the same
        Dim id = Unique("CA")
        NewComponent(s, id)
        OpenComponent(s, id)
        html = s.PostBack("Component.aspx", Nothing, "Attributes")
        ' Saving before an attribute is chosen is refused with a message.
        Assert.Contains("Please specify an Attribute", Msg(s.PostBack("ComponentAttributes.aspx", Nothing, "SaveAttribute")))
        html = s.PostBack("ComponentAttributes.aspx", F("Attribute", cname), eventTarget:="Attribute")
        ' On this page AttributeValue is itself a list, so its value is looked up by the text
        ' Green.
        html = s.PostBack("ComponentAttributes.aspx", F("AttributeValue", OptionValue(html, "AttributeValue", "Green")), eventTarget:="AttributeValue")
        html = s.PostBack("ComponentAttributes.aspx", Nothing, "SaveAttribute")
        Dim compId = Q("select ComponentID from Component where Component = @p0", id)
        Assert.Equal("Green", Q("select AttributeValue from Attribute where EAModule = 'Component' and EAModuleID = " & compId & " and Attribute = @p0", cname))
        html = s.PostBack("ComponentAttributes.aspx", Nothing, eventTarget:=RowAction(html, cname))
        s.PostBack("ComponentAttributes.aspx", Nothing, "DeleteAttribute")
        s.PostBack("ComponentAttributes.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Attribute where EAModule = 'Component' and EAModuleID = " & compId))
    End Sub

    <Fact> Public Sub AttributeSearchListsOnlyThisAssetsAttributes()
        Dim s = Admin()
        Dim tag = Unique("AAS"), name = Unique("Find")
        NewAsset(s, tag)
        Dim assetId = Q("select AssetID from Asset where Asset = @p0", tag)
        ' One row belongs to this asset, and one belongs to a Component record with EAModuleID 0.
        ' Both names start with name, so a name search could match both. Only the asset's own row
        ' may be listed.
        Q("insert into Attribute (EAModule, EAModuleID, Attribute, AttributeValue) values ('Asset', " & assetId & ", @p0 || 'own', 'x'), ('Component', 0, @p0 || 'other', 'y')", name)
        OpenAsset(s, tag)
        s.PostBack("Asset.aspx", Nothing, "Attributes")
        Dim html = s.PostBack("AssetAttributes.aspx", F("Attribute", name), "Search")
        Assert.Contains(name & "own", html)
        Assert.DoesNotContain(name & "other", html)
    End Sub

    <Fact> Public Sub FinanceLinesAreSavedAndDeletedOnAssetAndComponent()
        Dim s = Admin()
        Dim tag = Unique("AF"), id = Unique("CF")
        NewAsset(s, tag)
        Dim assetId = Q("select AssetID from Asset where Asset = @p0", tag)
        OpenAsset(s, tag)
        s.PostBack("Asset.aspx", Nothing, "Financing")
        ' the cost centre name fills its code; the page checks for a cost centre code
        Assert.Contains("Please select the Cost Center Code", Msg(s.PostBack("AssetFinance.aspx", F("Description", "Desk"), "SaveFinance")))
        ' The postback on the name must fill the matching code into CostCenterCode.
        Dim html = s.PostBack("AssetFinance.aspx", F("CostCenterName", "IT Operations"), eventTarget:="CostCenterName")
        Assert.Equal("CC-100", Field(html, "CostCenterCode"))
        ' The unit price uses a thousands separator. For example, "1,250.50" must be stored as
        ' 1250.50, and the amount 900 as 900.00, which the joined check "900.00|1250.50" proves.
        html = s.PostBack("AssetFinance.aspx", F("Description", "Desk", "CostAmount", "900", "UnitPrice", "1,250.50", "CostDate", "1/5/2026", "CostCategory", "Capital", "CostType", "Purchase"), "SaveFinance")
        Assert.Equal("900.00|1250.50", Q("select CostAmount || '|' || UnitPrice from Finance where EAModule = 'Asset' and EAModuleID = " & assetId))
        html = s.PostBack("AssetFinance.aspx", Nothing, eventTarget:=RowAction(html, "Desk"))
        s.PostBack("AssetFinance.aspx", Nothing, "RemoveFinance")
        s.PostBack("AssetFinance.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Finance where EAModule = 'Asset' and EAModuleID = " & assetId))

        NewComponent(s, id)
        Dim compId = Q("select ComponentID from Component where Component = @p0", id)
        OpenComponent(s, id)
        s.PostBack("Component.aspx", Nothing, "Finances")
        html = s.PostBack("ComponentFinances.aspx", F("CostCenterName", "IT Operations"), eventTarget:="CostCenterName")
        ' A cost date that is not a date is refused on the component page as well.
        Assert.Contains("Cost Date is not a proper date", Msg(s.PostBack("ComponentFinances.aspx", F("Description", "Disk", "CostAmount", "120", "CostDate", "someday"), "SaveFinance")))
        html = s.PostBack("ComponentFinances.aspx", F("Description", "Disk", "CostAmount", "120", "CostDate", "1/5/2026"), "SaveFinance")
        ' The amount 120 is stored with two decimals, read back as "120.00".
        Assert.Equal("120.00", Q("select CostAmount from Finance where EAModule = 'Component' and EAModuleID = " & compId))
        html = s.PostBack("ComponentFinances.aspx", Nothing, eventTarget:=RowAction(html, "Disk"))
        s.PostBack("ComponentFinances.aspx", Nothing, "RemoveFinance")
        s.PostBack("ComponentFinances.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Finance where EAModule = 'Component' and EAModuleID = " & compId))
    End Sub

    <Fact> Public Sub ScheduleEntryIsSavedAndDeletedOnAsset()
        Dim s = Admin()
        Dim tag = Unique("AS"), name = Unique("Check")
        NewAsset(s, tag)
        Dim assetId = Q("select AssetID from Asset where Asset = @p0", tag)
        OpenAsset(s, tag)
        s.PostBack("Asset.aspx", Nothing, "Schedule")
        ' the page checks for a schedule type
        Assert.Contains("Please select the Schedule Type", Msg(s.PostBack("AssetSchedule.aspx", F("Name", name), "SaveSchedule")))
        Dim html = s.PostBack("AssetSchedule.aspx", F("Name", name, "Description", "fans", "ScheduledStartDate", "2/1/2026", "ScheduledEndDate", "2/2/2026",
                                                      "Status", "Scheduled", "ScheduleType", "Recurring", "Frequency", "Monthly", "ScheduleClass", "Maintenance", "Type", "Preventive"), "SaveSchedule")
        Assert.Equal("Monthly", Q("select Frequency from Schedule where EAModule = 'Asset' and EAModuleID = " & assetId & " and Name = @p0", name))
        ' Selecting the row loads it into the form, which the Name check shows, before
        ' RemoveSchedule and Yes delete it.
        html = s.PostBack("AssetSchedule.aspx", Nothing, eventTarget:=RowAction(html, name))
        Assert.Equal(name, Field(html, "Name"))
        s.PostBack("AssetSchedule.aspx", Nothing, "RemoveSchedule")
        s.PostBack("AssetSchedule.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Schedule where EAModule = 'Asset' and EAModuleID = " & assetId))
    End Sub

    <Fact> Public Sub ScheduleSearchOnAnAssetFindsOnlyThatAssetsSchedules()
        Dim s As WebSession = Nothing
        Dim tag = Unique("ASS"), other = Unique("ASO"), name = Unique("Sweep")
        ' Each pass logs in a fresh session and gives the asset a schedule named name plus its
        ' tag. other comes first, so after the loop s is on tag's schedule page.
        For Each t In {other, tag}
            s = Admin()
            NewAsset(s, t)
            OpenAsset(s, t)
            s.PostBack("Asset.aspx", Nothing, "Schedule")
            s.PostBack("AssetSchedule.aspx", F("Name", name & t, "Status", "Scheduled", "ScheduleType", "Recurring"), "SaveSchedule")
        Next
        ' Searching by the shared name prefix must list this asset's schedule and not the other
        ' asset's.
        Dim html = s.PostBack("AssetSchedule.aspx", F("Name", name), "Search")
        Assert.Contains(">" & name & tag & "<", html)
        Assert.DoesNotContain(name & other, html)
    End Sub

    <Fact> Public Sub AttachmentsAreUploadedShownDownloadedAndDeletedOnAssetAndComponent()
        Dim s = Admin()
        Dim tag = Unique("AAT"), id = Unique("CAT")
        NewAsset(s, tag)
        Dim assetId = Q("select AssetID from Asset where Asset = @p0", tag)
        OpenAsset(s, tag)
        Dim html = s.PostBack("Asset.aspx", Nothing, "AssetAttachments")
        ' the page checks that a file was chosen
        Assert.Contains("Please select a file to attach", Msg(Upload(s, "AssetAttachments.aspx", html, "", "", "AddAttachment")))
        ' The page is fetched again after each Upload and before the next action, so every post
        ' starts from a freshly served form.
        html = s.GetPage("AssetAttachments.aspx")
        html = Upload(s, "AssetAttachments.aspx", html, "asset-note.txt", "asset file", "AddAttachment")
        Assert.Contains(">asset-note.txt<", html)
        Assert.Equal("1", Q("select count(*) from Attachments where EAModule = 'Asset' and EAModuleID = " & assetId))
        html = s.GetPage("AssetAttachments.aspx")
        ' ShowAttachment answers with a script opening the file under the asset's own folder,
        ' named Asset plus its numeric AssetID.
        Assert.Contains("window.open('/Attachments/Asset" & assetId & "/asset-note.txt')", s.PostBack("AssetAttachments.aspx", F("AttachmentList", "asset-note.txt"), "ShowAttachment"))
        html = s.GetPage("AssetAttachments.aspx")
        ' SaveToDisk returns the file's bytes as the whole response body, so the body equals the
        ' uploaded text.
        Assert.Equal("asset file", s.PostBack("AssetAttachments.aspx", F("AttachmentList", "asset-note.txt"), "SaveToDisk"))
        html = s.GetPage("AssetAttachments.aspx")
        s.PostBack("AssetAttachments.aspx", F("AttachmentList", "asset-note.txt"), "DeleteAttachment")
        ' DeleteAttachment asks for confirmation. The file leaves the list and the table only
        ' after DeleteYes.
        html = s.PostBack("AssetAttachments.aspx", F("AttachmentList", "asset-note.txt"), "DeleteYes")
        Assert.DoesNotContain(">asset-note.txt<", html)
        Assert.Equal("0", Q("select count(*) from Attachments where EAModule = 'Asset' and EAModuleID = " & assetId))

        NewComponent(s, id)
        Dim compId = Q("select ComponentID from Component where Component = @p0", id)
        OpenComponent(s, id)
        html = s.PostBack("Component.aspx", Nothing, "Attachments")
        html = Upload(s, "ComponentAttachments.aspx", html, "comp-note.txt", "component file", "AddAttachment")
        Assert.Equal("1", Q("select count(*) from Attachments where EAModule = 'Component' and EAModuleID = " & compId))
        html = s.GetPage("ComponentAttachments.aspx")
        ' Component files go under a folder named Component plus the numeric ComponentID.
        Assert.Contains("/Component" & compId & "/comp-note.txt", s.PostBack("ComponentAttachments.aspx", F("AttachmentList", "comp-note.txt"), "ShowAttachment"))
        html = s.GetPage("ComponentAttachments.aspx")
        Assert.Equal("component file", s.PostBack("ComponentAttachments.aspx", F("AttachmentList", "comp-note.txt"), "SaveToDisk"))
        html = s.GetPage("ComponentAttachments.aspx")
        s.PostBack("ComponentAttachments.aspx", F("AttachmentList", "comp-note.txt"), "DeleteAttachment")
        s.PostBack("ComponentAttachments.aspx", F("AttachmentList", "comp-note.txt"), "DeleteYes")
        Assert.Equal("0", Q("select count(*) from Attachments where EAModule = 'Component' and EAModuleID = " & compId))
    End Sub

    <Fact> Public Sub AssociationsAreAddedOpenedAndDeletedOnAssetAndComponent()
        Dim s = Admin()
        Dim tag = Unique("AAS"), other = Unique("AAO"), id = Unique("CAS")
        NewAsset(s, other)
        NewAsset(s, tag)
        Dim assetId = Q("select AssetID from Asset where Asset = @p0", tag), otherId = Q("select AssetID from Asset where Asset = @p0", other)
        OpenAsset(s, tag)
        s.PostBack("Asset.aspx", Nothing, "Associations")
        ' Choosing Asset as the target module, then Search, fills Datagrid2 with candidate assets.
        ' Selecting other's row there puts the current asset's tag in AssociatedID.
        Dim html = s.PostBack("AssetAssociations.aspx", F("EAModule", "Asset"), eventTarget:="EAModule")
        html = s.PostBack("AssetAssociations.aspx", Nothing, "Search")
        html = s.PostBack("AssetAssociations.aspx", Nothing, eventTarget:=RowAction(html, "Test " & other, "Datagrid2"))
        Assert.Equal(tag, Field(html, "AssociatedID"))
        ' the page checks for an association type
        Assert.Contains("Please select the Association type", Msg(s.PostBack("AssetAssociations.aspx", F("Status", "Valid"), "AddAssociation")))
        html = s.PostBack("AssetAssociations.aspx", F("AssociationType", "Depends On", "Status", "Valid", "Description", "uses"), "AddAssociation")
        ' The association stores the linked asset's numeric id in AssociatedEAModuleID.
        Assert.Equal(otherId, Q("select AssociatedEAModuleID from Association where EAModule = 'Asset' and EAModuleID = " & assetId))
        ' open the linked record
        Dim links = Regex.Matches(Regex.Match(html, "<table[^>]*id=""DataGrid1"".*?</table>", RegexOptions.Singleline).Value, "__doPostBack\(&#39;(DataGrid1\$ctl\d+\$ctl\d+)&#39;")
        Dim listPage = html
        ' Takes the second-last link. The URL and AssetID checks that follow require it to open
        ' the other asset's page.
        html = s.PostBack("AssetAssociations.aspx", Nothing, eventTarget:=links(links.Count - 2).Groups(1).Value)
        Assert.Contains("Asset.aspx", s.Url.ToString())
        Assert.Equal(other, Field(html, "AssetID"))
        ' delete after Yes
        OpenAsset(s, tag)
        html = s.PostBack("Asset.aspx", Nothing, "Associations")
        ' RowAction's last link selects the association, while the delete needs Yes after
        ' DeleteAssociation.
        html = s.PostBack("AssetAssociations.aspx", Nothing, eventTarget:=RowAction(html, "Test " & other))
        s.PostBack("AssetAssociations.aspx", Nothing, "DeleteAssociation")
        s.PostBack("AssetAssociations.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Association where EAModule = 'Asset' and EAModuleID = " & assetId))

        NewComponent(s, id)
        Dim compId = Q("select ComponentID from Component where Component = @p0", id)
        OpenComponent(s, id)
        s.PostBack("Component.aspx", Nothing, "Associations")
        html = s.PostBack("ComponentAssociations.aspx", F("EAModule", "Asset"), eventTarget:="EAModule")
        html = s.PostBack("ComponentAssociations.aspx", Nothing, "Search")
        html = s.PostBack("ComponentAssociations.aspx", Nothing, eventTarget:=RowAction(html, "Test " & other, "Datagrid2"))
        html = s.PostBack("ComponentAssociations.aspx", F("AssociationType", "Depends On", "Status", "Valid", "Description", "sits in"), "AddAssociation")
        Assert.Equal(otherId, Q("select AssociatedEAModuleID from Association where EAModule = 'Component' and EAModuleID = " & compId))
        ' The first link of the row opens the linked record, unlike the last link used above to
        ' select the row.
        Dim opened = s.PostBack("ComponentAssociations.aspx", Nothing, eventTarget:=RowLinks(html, "Test " & other)(0))
        Assert.Equal(other, Field(opened, "AssetID"))
        OpenComponent(s, id)
        html = s.PostBack("Component.aspx", Nothing, "Associations")
        html = s.PostBack("ComponentAssociations.aspx", Nothing, eventTarget:=RowAction(html, "Test " & other))
        s.PostBack("ComponentAssociations.aspx", Nothing, "DeleteAssociation")
        s.PostBack("ComponentAssociations.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Association where EAModule = 'Component' and EAModuleID = " & compId))
    End Sub

    <Fact> Public Sub OpenedAssociationShowsTheAssetAndTheLinkedRecordIDs()
        Dim s = Admin()
        Dim tag = Unique("AAS"), other = Unique("AAO")
        NewAsset(s, other)
        NewAsset(s, tag)
        Dim assetId = Q("select AssetID from Asset where Asset = @p0", tag), otherId = Q("select AssetID from Asset where Asset = @p0", other)
        OpenAsset(s, tag)
        s.PostBack("Asset.aspx", Nothing, "Associations")
        s.PostBack("AssetAssociations.aspx", F("EAModule", "Asset"), eventTarget:="EAModule")
        Dim html = s.PostBack("AssetAssociations.aspx", Nothing, "Search")
        s.PostBack("AssetAssociations.aspx", Nothing, eventTarget:=RowAction(html, "Test " & other, "Datagrid2"))
        html = s.PostBack("AssetAssociations.aspx", F("AssociationType", "Depends On", "Status", "Valid"), "AddAssociation")
        html = s.PostBack("AssetAssociations.aspx", Nothing, eventTarget:=RowAction(html, "Test " & other))
        ' Once the saved association is opened, AssociatedID shows this asset's numeric id, and
        ' EAModuleID holds the linked asset's id.
        Assert.Equal(assetId, Field(html, "AssociatedID"))
        Assert.Contains("value=""" & otherId & """", Regex.Match(html, "<input[^>]*name=""EAModuleID""[^>]*>").Value)
    End Sub

    <Fact> Public Sub DeletingASavedCriterionLeavesTheSameTextOfAnotherModule()
        Dim s = Admin()
        ' For example, "ComponentID = 0-1234567890" loses its dash and becomes "ComponentID =
        ' 01234567890", a text that is the same for both modules.
        Dim crit = Unique("ComponentID = 0").Replace("-", "")
        ' The same criteria text is saved twice for this agent, once for Asset and once for
        ' Incident.
        WebSession.DbScalar("insert into SearchCriteria (AgentID, EAModule, Criteria) values ('i9admin', 'Asset', @p0), ('i9admin', 'Incident', @p0)", crit)
        s.GetPage("ComponentAssociations.aspx")
        Dim html = s.PostBack("ComponentAssociations.aspx", F("EAModule", "Asset"), eventTarget:="EAModule")
        ' The list is filled for Asset first, so the option value found by text is the Asset
        ' row's. DeleteCriteriaYes then confirms the delete.
        s.PostBack("ComponentAssociations.aspx", F("PreSavedCriteria", OptionValue(html, "PreSavedCriteria", crit)), "DeletePreSavedCriteria")
        s.PostBack("ComponentAssociations.aspx", Nothing, "DeleteCriteriaYes")
        ' string_agg over what is left must give only Incident, proving the delete was limited to
        ' one module.
        Assert.Equal("Incident", Q("select string_agg(EAModule, ',') from SearchCriteria where Criteria = @p0", crit))
        WebSession.DbScalar("delete from SearchCriteria where Criteria = @p0", crit)
    End Sub

    <Fact> Public Sub AuditPagesShowTheChangesAndTheAssetsIncidents()
        Dim s = Admin()
        Dim tag = Unique("AAU"), id = Unique("CAU")
        NewAsset(s, tag)
        OpenAsset(s, tag)
        s.PostBack("Asset.aspx", F("Location", "Hall 1"), "SaveAsset")
        ' The incident points to the asset by its tag in IncidentAssetID. The returned IncidentID
        ' is later found as a link's text.
        Dim incident = Q("insert into Incident (Summary, Status, Priority, FirstName, LastName, IncidentAssetID) values ('Fan noise ' || @p0, 'Open', 2, 'Ann', 'Lee', @p0) returning IncidentID", tag)
        Dim html = s.PostBack("Asset.aspx", Nothing, "Audit")
        html = s.PostBack("AssetAudit.aspx", Nothing, "ShowAuditEntries")
        ' The audit row must show the field Location, the acting agent, an empty or &nbsp; old
        ' value, and the new value Hall 1.
        Assert.Matches(">Location</a></td><td>i9admin</td><td>(&nbsp;)?</td><td>Hall 1</td>", html)
        html = s.PostBack("AssetAudit.aspx", Nothing, "ShowAssetIncidents")
        Assert.Contains("Fan noise " & tag, html)
        ' Clicking the incident's id link must move the session to the incident page.
        html = s.PostBack("AssetAudit.aspx", Nothing, eventTarget:=RowLink(html, incident))
        Assert.Contains("Incident.aspx", s.Url.ToString())

        NewComponent(s, id)
        OpenComponent(s, id)
        s.PostBack("Component.aspx", F("Location", "Shelf 4"), "SaveComponent")
        html = s.PostBack("Component.aspx", Nothing, "Audit")
        Assert.Matches(">Location</a></td><td>i9admin</td><td>(&nbsp;)?</td><td>Shelf 4</td>", html)
    End Sub

    <Fact> Public Sub AuditEntriesShowAgainAfterTheAssetsIncidents()
        Dim s = Admin()
        Dim tag = Unique("AAV")
        NewAsset(s, tag)
        OpenAsset(s, tag)
        s.PostBack("Asset.aspx", F("Location", "Hall 2"), "SaveAsset")
        s.PostBack("Asset.aspx", Nothing, "Audit")
        s.PostBack("AssetAudit.aspx", Nothing, "ShowAssetIncidents")
        ' Switching back from the incidents view must show the audit entries again.
        Assert.Matches(">Location</a></td><td>i9admin</td><td>(&nbsp;)?</td><td>Hall 2</td>", s.PostBack("AssetAudit.aspx", Nothing, "ShowAuditEntries"))
    End Sub

    <Fact> Public Sub AssetComponentsAndLicensesShowAttachAndDetach()
        Dim s = Admin()
        Dim tag = Unique("ACL"), id = Unique("0CC") ' sorts first in the available lists (20 a page)
        Dim lic = Unique("0LIC")
        ' The licence name starts with 0LIC so it sorts early in the available list.
        WebSession.DbScalar("insert into IndividualLicense (SoftwareID, LicenseName, LicenseType) values (1, @p0, 'Per Seat')", lic)
        NewComponent(s, id)
        NewAsset(s, tag)
        Dim assetId = Q("select AssetID from Asset where Asset = @p0", tag)
        OpenAsset(s, tag)
        ' components: available ones, attach, the asset's own, detach after Yes
        s.PostBack("Asset.aspx", Nothing, "Components")
        Dim html = s.PostBack("AssetComponents.aspx", Nothing, "AvailableComponents")
        ' The first link of the component's row selects it, and AddComponent is expected enabled
        ' only after that.
        html = s.PostBack("AssetComponents.aspx", Nothing, eventTarget:=RowLinks(html, id)(0))
        Assert.True(Enabled(html, "AddComponent"))
        html = s.PostBack("AssetComponents.aspx", Nothing, "AddComponent")
        ' A component attached from the asset side also stores the asset's tag text.
        Assert.Equal(tag, Q("select ComponentAssetID from Component where Component = @p0", id))
        html = s.PostBack("AssetComponents.aspx", Nothing, "ShowComponents")
        html = s.PostBack("AssetComponents.aspx", Nothing, eventTarget:=RowLinks(html, id)(0))
        s.PostBack("AssetComponents.aspx", Nothing, "RemoveComponent")
        s.PostBack("AssetComponents.aspx", Nothing, "YesClick")
        Assert.Equal("", Q("select coalesce(ComponentAssetID, '') from Component where Component = @p0", id))
        ' licences: available ones, attach, the asset's own, detach after Yes
        s.PostBack("AssetComponents.aspx", Nothing, "Licenses")
        html = s.PostBack("AssetLicenses.aspx", Nothing, "ShowAvailableLicenses")
        html = s.PostBack("AssetLicenses.aspx", Nothing, eventTarget:=RowLinks(html, lic)(0))
        html = s.PostBack("AssetLicenses.aspx", Nothing, "AddComponent")
        ' A licence, unlike a component, stores the numeric AssetID.
        Assert.Equal(assetId, Q("select AssetID from IndividualLicense where LicenseName = @p0", lic))
        html = s.PostBack("AssetLicenses.aspx", Nothing, "ShowSoftware")
        Assert.Contains(">" & lic & "<", html)
        ' The licence is selected among the asset's own licences before RemoveComponent and
        ' YesClick detach it. AssetID then reads "" because it is NULL.
        html = s.PostBack("AssetLicenses.aspx", Nothing, eventTarget:=RowLinks(html, lic)(0))
        s.PostBack("AssetLicenses.aspx", Nothing, "RemoveComponent")
        s.PostBack("AssetLicenses.aspx", Nothing, "YesClick")
        Assert.Equal("", Q("select AssetID from IndividualLicense where LicenseName = @p0", lic))
        WebSession.DbScalar("delete from IndividualLicense where LicenseName = @p0", lic)
    End Sub

    <Fact> Public Sub AssetConsoleLinksOpenTheirPages()
        Dim s = Admin()
        ' the main console's Asset Management button opens the asset console
        s.GetPage("Console.aspx")
        s.PostBack("Console.aspx", Nothing, "Assets")
        Assert.EndsWith("/AssetConsole.aspx", s.Url.AbsolutePath)
        ' Each entry is a control name and the page it must lead to, split at "|". The console is
        ' fetched fresh before each click.
        For Each link In {"Assets|AssetSearch.aspx", "ImageButton2|AssetSearch.aspx", "Components|ComponentSearch.aspx", "ImageButton1|ComponentSearch.aspx",
                          "ManageSoftware|SoftwareSearch.aspx", "ManageSoftwareImageButton|SoftwareSearch.aspx"}
            Dim parts = link.Split("|"c)
            s.GetPage("AssetConsole.aspx")
            s.PostBack("AssetConsole.aspx", Nothing, parts(0))
            Assert.EndsWith("/" & parts(1), s.Url.AbsolutePath)
        Next
        s.GetPage("AssetConsole.aspx")
        ' ChangePassword is triggered as an event target, not as a posted button.
        s.PostBack("AssetConsole.aspx", Nothing, eventTarget:="ChangePassword")
        Assert.EndsWith("/ChangePassword.aspx", s.Url.AbsolutePath)
    End Sub

    <Fact> Public Sub PreDefinedCostsListsItsCostItems()
        Dim s = Admin()
        Dim item = Unique("Cost")
        WebSession.DbScalar("insert into PreDefinedCost (Description, CostClass, CostType, CostCategory, CostCenter, UnitType, Rate, Cost, Enabled) values (@p0, 'Hardware', 'Purchase', 'Capital', 'IT', 'Each', 0, 55, 'TRUE')", item)
        Dim id = Q("select PreDefinedCostID from PreDefinedCost where Description = @p0", item)
        Dim html = s.GetPage("PreDefinedCosts.aspx")
        ' The grid link's text is the cost item's numeric id, and opening it fills the form from
        ' that row.
        html = s.PostBack("PreDefinedCosts.aspx", Nothing, eventTarget:=RowLink(html, id))
        Assert.Equal(item, Field(html, "Description"))
        Assert.Equal("55", Field(html, "Cost"))
        WebSession.DbScalar("delete from PreDefinedCost where Description = @p0", item)
    End Sub

    ' ---- rules the jobs rest on ----

    <Fact> Public Sub AssetRules_DuplicatesDatesSelfLinksTemplatesAndDeleteCascade()
        Dim s = Admin()
        Dim tag = Unique("AR"), comp = Unique("ARC"), lic = Unique("ARL")
        NewAsset(s, tag)
        Dim assetId = Q("select AssetID from Asset where Asset = @p0", tag)
        ' a second asset with the same AssetID and a bad date are refused
        Assert.Contains("already an Asset with the same AssetID", Msg(NewAsset(s, tag)))
        Assert.Equal("1", Q("select count(*) from Asset where Asset = @p0", tag))
        s.GetPage("Asset.aspx")
        s.PostBack("Asset.aspx", Nothing, "ClearButton")
        ' A day and month of 31 is invalid in either day/month order, so the date is refused
        ' whatever format the server reads.
        Assert.Contains("Received Date is not a proper date", Msg(s.PostBack("Asset.aspx", F("AssetID", Unique("AR2"), "ReceivedDate", "31/31/2026"), "SaveAsset")))
        ' an asset cannot be associated with itself
        OpenAsset(s, tag)
        s.PostBack("Asset.aspx", Nothing, "Associations")
        Dim html = s.PostBack("AssetAssociations.aspx", F("EAModule", "Asset"), eventTarget:="EAModule")
        html = s.PostBack("AssetAssociations.aspx", Nothing, "Search")
        ' The current asset is chosen from the search grid as its own target, which adding must
        ' refuse.
        html = s.PostBack("AssetAssociations.aspx", Nothing, eventTarget:=RowAction(html, "Test " & tag, "Datagrid2"))
        Assert.Contains("cannot Associate an Asset to itself", Msg(s.PostBack("AssetAssociations.aspx", F("AssociationType", "Depends On", "Status", "Valid"), "AddAssociation")))
        ' a template is not found by the asset search, and its page deletes it after Yes
        OpenAsset(s, tag)
        Dim tpl = Unique("ART")
        html = s.PostBack("Asset.aspx", F("AssetID", tpl, "AssetName", tpl), "SavePreDefinedAsset")
        s.GetPage("AssetSearch.aspx")
        ' Templates have negative AssetIDs, and the quick search must not list them.
        Assert.DoesNotContain(">" & tpl & "<", s.PostBack("AssetSearch.aspx", F("AssetID", tpl), "QuickSearch"))
        html = s.GetPage("PreDefinedAsset.aspx")
        ' The last link of the template's row selects it on the template page, whose delete button
        ' is named DeletePreSavedCriteria.
        s.PostBack("PreDefinedAsset.aspx", Nothing, eventTarget:=RowLinks(html, tpl).Last())
        s.PostBack("PreDefinedAsset.aspx", Nothing, "DeletePreSavedCriteria")
        s.PostBack("PreDefinedAsset.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Asset where Asset = @p0", tpl))
        ' deleting the asset removes its tab rows and components, unlinks its licences, audits the delete
        For Each table In {"Attribute", "Finance", "Schedule", "Association", "Attachments"}
            WebSession.DbScalar("insert into " & table & " (EAModule, EAModuleID) values ('Asset', " & assetId & ")")
        Next
        ' The component is linked by the asset's tag and the licence by its numeric id, the same
        ' keys the attach pages use.
        WebSession.DbScalar("insert into Component (Component, ComponentAssetID) values (@p0, @p1)", comp, tag)
        WebSession.DbScalar("insert into IndividualLicense (LicenseName, AssetID, AssetName) values (@p0, " & assetId & ", @p1)", lic, tag)
        OpenAsset(s, tag)
        s.PostBack("Asset.aspx", Nothing, "DeleteAsset")
        s.PostBack("Asset.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Asset where Asset = @p0", tag))
        For Each table In {"Attribute", "Finance", "Schedule", "Association", "Attachments"}
            Assert.Equal("0", Q("select count(*) from " & table & " where EAModule = 'Asset' and EAModuleID = " & assetId))
        Next
        ' Deleting the asset deletes its component outright but only clears the licence's AssetID.
        ' An audit row marked Delete Asset is also written.
        Assert.Equal("0", Q("select count(*) from Component where Component = @p0", comp))
        Assert.Equal("", Q("select AssetID from IndividualLicense where LicenseName = @p0", lic))
        Assert.Equal("1", Q("select count(*) from Audit where EAModule = 'Asset' and ID = " & assetId & " and AuditField = 'Delete Asset'"))
        WebSession.DbScalar("delete from IndividualLicense where LicenseName = @p0", lic)
    End Sub

    <Fact> Public Sub ComponentRules_DatesTemplatesAndDeleteCascadeWithItsOwnFolder()
        Dim s = Admin()
        Dim id = Unique("CR")
        NewComponent(s, id)
        Dim compId = Q("select ComponentID from Component where Component = @p0", id)
        ' a bad date is refused
        OpenComponent(s, id)
        Assert.Contains("Received Date is not a proper date", Msg(s.PostBack("Component.aspx", F("ReceivedDate", "someday"), "SaveComponent")))
        ' a template is not found by the component search, and its page deletes it after Yes
        Dim tpl = Unique("CRT")
        ' ReceivedDate is posted empty so the template save does not meet the date check just
        ' shown.
        Dim html = s.PostBack("Component.aspx", F("ComponentID", tpl, "ComponentName", tpl, "ReceivedDate", ""), "SavePreDefined")
        s.GetPage("ComponentSearch.aspx")
        Assert.DoesNotContain(">" & tpl & "<", s.PostBack("ComponentSearch.aspx", F("ComponentID", tpl), "QuickSearch"))
        html = s.GetPage("PreDefinedComponent.aspx")
        s.PostBack("PreDefinedComponent.aspx", Nothing, eventTarget:=RowLinks(html, tpl).Last())
        s.PostBack("PreDefinedComponent.aspx", Nothing, "DeletePreSavedCriteria")
        s.PostBack("PreDefinedComponent.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Component where Component = @p0", tpl))
        ' deleting the component removes its tab rows and its own attachment folder, and audits the delete
        OpenComponent(s, id)
        html = s.PostBack("Component.aspx", Nothing, "Attachments")
        Upload(s, "ComponentAttachments.aspx", html, "rule.txt", "x", "AddAttachment")
        ' The folder is the stored file path without its file name, with backslashes turned into
        ' slashes. For example, "a\b\rule.txt" gives "a/b".
        Dim folder = Q("select FileName from Attachments where EAModule = 'Component' and EAModuleID = " & compId).Replace("\", "/")
        folder = folder.Substring(0, folder.LastIndexOf("/"c))
        Assert.True(IO.Directory.Exists(folder), folder)
        ' Rows for the remaining tab tables are added by hand. Attachments already has the
        ' uploaded file's row.
        For Each table In {"Attribute", "Finance", "Association"}
            WebSession.DbScalar("insert into " & table & " (EAModule, EAModuleID) values ('Component', " & compId & ")")
        Next
        OpenComponent(s, id)
        s.PostBack("Component.aspx", Nothing, "DeleteComponent")
        s.PostBack("Component.aspx", Nothing, "Yes")
        Assert.Equal("0", Q("select count(*) from Component where Component = @p0", id))
        For Each table In {"Attribute", "Finance", "Association", "Attachments"}
            Assert.Equal("0", Q("select count(*) from " & table & " where EAModule = 'Component' and EAModuleID = " & compId))
        Next
        ' The component's delete must remove its attachment folder from disk as well as the table
        ' rows.
        Assert.False(IO.Directory.Exists(folder), folder)
        Assert.Equal("1", Q("select count(*) from Audit where EAModule = 'Component' and ID = " & compId & " and AuditField = 'Delete Component'"))
    End Sub

    <Fact> Public Sub ComponentIsFoundByADateTogetherWithItsID()
        Dim s = Admin()
        Dim id = Unique("CD")
        NewComponent(s, id)
        OpenComponent(s, id)
        ' The received date is stored first, so the search by date can match it.
        s.PostBack("Component.aspx", F("ReceivedDate", "1/5/2026"), "SaveComponent")
        s.GetPage("ComponentSearch.aspx")
        ' Both the ID and the date are filled in, and the component must still be found with the
        ' two combined.
        Assert.Contains(">" & id & "<", s.PostBack("ComponentSearch.aspx", F("ComponentID", id, "ReceivedDate", "1/5/2026"), "QuickSearch"))
    End Sub

    ''' <summary>A company with one business unit, site, organisation and department, named from u.</summary>
    Private Shared Function NewOrganisation(u As String) As String
        ' Each level is inserted with RETURNING, so its new id feeds the child rows. Every row
        ' also repeats its parents' ids and names. Only the company id is returned, because
        ' Cascade starts from it.
        Dim cid = Q("insert into Company (CompanyName) values ('Co' || @p0) returning CompanyID", u)
        Dim bid = Q("insert into BusinessUnit (BusinessUnitName, CompanyID, CompanyName) values ('Bu' || @p0, " & cid & ", 'Co' || @p0) returning BusinessUnitID", u)
        Dim sid = Q("insert into Site (SiteName, CompanyID, CompanyName, BusinessUnitID, BusinessUnitName) values ('Si' || @p0, " & cid & ", 'Co' || @p0, " & bid & ", 'Bu' || @p0) returning SiteID", u)
        Dim oid = Q("insert into Organization (OrganizationName, CompanyID, CompanyName, BusinessUnitID, BusinessUnitName, SiteID, SiteName) values ('Or' || @p0, " & cid & ", 'Co' || @p0, " & bid & ", 'Bu' || @p0, " & sid & ", 'Si' || @p0) returning OrganizationID", u)
        Q("insert into Department (DepartmentName, CompanyID, CompanyName, BusinessUnitID, BusinessUnitName, SiteID, SiteName, OrganizationID, OrganizationName) values ('De' || @p0, " & cid & ", 'Co' || @p0, " & bid & ", 'Bu' || @p0, " & sid & ", 'Si' || @p0, " & oid & ", 'Or' || @p0)", u)
        Return cid
    End Function

    ''' <summary>Walks page's organisation lists down from the company, each list offering the next level.</summary>
    Private Shared Function Cascade(s As WebSession, page As String, siteList As String, cid As String, u As String) As String
        ' The company list takes the id directly. Each later list is set by the option value
        ' matching the name built from u, and each postback fills the next list. siteList differs
        ' per page, AssetSite or ComponentSite.
        Dim html = s.PostBack(page, F("Company", cid), eventTarget:="Company")
        html = s.PostBack(page, F("BusinessUnit", OptionValue(html, "BusinessUnit", "Bu" & u)), eventTarget:="BusinessUnit")
        html = s.PostBack(page, F(siteList, OptionValue(html, siteList, "Si" & u)), eventTarget:=siteList)
        html = s.PostBack(page, F("Organization", OptionValue(html, "Organization", "Or" & u)), eventTarget:="Organization")
        Return s.PostBack(page, F("Department", OptionValue(html, "Department", "De" & u)), eventTarget:="Department")
    End Function

    <Fact> Public Sub OrganisationCascadeIsSavedOnAssetAndComponent()
        Dim s = Admin()
        ' A shorter tick suffix with no dash serves as the shared part of every organisation name.
        Dim u = DateTime.Now.Ticks.ToString().Substring(9)
        Dim cid = NewOrganisation(u)
        Dim tag = Unique("AO"), id = Unique("CO")
        s.GetPage("Asset.aspx")
        s.PostBack("Asset.aspx", Nothing, "ClearButton")
        Cascade(s, "Asset.aspx", "AssetSite", cid, u)
        s.PostBack("Asset.aspx", F("AssetID", tag), "SaveAsset")
        ' All five levels must be stored as names, joined with | for a single comparison.
        Assert.Equal("Co" & u & "|Bu" & u & "|Si" & u & "|Or" & u & "|De" & u, Q("select Company || '|' || BusinessUnit || '|' || Site || '|' || Organization || '|' || Department from Asset where Asset = @p0", tag))
        s.GetPage("Component.aspx")
        s.PostBack("Component.aspx", Nothing, "ClearButton")
        Cascade(s, "Component.aspx", "ComponentSite", cid, u)
        s.PostBack("Component.aspx", F("ComponentID", id), "SaveComponent")
        Assert.Equal("Co" & u & "|Bu" & u & "|Si" & u & "|Or" & u & "|De" & u, Q("select Company || '|' || BusinessUnit || '|' || Site || '|' || Organization || '|' || Department from Component where Component = @p0", id))
    End Sub

    <Fact> Public Sub ChosenAssigneeIsKeptWhenTheBusinessUnitChanges()
        Dim s = Admin()
        Dim u = DateTime.Now.Ticks.ToString().Substring(9)
        Dim cid = NewOrganisation(u), tag = Unique("AB")
        ' The contact belongs to the new company by name, so it can be picked as the assignee once
        ' that company is chosen.
        Q("insert into Contact (ContactID, CompanyName) values ('Ct' || @p0, 'Co' || @p0)", u)
        s.GetPage("Asset.aspx")
        s.PostBack("Asset.aspx", Nothing, "ClearButton")
        s.PostBack("Asset.aspx", F("Company", cid), eventTarget:="Company")
        Dim html = s.PostBack("Asset.aspx", F("AssignedTo", "Ct" & u), eventTarget:="AssignedTo")
        ' Changing the business unit after the assignee is picked must not reset it. The saved
        ' Owner column shows that.
        s.PostBack("Asset.aspx", F("BusinessUnit", OptionValue(html, "BusinessUnit", "Bu" & u)), eventTarget:="BusinessUnit")
        s.PostBack("Asset.aspx", F("AssetID", tag), "SaveAsset")
        Assert.Equal("Ct" & u, Q("select Owner from Asset where Asset = @p0", tag))
    End Sub

    <Fact> Public Sub ComponentTierListsOfferEachEntryOnceAfterPostbacks()
        Dim s = Admin()
        Dim p = Unique("CP")
        ' A one-product categorisation with tiers V9, Plat9 and Db9 is added for the Asset module.
        ' The Finally block removes it even if an assertion fails.
        Q("insert into Categorizations (Product, Version, Platform, DB, Company, EAModule) values (@p0, 'V9', 'Plat9', 'Db9', '', 'Asset')", p)
        Try
            s.GetPage("Component.aspx")
            s.PostBack("Component.aspx", Nothing, "ClearButton")
            s.PostBack("Component.aspx", F("Tier1", p), eventTarget:="Tier1")
            s.PostBack("Component.aspx", F("Tier2", "V9"), eventTarget:="Tier2")
            Dim html = s.PostBack("Component.aspx", F("Tier3", "Plat9"), eventTarget:="Tier3")
            ' After three tier postbacks, V9 must appear exactly once, so repeated postbacks do
            ' not add the same entry again.
            Assert.Single(Regex.Matches(html, ">V9</option>"))
        Finally
            Q("delete from Categorizations where Product = @p0", p)
        End Try
    End Sub

    <Fact> Public Sub BlankOrganisationEmptiesTheComponentDepartments()
        Dim s = Admin()
        Dim u = DateTime.Now.Ticks.ToString().Substring(9)
        Dim cid = NewOrganisation(u)
        s.GetPage("Component.aspx")
        s.PostBack("Component.aspx", Nothing, "ClearButton")
        ' The full cascade must list the department before it is cleared.
        Assert.Contains(">De" & u & "<", Cascade(s, "Component.aspx", "ComponentSite", cid, u))
        ' Posting "0" for the organisation must empty the department list, so De plus u
        ' disappears.
        Dim html = s.PostBack("Component.aspx", F("Organization", "0"), eventTarget:="Organization")
        Assert.DoesNotContain(">De" & u & "<", html)
    End Sub

End Class
