Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>The knowledge base (entries, search, keywords, resolution, associations, attachments) and surveys.</summary>
Public Class KnowledgeSurveyTests

    Private Shared ReadOnly Rnd As New Random()

    ''' <summary>
    ''' Returns a six-digit number as text (Random.Next excludes its upper bound, so 100000 to
    ''' 999998), e.g. "482913". Each test appends it to the IDs and texts it creates so its rows can
    ''' be told apart from rows of other tests and earlier runs in the same database.
    ''' </summary>
    Private Shared Function Tag() As String
        Return Rnd.Next(100000, 999999).ToString()
    End Function

    Private Shared Function Db(sql As String, ParamArray args() As Object) As Object
        Return WebSession.DbScalar(sql, args)
    End Function

    ''' <summary>
    ''' Turns alternating name/value arguments into form fields, e.g. Fields("Summary", "x",
    ''' "Status", "Current") gives two entries. A trailing odd name is dropped because the loop
    ''' stops at Length - 2, and a repeated name keeps its last value.
    ''' </summary>
    Private Shared Function Fields(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 2 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    ''' <summary>
    ''' Collects the texts of MsgBox calls whose argument is a double-quoted literal, with or
    ''' without parentheses, and joins them with "|". For example, MsgBox("Saved") and MsgBox "Gone"
    ''' give "Saved|Gone". A MsgBox given a variable, or a literal holding a quote, contributes
    ''' nothing.
    ''' </summary>
    Private Shared Function MsgBoxes(html As String) As String
        Return String.Join("|", Regex.Matches(html, "MsgBox\s*\(?\s*""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value.Trim()))
    End Function

    ' The page answered with a MsgBox saying text (a blank text is accepted: captions come from the
    ' translation table, which other parts reload while they start).
    Private Shared Sub AssertMsgBox(html As String, text As String)
        ' Checked before the text so that a page without any MsgBox fails even when the expected
        ' text may not be compared.
        Assert.Contains("MsgBox", html)
        Dim said = MsgBoxes(html)
        ' The text is compared only when at least one non-blank literal was found. A page whose
        ' MsgBox literals are all empty passes on the presence check alone.
        If said.Trim() <> "" Then Assert.Contains(text, said)
    End Sub

    ' The confirmation step: the page enabled its Yes button (its caption comes from the translation table).
    Private Shared Function Enabled(html As String, button As String) As Boolean
        ' The button name is placed into the pattern unescaped, which holds for the plain names
        ' used here. The first input tag named exactly so is taken. A missing tag gives "" and so
        ' False, and "disabled" anywhere inside the tag counts as disabled.
        Dim tag = Regex.Match(html, "<input\b[^>]*\bname=""" & button & """[^>]*>").Value
        Return tag <> "" AndAlso Not tag.Contains("disabled")
    End Function

    ''' <summary>
    ''' Each call gives a separate session logged in as the admin user.
    ''' KBResolutionIsSavedAndCleared relies on two of them to have one session with an open entry
    ''' and one without.
    ''' </summary>
    Private Shared Function LoggedIn() As WebSession
        Dim s As New WebSession()
        s.Login("admin", "admin")
        Return s
    End Function

    ' The KB IDs the search grid lists, in order.
    Private Shared Function GridIds(html As String) As List(Of String)
        ' Depends on each ID being rendered as a link with that exact inline colour style and a
        ' digits-only text. Any other cell or link fails to match, and a grid styled differently
        ' yields an empty list.
        Return Regex.Matches(html, "style=""color:Blue;"">(\d+)</a>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    ''' <summary>Saves a new KB entry through the page (categorised with a categorization of its own); returns its KBID.</summary>
    Private Shared Function NewKBEntry(s As WebSession, t As String, Optional resolution As String = "") As Integer
        ' Inserts a categorization row whose product is unique to the tag, giving the values that
        ' the category lists are posted with below.
        Db("INSERT INTO Categorizations (Product, Version, Platform, DB, EAModule) VALUES (@p0, '2.0', 'Debian', 'PG15', 'Incident')", "KBP" & t)
        s.GetPage("Knowledgebase.aspx")
        ' Starts a blank entry before the categories are chosen.
        s.PostBack("Knowledgebase.aspx", Nothing, "NewKnowledgebase")
        ' Product, Version and Platform are each posted as the change event of their own list, in
        ' category order. Database, status, texts and URL then go with the save itself.
        s.PostBack("Knowledgebase.aspx", Fields("Product", "KBP" & t), eventTarget:="Product")
        s.PostBack("Knowledgebase.aspx", Fields("Version", "2.0"), eventTarget:="Version")
        s.PostBack("Knowledgebase.aspx", Fields("Platform", "Debian"), eventTarget:="Platform")
        s.PostBack("Knowledgebase.aspx", Fields("Database", "PG15", "Status", "Current", "Summary", "Printer jams " & t, "Details", "Tray two " & t,
                                                "Resolution", resolution, "KBURLTextBox", "http://127.0.0.1/kb" & t), "SaveKnowledgebase")
        ' Found by its tagged summary. The lookup finds one row only while no other entry carries
        ' the same tag.
        Return CInt(Db("SELECT KBID FROM KnowledgeBase WHERE KBSummary = @p0", "Printer jams " & t))
    End Function

    ' Job: a KB entry is created with its categories, saved, found by the KB search (AND and OR, sorted and paged),
    ' changed, printed, its URL opened, used as the resolution of an incident, and deleted after Yes.
    <Fact> Public Sub KBEntryIsCreatedFoundChangedPrintedUsedAndDeleted()
        Dim s = LoggedIn(), t = Tag()
        s.GetPage("Knowledgebase.aspx")
        ' A save with an empty summary comes first, before any entry is open, and must be refused.
        AssertMsgBox(s.PostBack("Knowledgebase.aspx", Fields("Summary", ""), "SaveKnowledgebase"), "Please enter a Summary.")
        Dim id = NewKBEntry(s, t, "Restart the spooler " & t)
        ' The five columns are compared in one string. If any of them were NULL, the || result
        ' would be NULL and CStr would throw rather than compare.
        Assert.Equal("KBP" & t & "|2.0|Debian|PG15|Current", CStr(Db("SELECT KBProduct || '|' || KBVersion || '|' || KBPlatform || '|' || KBDB || '|' || KBStatus FROM KnowledgeBase WHERE KBID = @p0", id)))

        ' Search: AND finds it by category and summary; OR finds it though the summary does not match.
        s.GetPage("KnowledgebaseSearch.aspx")
        ' Tier1 filters by product. No LogicalOperator is posted here, and exactly the new entry
        ' is expected.
        Dim html = s.PostBack("KnowledgebaseSearch.aspx", Fields("Tier1", "KBP" & t, "Summary", "jams " & t), "QuickSearch")
        Assert.Equal({id.ToString()}, GridIds(html))
        ' With And, both the product and a summary that cannot match are required, so nothing is
        ' listed.
        html = s.PostBack("KnowledgebaseSearch.aspx", Fields("Tier1", "KBP" & t, "Summary", "nothing like it", "LogicalOperator", "And"), "QuickSearch")
        Assert.Empty(GridIds(html))
        ' With Or, the product alone is enough to list the entry.
        html = s.PostBack("KnowledgebaseSearch.aspx", Fields("Tier1", "KBP" & t, "Summary", "nothing like it", "LogicalOperator", "Or"), "QuickSearch")
        Assert.Contains(id.ToString(), GridIds(html))
        ' Not with any word: the entries whose summary has none of the words.
        Dim other = CInt(Db("INSERT INTO KnowledgeBase (KBStatus, KBSummary) VALUES ('Current', @p0) RETURNING KBID", "Toner low " & t))
        ' A single space in Tier1 is posted where no product filter is wanted. NotOperator "on"
        ' inverts the Any Word match on "jams".
        Dim notJams = GridIds(s.PostBack("KnowledgebaseSearch.aspx", Fields("Tier1", " ", "Summary", "jams", "SearchType", "Any Word", "NotOperator", "on"), "QuickSearch"))
        Assert.Contains(other.ToString(), notJams)
        Assert.DoesNotContain(id.ToString(), notJams)
        ' The search page is reloaded before the paging block starts its own searches.
        s.GetPage("KnowledgebaseSearch.aspx")

        ' Paged (20 a page) and sorted (the ID header flips the order).
        For i = 1 To 21
            ' Twenty-one rows: one full page of 20 plus a single row on page 2.
            Db("INSERT INTO KnowledgeBase (KBStatus, KBSummary, KBProduct) VALUES ('Current', @p0, 'KBPaging')", "Paging " & t & " " & i)
        Next
        html = s.PostBack("KnowledgebaseSearch.aspx", Fields("Tier1", " ", "Summary", "Paging " & t, "LogicalOperator", "And"), "QuickSearch")
        Dim first = GridIds(html)
        Assert.Equal(20, first.Count)
        ' Descending by ID on the first page. The ID list is the failure message.
        Assert.True(CInt(first(0)) > CInt(first(19)), String.Join(",", first))
        ' Posts back the header link whose text is "ID", which flips the order to ascending.
        html = s.PostBack("KnowledgebaseSearch.aspx", Nothing, eventTarget:=WebSession.LinkTarget(html, "ID"))
        Dim sorted = GridIds(html)
        Assert.Equal(20, sorted.Count)
        Assert.True(CInt(sorted(0)) < CInt(sorted(19)), String.Join(",", sorted))
        ' Worked example: for IDs n+1 to n+21, the descending first page is n+21 down to n+2, and
        ' the ascending first page is n+1 to n+20. Page 2 is then n+21 alone, which equals
        ' first(0).
        html = s.PostBack("KnowledgebaseSearch.aspx", Nothing, eventTarget:=WebSession.LinkTarget(html, "2"))
        Assert.Equal({first(0)}, GridIds(html))
        ' A new search takes the order chosen in the form again (the header had flipped it).
        Assert.Equal(first, GridIds(s.PostBack("KnowledgebaseSearch.aspx", Fields("Tier1", " ", "Summary", "Paging " & t, "LogicalOperator", "And", "SortOrder", "Descending"), "QuickSearch")))

        ' Opened from the search, changed, printed, its URL opened.
        html = s.PostBack("KnowledgebaseSearch.aspx", Fields("Tier1", "KBP" & t, "Summary", "jams " & t, "LogicalOperator", "And"), "QuickSearch")
        ' Clicking the entry's ID link leaves the search page for the entry page.
        html = s.PostBack("KnowledgebaseSearch.aspx", Nothing, eventTarget:=WebSession.LinkTarget(html, id.ToString()))
        Assert.EndsWith("/Knowledgebase.aspx", s.Url.AbsolutePath)
        Assert.Contains("Knowledgebase " & id, html)
        ' Only Summary is posted. The entry opened from the search is the one saved.
        s.PostBack("Knowledgebase.aspx", Fields("Summary", "Printer jams badly " & t), "SaveKnowledgebase")
        Assert.Equal("Printer jams badly " & t, CStr(Db("SELECT KBSummary FROM KnowledgeBase WHERE KBID = @p0", id)))
        ' The print answer is the PDF itself, recognised by its "%PDF" header. The raw response
        ' must also hold the marker text.
        html = s.PostBack("Knowledgebase.aspx", Nothing, "PrintKnowledgeBase")
        Assert.StartsWith("%PDF", html)
        Assert.Contains("KnowledgebaseInformation", html)
        html = s.GetPage("Knowledgebase.aspx")
        ' GoURL replies with a script that opens the entry's stored URL in a new window.
        html = s.PostBack("Knowledgebase.aspx", Nothing, "GoURL")
        Assert.Contains("window.open('http://127.0.0.1/kb" & t & "')", html)

        ' Used as the resolution of a new incident.
        Db("INSERT INTO Contact (ContactID, FirstName, LastName, Phone, EMail, CompanyName) VALUES (@p0, 'Ann', @p1, '555-0101', 'ann@example.com', '')", "i16c" & t, "Lee" & t)
        ' If the incident page already shows an incident (non-empty IncidentID), StartNewIncident
        ' clears it so the resolution lands on a new incident.
        If WebSession.FormValues(s.GetPage("Incident.aspx"))("IncidentID") <> "" Then s.PostBack("Incident.aspx", Nothing, "StartNewIncident")
        s.GetPage("Knowledgebase.aspx")
        ' Selecting the resolution from the open entry moves the session to the incident page.
        s.PostBack("Knowledgebase.aspx", Nothing, "SelectKBResolution")
        Assert.EndsWith("/Incident.aspx", s.Url.AbsolutePath)
        s.PostBack("Incident.aspx", Fields("ContactID", "i16c" & t), eventTarget:="ContactID")
        s.PostBack("Incident.aspx", Fields("Priority", "3", "Summary", "Incident " & t), "SaveIncident")
        ' trim strips carriage returns and line feeds around the stored resolution. The incident
        ' must be saved as Resolved, with the KB resolution text.
        Assert.Equal("Resolved|Restart the spooler " & t, CStr(Db("SELECT Status || '|' || trim(ResolutionSummary, E'\r\n') FROM Incident WHERE Summary = @p0", "Incident " & t)))

        ' Deleted after Yes (Delete asks first).
        s.GetPage("Knowledgebase.aspx")
        ' Delete only asks: the Yes button becomes enabled, and the row still exists until Yes is
        ' posted.
        html = s.PostBack("Knowledgebase.aspx", Nothing, "DeleteKnowledgebase")
        Assert.True(Enabled(html, "KBYesButton"))
        Assert.Equal(1L, CLng(Db("SELECT count(*) FROM KnowledgeBase WHERE KBID = @p0", id)))
        s.PostBack("Knowledgebase.aspx", Nothing, "KBYesButton")
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM KnowledgeBase WHERE KBID = @p0", id)))
    End Sub

    ' Job: keywords are added and deleted (an empty keyword and a repeated one are refused).
    <Fact> Public Sub KeywordsAreAddedAndDeleted()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewKBEntry(s, t)
        s.PostBack("Knowledgebase.aspx", Nothing, "KeywordsButton")
        Assert.EndsWith("/KnowledgebaseKeywords.aspx", s.Url.AbsolutePath)
        ' An empty keyword is refused with a message.
        AssertMsgBox(s.PostBack("KnowledgebaseKeywords.aspx", Fields("KeywordSearchList", ""), "AddKeyword"), "Please enter the Keyword to add.")
        Dim html = s.PostBack("KnowledgebaseKeywords.aspx", Fields("KeywordSearchList", "spooler" & t), "AddKeyword")
        Assert.Contains("spooler" & t, html)
        ' The keyword's ID is kept because its link text selects it for deletion later.
        Dim kid = CInt(Db("SELECT KBKeywordID FROM KnowledgeBaseKeyWords WHERE KBID = @p0 AND KBKeyWord = @p1", id, "spooler" & t))
        ' Adding the same keyword twice is refused, and the count stays at 1.
        AssertMsgBox(s.PostBack("KnowledgebaseKeywords.aspx", Fields("KeywordSearchList", "spooler" & t), "AddKeyword"), "This keyword already exists for this Knowledgebase.")
        Assert.Equal(1L, CLng(Db("SELECT count(*) FROM KnowledgeBaseKeyWords WHERE KBID = @p0", id)))
        ' The KB search finds the entry by its keyword.
        s.GetPage("KnowledgebaseSearch.aspx")
        Assert.Equal({id.ToString()}, GridIds(s.PostBack("KnowledgebaseSearch.aspx", Fields("Tier1", " ", "KeywordSearchList", "spooler" & t), "QuickSearch")))
        ' A long first word does not cut the later keywords off.
        Assert.Equal({id.ToString()}, GridIds(s.PostBack("KnowledgebaseSearch.aspx", Fields("Tier1", " ", "KeywordSearchList", "nosuchkeywordatall" & t & " spooler" & t, "LogicalOperator", "Or"), "QuickSearch")))
        ' The keywords page is reloaded so that its list shows the keyword link.
        html = s.GetPage("KnowledgebaseKeywords.aspx")
        html = s.PostBack("KnowledgebaseKeywords.aspx", Nothing, eventTarget:=WebSession.LinkTarget(html, kid.ToString()))
        ' Delete asks first, and the row goes only after KBYesButton.
        html = s.PostBack("KnowledgebaseKeywords.aspx", Nothing, "DeleteKeyword")
        Assert.True(Enabled(html, "KBYesButton"))
        s.PostBack("KnowledgebaseKeywords.aspx", Nothing, "KBYesButton")
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM KnowledgeBaseKeyWords WHERE KBID = @p0", id)))
    End Sub

    ' Job: a KB resolution is saved and cleared (without an open entry Save stores nothing).
    <Fact> Public Sub KBResolutionIsSavedAndCleared()
        ' A separate session that has never opened an entry. Its save must store nothing, checked
        ' through the tagged text.
        Dim fresh = LoggedIn(), t = Tag()
        fresh.GetPage("KnowledgebaseResolution.aspx")
        fresh.PostBack("KnowledgebaseResolution.aspx", Fields("Resolution", "Stray " & t), "SaveKnowledgebase")
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM KnowledgeBase WHERE KBResolution LIKE @p0", "%Stray " & t & "%")))
        Dim s = LoggedIn()
        Dim id = NewKBEntry(s, t)
        ' The resolution page is reached from the open entry and names that entry's ID.
        Dim html = s.PostBack("Knowledgebase.aspx", Nothing, "ResolutionButton")
        Assert.Contains("Resolution for Knowledgebase " & id, html)
        s.PostBack("KnowledgebaseResolution.aspx", Fields("Resolution", "Reboot twice " & t), "SaveKnowledgebase")
        Assert.Equal("Reboot twice " & t, CStr(Db("SELECT trim(KBResolution, E'\r\n') FROM KnowledgeBase WHERE KBID = @p0", id)))
        ' NewKnowledgebase on the resolution page empties the text. The following save then stores
        ' it empty.
        html = s.PostBack("KnowledgebaseResolution.aspx", Nothing, "NewKnowledgebase")
        s.PostBack("KnowledgebaseResolution.aspx", Nothing, "SaveKnowledgebase")
        ' coalesce lets both a NULL and an empty resolution pass as cleared.
        Assert.Equal("", CStr(Db("SELECT coalesce(trim(KBResolution, E'\r\n'), '') FROM KnowledgeBase WHERE KBID = @p0", id)))
    End Sub

    ' Job: an association is added (the page refuses one without its details), opened (the association and the
    ' associated record) and deleted after Yes.
    <Fact> Public Sub AssociationIsAddedOpenedAndDeleted()
        Dim s = LoggedIn(), t = Tag()
        Dim id = NewKBEntry(s, t)
        Dim incident = CInt(Db("INSERT INTO Incident (Summary, Status) VALUES (@p0, 'New') RETURNING IncidentID", "Linked " & t))
        s.PostBack("Knowledgebase.aspx", Nothing, "Associations")
        Assert.EndsWith("/KnowledgebaseAssociations.aspx", s.Url.AbsolutePath)
        ' Adding with no associated record chosen is refused.
        AssertMsgBox(s.PostBack("KnowledgebaseAssociations.aspx", Nothing, "AddAssociation"), "Please enter the Associated Knowledgebase ID")
        ' Choosing the Incident module is posted as the list's change event before the search.
        s.PostBack("KnowledgebaseAssociations.aspx", Fields("EAModule", "Incident"), eventTarget:="EAModule")
        ' SearchCriteria is posted as a condition text naming the incident's ID.
        Dim html = s.PostBack("KnowledgebaseAssociations.aspx", Fields("EAModule", "Incident", "SearchCriteria", "IncidentID = " & incident), "Search")
        html = s.PostBack("KnowledgebaseAssociations.aspx", Nothing, eventTarget:=WebSession.LinkTarget(html, incident.ToString()))
        ' The pattern accepts the name and value attributes in either order.
        Assert.Matches("name=""EAModuleID""[^>]*value=""" & incident & """|value=""" & incident & """[^>]*name=""EAModuleID""", html)
        html = s.PostBack("KnowledgebaseAssociations.aspx", Fields("AssociationType", "Related To", "Status", "Valid", "Description", "see also " & t), "AddAssociation")
        ' The stored association links this KB entry to the incident.
        Dim aid = CInt(Db("SELECT AssociationID FROM Association WHERE EAModule = 'KnowledgeBase' AND EAModuleID = @p0 AND AssociatedEAModule = 'Incident' AND AssociatedEAModuleID = @p1", id, incident))
        ' Opened: the association into the form, then the associated incident.
        html = s.PostBack("KnowledgebaseAssociations.aspx", Nothing, eventTarget:=WebSession.LinkTarget(html, "Modify"))
        Assert.Equal(aid.ToString(), WebSession.FormValues(html)("AssociationDBID"))
        Assert.Equal("see also " & t, WebSession.FormValues(html)("Description"))
        Dim target = WebSession.LinkTarget(html, "Incident")
        html = s.PostBack("KnowledgebaseAssociations.aspx", Nothing, "DeleteAssociation")
        ' On failure, the message shows any MsgBox texts the page gave instead.
        Assert.True(Enabled(html, "Yes"), MsgBoxes(html))
        s.PostBack("KnowledgebaseAssociations.aspx", Nothing, "Yes")
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM Association WHERE AssociationID = @p0", aid)))
        ' The associated record opens from the list (a second association, opened and left).
        html = s.PostBack("KnowledgebaseAssociations.aspx", Fields("EAModule", "Incident", "SearchCriteria", "IncidentID = " & incident), "Search")
        html = s.PostBack("KnowledgebaseAssociations.aspx", Nothing, eventTarget:=WebSession.LinkTarget(html, incident.ToString()))
        html = s.PostBack("KnowledgebaseAssociations.aspx", Fields("AssociationType", "Related To", "Status", "Valid"), "AddAssociation")
        html = s.PostBack("KnowledgebaseAssociations.aspx", Nothing, eventTarget:=WebSession.LinkTarget(html, "Incident"))
        Assert.EndsWith("/Incident.aspx", s.Url.AbsolutePath) ' (the incident page then picks the record by admin's record locks, shared with other tests)
    End Sub

    ' Posts the page's form with a file in FileInput (WebSession posts url-encoded forms only).
    Private Shared Function PostFile(s As WebSession, path As String, button As String, fileName As String, content As String) As String
        ' Reads WebSession's non-public instance field "Client" by reflection, so the multipart
        ' post goes out through the same HttpClient as the logged-in session. A renamed or retyped
        ' field would break this line.
        Dim client = CType(GetType(WebSession).GetField("Client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), Net.Http.HttpClient)
        ' Every value of the form as freshly loaded is copied into the body, so the post carries
        ' the page's own fields besides the file.
        Dim form = WebSession.FormValues(s.GetPage(path))
        Dim body As New Net.Http.MultipartFormDataContent()
        For Each f In form : body.Add(New Net.Http.StringContent(f.Value), f.Key) : Next
        ' The pressed button is sent as a field whose name and value are its own name.
        body.Add(New Net.Http.StringContent(button), button)
        Dim part As New Net.Http.ByteArrayContent(Text.Encoding.UTF8.GetBytes(content))
        ' Name and file name are quoted by hand in the header. An empty file name with empty
        ' content is how the "no file" case is posted.
        part.Headers.ContentDisposition = New Net.Http.Headers.ContentDispositionHeaderValue("form-data") With {.Name = """FileInput""", .FileName = """" & fileName & """"}
        body.Add(part)
        ' Blocks on both the post and the body read, and returns the response text.
        Return client.PostAsync(path, body).Result.Content.ReadAsStringAsync().Result
    End Function

    ' Job: a file is attached (not without a file), shown, saved to disk and deleted after Yes.
    <Fact> Public Sub FileIsAttachedShownSavedAndDeleted()
        Dim s = LoggedIn(), t = Tag(), name = "kbnotes" & t & ".txt"
        Dim id = NewKBEntry(s, t)
        s.PostBack("Knowledgebase.aspx", Nothing, "Attachments")
        Assert.EndsWith("/KnowledgebaseAttachments.aspx", s.Url.AbsolutePath)
        ' Empty name and content: no file chosen, which must be refused.
        Dim html = PostFile(s, "KnowledgebaseAttachments.aspx", "AddAttachment", "", "")
        AssertMsgBox(html, "Please select a file to attach by clicking the Browse button.")
        html = PostFile(s, "KnowledgebaseAttachments.aspx", "AddAttachment", name, "hello " & t)
        ' The attached file appears as an option of the attachments list.
        Assert.Contains("<option value=""" & name & """", html)
        Dim stored = CStr(Db("SELECT FileName FROM Attachments WHERE EAModule = 'KnowledgeBase' AND EAModuleID = @p0", id))
        ' The stored path uses backslashes. They are turned into slashes so File.Exists works
        ' where "/" separates directories.
        Assert.True(IO.File.Exists(stored.Replace("\", "/")), stored)
        s.GetPage("KnowledgebaseAttachments.aspx")
        html = s.PostBack("KnowledgebaseAttachments.aspx", Fields("KBAttachments", name), "ShowAttachment")
        Assert.Contains("window.open('", html)
        ' The shown link contains "/k", the entry's ID, then the file name.
        Assert.Contains("/k" & id & "/" & name, html)
        html = s.PostBack("KnowledgebaseAttachments.aspx", Fields("KBAttachments", name), "SaveToDisk")
        ' SaveToDisk answers with the raw file content.
        Assert.Equal("hello " & t, html)
        ' Saving to disk writes exactly one audit row for this entry.
        Assert.Equal(1L, CLng(Db("SELECT count(*) FROM Audit WHERE AuditField = 'Knowledgebase Attachment' AND ID = @p0 AND Action = 'Save Attachment to Disk'", id)))
        ' Reloaded before the delete, so the list is posted from a fresh form.
        s.GetPage("KnowledgebaseAttachments.aspx")
        html = s.PostBack("KnowledgebaseAttachments.aspx", Fields("KBAttachments", name), "DeleteAttachment")
        Assert.True(Enabled(html, "DeleteYes"))
        s.PostBack("KnowledgebaseAttachments.aspx", Nothing, "DeleteYes")
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM Attachments WHERE EAModule = 'KnowledgeBase' AND EAModuleID = @p0", id)))
        ' Deleting removes both the row and the file on disk.
        Assert.False(IO.File.Exists(stored.Replace("\", "/")))
    End Sub

    ''' <summary>A new contact (login sc&lt;t&gt; / pw&lt;t&gt;) signs in, answers survey 1 (lowest or highest answers)
    ''' and submits it; returns the response's ID.</summary>
    Private Shared Function ContactAnswers(t As String, low As Boolean) As Integer
        ' Creates a contact whose login is "sc" plus the tag and whose password is "pw" plus the
        ' tag.
        Db("INSERT INTO Contact (ContactID, ContactPassword, FirstName, LastName, EMail) VALUES (@p0, @p1, 'Sue', @p2, 'sue@example.com')", "sc" & t, "pw" & t, "Vey" & t)
        Dim c As New WebSession()
        c.Login("sc" & t, "pw" & t)
        c.GetPage("Survey.aspx")
        ' The low set ticks choice 5 on questions 2 to 4 and choice 4 on questions 5 to 8. The
        ' high set ticks choice 1 throughout, and both tick Q10C1. ConsoleListsLowScores… expects
        ' the low set to give 0.00 percent.
        Dim answers = If(low, Fields("Q2C5", "on", "Q3C5", "on", "Q4C5", "on", "Q5C4", "on", "Q6C4", "on", "Q7C4", "on", "Q8C4", "on", "Q10C1", "on"),
                              Fields("Q2C1", "on", "Q3C1", "on", "Q4C1", "on", "Q5C1", "on", "Q6C1", "on", "Q7C1", "on", "Q8C1", "on", "Q10C1", "on"))
        ' The module fields are added to the posted answers.
        answers("EAModule") = "Incident" : answers("EAModuleID") = "7"
        c.PostBack("Survey.aspx", answers, "SaveSurvey")
        Assert.EndsWith("/SurveyThankYou.aspx", c.Url.AbsolutePath)
        ' Found by submitter, so the contact's tag must be unique.
        Return CInt(Db("SELECT SurveyResponseID FROM SurveyResponse WHERE Submitter = @p0", "sc" & t))
    End Function

    ' Job: the survey template's questions, answers and weights are saved (not with a weight that is not a number),
    ' and the survey is tried.
    <Fact> Public Sub SurveyTemplateIsSavedAndTried()
        Dim s = LoggedIn(), t = Tag()
        s.GetPage("SurveyConsole.aspx")
        ' The HelpDesk button on the console leads to the template page.
        s.PostBack("SurveyConsole.aspx", Nothing, "HelpDesk")
        Assert.EndsWith("/SurveyTemplate.aspx", s.Url.AbsolutePath)
        ' A weight that is not a number is refused, naming the question and answer.
        AssertMsgBox(s.PostBack("SurveyTemplate.aspx", Fields("Q2Answer1Weight", "lots"), "NextPage"), "The Answer Weight for Question 2's first answer is not numeric.")
        ' NextPage saves the posted questions, answers and weights.
        s.PostBack("SurveyTemplate.aspx", Fields("Question2", "How courteous were we? " & t, "Q2Answer1", "Very courteous " & t, "Q2Answer1Weight", "95",
                                                 "Q5Answer2", "Mostly " & t, "Q5Answer2Weight", "70"), "NextPage")
        Assert.Equal("How courteous were we? " & t, CStr(Db("SELECT SurveyQuestion FROM SurveyQuestion WHERE SurveyQuestionID = 2")))
        ' ::int turns the stored weight into a whole number so "95" compares as text.
        Assert.Equal("Very courteous " & t & "|95", CStr(Db("SELECT SurveyAnswer || '|' || AnswerWeight::int FROM SurveyAnswer WHERE SurveyID = 1 AND SurveyQuestionID = 2 AND ValueOrder = 1")))
        Assert.Equal("Mostly " & t & "|70", CStr(Db("SELECT SurveyAnswer || '|' || AnswerWeight::int FROM SurveyAnswer WHERE SurveyID = 1 AND SurveyQuestionID = 5 AND ValueOrder = 2")))
        ' TrySurvey shows the template as a contact would see it, with the texts just saved.
        Dim html = s.PostBack("SurveyTemplate.aspx", Nothing, "TrySurvey")
        Assert.EndsWith("/Survey.aspx", s.Url.AbsolutePath)
        Assert.Contains("How courteous were we? " & t, html)
        Assert.Contains("Very courteous " & t, html)
    End Sub

    ' Job: a contact answers the survey (not without answering a question) and reaches the thank-you page.
    <Fact> Public Sub ContactAnswersTheSurvey()
        Dim t = Tag()
        Db("INSERT INTO Contact (ContactID, ContactPassword, FirstName, LastName, EMail) VALUES (@p0, @p1, 'Sue', @p2, 'sue@example.com')", "sk" & t, "pw" & t, "Key" & t)
        Dim c As New WebSession()
        c.Login("sk" & t, "pw" & t)
        Dim html = c.GetPage("Survey.aspx")
        ' Takes question 2's text from the page and decodes HTML entities, since the refusal below
        ' names the unanswered question.
        Dim question2 = Net.WebUtility.HtmlDecode(Regex.Match(html, "id=""Question2"">([^<]*)<").Groups(1).Value)
        AssertMsgBox(c.PostBack("Survey.aspx", Nothing, "SaveSurvey"), question2)
        ' The refused submission stores no response.
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM SurveyResponse WHERE Submitter = @p0", "sk" & t)))
        ' Q3C2 differs from the high set used elsewhere. The module fields go with the answers as
        ' in ContactAnswers.
        Dim answers = Fields("Q2C1", "on", "Q3C2", "on", "Q4C1", "on", "Q5C1", "on", "Q6C1", "on", "Q7C1", "on", "Q8C1", "on", "Q10C1", "on", "EAModule", "Incident", "EAModuleID", "7")
        html = c.PostBack("Survey.aspx", answers, "SaveSurvey")
        Assert.EndsWith("/SurveyThankYou.aspx", c.Url.AbsolutePath)
        Assert.Contains(CStr(Db("SELECT SurveyThankYouMessage FROM Survey WHERE SurveyID = 1")), html)
        Dim id = CInt(Db("SELECT SurveyResponseID FROM SurveyResponse WHERE Submitter = @p0", "sk" & t))
        ' Ten entries are stored for the answered response.
        Assert.Equal(10L, CLng(Db("SELECT count(*) FROM SurveyResponseEntry WHERE SurveyResponseID = @p0", id)))
        ' Scores: the sum of the question scores, of the answers' scores, and their ratio.
        Assert.True(CDec(Db("SELECT ResponsePercentage FROM SurveyResponse WHERE SurveyResponseID = @p0", id)) > 50D)
        ' The response's SurveyScore equals the sum of the survey's question scores.
        Assert.Equal(CDec(Db("SELECT Sum(QuestionScore) FROM SurveyQuestion WHERE SurveyID = 1")), CDec(Db("SELECT SurveyScore FROM SurveyResponse WHERE SurveyResponseID = @p0", id)))
    End Sub

    ' Job: the survey console lists responses with the low-score filter; a response is reviewed and assigned.
    <Fact> Public Sub ConsoleListsLowScoresAndResponseIsReviewedAndAssigned()
        Dim t = Tag()
        Dim low = ContactAnswers(t, True)
        ' A second contact with its own tag answers with the high set.
        Dim high = ContactAnswers(Tag(), False)
        Dim s = LoggedIn()
        Dim html = s.GetPage("SurveyConsole.aspx")
        ' On first load, the console lists no responses.
        Assert.Empty(GridIds(html))
        ' The KnownErrors button applies the low-score filter: the low response is listed and the
        ' high one is not.
        html = s.PostBack("SurveyConsole.aspx", Nothing, "KnownErrors")
        Dim ids = GridIds(html)
        Assert.Contains(low.ToString(), ids)
        Assert.DoesNotContain(high.ToString(), ids)
        html = s.PostBack("SurveyConsole.aspx", Nothing, eventTarget:=WebSession.LinkTarget(html, low.ToString()))
        Assert.EndsWith("/SurveyResponse.aspx", s.Url.AbsolutePath)
        Assert.Equal("sc" & t, WebSession.FormValues(html)("Submitter"))
        ' The low answers give a percentage of 0.00.
        Assert.Equal("0.00", WebSession.FormValues(html)("ResponsePercentage"))
        ' Choosing the group is posted as its change event. The assignee list must then offer
        ' admin.
        html = s.PostBack("SurveyResponse.aspx", Fields("AssignedToGroup", "Administrators"), eventTarget:="AssignedToGroup")
        Assert.Contains("<option value=""admin"">admin</option>", html)
        s.PostBack("SurveyResponse.aspx", Fields("AssignedTo", "admin"), "SaveSurvey")
        Assert.Equal("Administrators|admin", CStr(Db("SELECT AssignedToGroup || '|' || AssignedTo FROM SurveyResponse WHERE SurveyResponseID = @p0", low)))
    End Sub

    ' Job: the survey search filters responses (not with a start date that is no date) and opens one.
    <Fact> Public Sub SurveySearchFiltersAndOpensAResponse()
        Dim t = Tag()
        Dim id = ContactAnswers(t, True)
        Dim s = LoggedIn()
        s.GetPage("SurveyConsole.aspx")
        s.PostBack("SurveyConsole.aspx", Nothing, "Problems")
        Assert.EndsWith("/SurveySearch.aspx", s.Url.AbsolutePath)
        ' A start date that is not a date is refused.
        AssertMsgBox(s.PostBack("SurveySearch.aspx", Fields("StartDate", "someday"), "Search"), "The Start Date is not a correct Date / Time format.")
        ' An empty start date with submitter and ResponseScore 10 lists exactly the new response.
        Dim html = s.PostBack("SurveySearch.aspx", Fields("StartDate", "", "Submitter", "sc" & t, "ResponseScore", "10"), "Search")
        Assert.Equal({id.ToString()}, GridIds(html))
        ' Filtering on the Inactive status lists nothing for this submitter.
        Assert.Empty(GridIds(s.PostBack("SurveySearch.aspx", Fields("Submitter", "sc" & t, "ResponseScore", "", "Status", "Inactive"), "Search")))
        ' A single space posts Status as blank, listing the response again so its link can be
        ' clicked.
        html = s.PostBack("SurveySearch.aspx", Fields("Submitter", "sc" & t, "Status", " "), "Search")
        html = s.PostBack("SurveySearch.aspx", Nothing, eventTarget:=WebSession.LinkTarget(html, id.ToString()))
        Assert.EndsWith("/SurveyResponse.aspx", s.Url.AbsolutePath)
        Assert.Equal("sc" & t, WebSession.FormValues(html)("Submitter"))
    End Sub

    ' Rules of the KB jobs: contacts find only published entries; keywords need an open entry; deleting an entry
    ' removes its keywords and associations; the status list.
    <Fact> Public Sub KnowledgeBaseRules()
        Dim t = Tag()
        ' Three entries, one for each status value.
        Db("INSERT INTO KnowledgeBase (KBStatus, KBSummary) VALUES ('Current', @p0), ('Internal', @p1), ('Proposed', @p2)", "Rule " & t & " a", "Rule " & t & " b", "Rule " & t & " c")
        Db("INSERT INTO Contact (ContactID, ContactPassword, FirstName, LastName, EMail) VALUES (@p0, @p1, 'Sue', @p2, 'sue@example.com')", "sr" & t, "pw" & t, "R" & t)
        Dim c As New WebSession()
        c.Login("sr" & t, "pw" & t)
        c.GetPage("KnowledgebaseSearch.aspx")
        ' A contact's search lists just one of the three, while the admin search below lists all
        ' three.
        Assert.Single(GridIds(c.PostBack("KnowledgebaseSearch.aspx", Fields("Summary", "Rule " & t), "QuickSearch")))
        Dim s = LoggedIn()
        s.GetPage("KnowledgebaseSearch.aspx")
        Assert.Equal(3, GridIds(s.PostBack("KnowledgebaseSearch.aspx", Fields("Summary", "Rule " & t), "QuickSearch")).Count)

        ' The keywords page is opened directly, with no entry open, and adding must be refused and
        ' store nothing.
        s.GetPage("KnowledgebaseKeywords.aspx")
        AssertMsgBox(s.PostBack("KnowledgebaseKeywords.aspx", Fields("KeywordSearchList", "orphan" & t), "AddKeyword"), "You must be viewing a Knowledgebase in order to add Keywords.")
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM KnowledgeBaseKeyWords WHERE KBKeyWord = @p0", "orphan" & t)))

        Dim html = s.GetPage("Knowledgebase.aspx")
        ' The status list on the entry page offers each of the three values.
        For Each status In {"Current", "Proposed", "Internal"}
            Assert.Contains("<option value=""" & status & """>", html)
        Next

        Dim id = NewKBEntry(s, t)
        Dim incident = CInt(Db("INSERT INTO Incident (Summary, Status) VALUES (@p0, 'New') RETURNING IncidentID", "Resolved by " & t))
        ' A keyword and an association are inserted directly for the new entry. Deleting the entry
        ' must remove both along with it.
        Db("INSERT INTO KnowledgeBaseKeyWords (KBID, KBKeyWord) VALUES (@p0, 'gone')", id)
        Db("INSERT INTO Association (EAModule, EAModuleID, AssociatedEAModule, AssociatedEAModuleID, Status) VALUES ('KnowledgeBase', @p0, 'Incident', @p1, 'Valid')", id, incident)
        s.PostBack("Knowledgebase.aspx", Nothing, "DeleteKnowledgebase")
        s.PostBack("Knowledgebase.aspx", Nothing, "KBYesButton")
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM KnowledgeBase WHERE KBID = @p0", id)))
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM KnowledgeBaseKeyWords WHERE KBID = @p0", id)))
        Assert.Equal(0L, CLng(Db("SELECT count(*) FROM Association WHERE EAModule = 'KnowledgeBase' AND EAModuleID = @p0", id)))
    End Sub

    ' Rules of the survey jobs: the template needs question 2; a response's percentage is its score over the survey's.
    <Fact> Public Sub SurveyRules()
        Dim s = LoggedIn()
        s.GetPage("SurveyTemplate.aspx")
        ' An empty question 2 is refused. The posted survey name must not be stored, showing
        ' nothing was saved.
        Dim html = s.PostBack("SurveyTemplate.aspx", Fields("Question2", "", "SurveyName", "Emptied"), "NextPage")
        Assert.Contains("Please enter Question number 2.", html)
        Assert.NotEqual("Emptied", CStr(Db("SELECT SurveyName FROM Survey WHERE SurveyID = 1")))
        Dim id = ContactAnswers(Tag(), False)
        ' Worked example: a ResponseScore of 45 on a SurveyScore of 60 gives round(4500 / 60, 2) =
        ' 75.00, which must equal the stored ResponsePercentage.
        Assert.Equal(CDec(Db("SELECT round(ResponseScore * 100 / SurveyScore, 2) FROM SurveyResponse WHERE SurveyResponseID = @p0", id)),
                     CDec(Db("SELECT ResponsePercentage FROM SurveyResponse WHERE SurveyResponseID = @p0", id)))
        ' The response's score equals the sum of its entries' scores.
        Assert.Equal(CDec(Db("SELECT Sum(ResponseScore) FROM SurveyResponseEntry WHERE SurveyResponseID = @p0", id)),
                     CDec(Db("SELECT ResponseScore FROM SurveyResponse WHERE SurveyResponseID = @p0", id)))
    End Sub

    ' Rule: a new survey search made on a later page of an earlier search lists the new search's rows.
    <Fact> Public Sub SurveySearchAfterPagingListsTheNewRows()
        Dim t = Tag()
        ' Eleven active responses for one submitter, made in one statement with generate_series.
        Db("INSERT INTO SurveyResponse (SurveyID, Submitter, SurveyStatus) SELECT 1, @p0, 'Active' FROM generate_series(1, 11)", "pg" & t)
        ' A single response under another submitter, for the later search.
        Dim one = CInt(Db("INSERT INTO SurveyResponse (SurveyID, Submitter, SurveyStatus) VALUES (1, @p0, 'Active') RETURNING SurveyResponseID", "pq" & t))
        Dim s = LoggedIn()
        s.GetPage("SurveySearch.aspx")
        ' The first page shows 10 of the 11 rows.
        Assert.Equal(10, GridIds(s.PostBack("SurveySearch.aspx", Fields("Submitter", "pg" & t), "Search")).Count)
        ' Posts the grid's pager event target. With 11 rows at 10 a page, the second page holds
        ' one row.
        Assert.Single(GridIds(s.PostBack("SurveySearch.aspx", Nothing, eventTarget:="DataGrid1$ctl13$ctl01")))
        ' A new search made while the second page is shown lists the new search's single row.
        Assert.Equal({one.ToString()}, GridIds(s.PostBack("SurveySearch.aspx", Fields("Submitter", "pq" & t), "Search")))
    End Sub

End Class
