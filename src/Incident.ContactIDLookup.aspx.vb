' Turns the Incident page's selections and typed text into SQL-style WHERE fragments and passes
' them on through session state. Two handlers build Tier1 to Tier4 criteria from the Product,
' Version, Platform and Database lists, store them under gbl_ProblemSearchCriteriaString and
' redirect to ProblemSearch.aspx. The contact lookup builds a contact filter, stores it under
' IncidentContactSearchCriteria and refills the ContactID list from a late-bound BizClass.NET
' object. Other handlers only redirect to sibling pages, and one helper injects script that writes
' the browser's local time into a control. When Session "Tracing" is "False", errors jump to a
' label at the end of the handler and it ends silently; otherwise they propagate.
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports System.Configuration.ConfigurationManager
Partial Class Incident
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the Tier filter from each selected item's Text and joins the clauses with " And ".
    ''' For example, Product "Widget" and Platform "Linux" with Version and Database blank give
    ''' "Tier1 = 'Widget' And Tier3 = 'Linux'".
    ''' </summary>
    Private Sub SearchSimilarImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim SearchCriteriaString As String
        If Session.Item("Tracing") = "False" Then On Error GoTo errorhandler

        ' SaveDirtyData runs first, because the redirect at the end stops the rest of this
        ' request.
        SaveDirtyData()
        Session.Remove("KBSearchTier1")

        If Not IsNothing(Product.SelectedItem) AndAlso Trim(Product.SelectedItem.Text) <> "" Then
            ' Apostrophes are doubled so a value such as O'Neil stays inside its quoted literal.
            SearchCriteriaString = "Tier1 = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
        End If

        If Not IsNothing(Version.SelectedItem) AndAlso Trim(Version.SelectedItem.Text) <> "" Then
            ' The unassigned string is Nothing and Len(Nothing) is 0, so this test picks the first
            ' clause, which takes no " And " prefix.
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(Platform.SelectedItem) AndAlso Trim(Platform.SelectedItem.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        If Not IsNothing(Database.SelectedItem) AndAlso Trim(Database.SelectedItem.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        Session.Remove("gbl_ProblemSearchCriteriaString")
        ' An empty filter becomes "1=1", which is true for every row, so the search page always
        ' receives a usable condition.
        Session.Add("gbl_ProblemSearchCriteriaString", IIf(Len(SearchCriteriaString) = 0, "1=1", SearchCriteriaString))
        Response.Redirect("ProblemSearch.aspx")
' Reached only through the On Error jump; the handler then ends without a message.
errorhandler:
    End Sub
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        Response.Redirect("IncidentAttributes.aspx")
    End Sub
    Private Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Approvals.Click
        Response.Redirect("IncidentApprovals.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
    ''' <summary>
    ''' Unlike the image-button handler, this one takes each list's Value rather than its Text. It
    ''' does not call SaveDirtyData and does not substitute "1=1", so the stored string is
    ''' unassigned when nothing is selected.
    ''' </summary>
    Private Sub RelateToProblem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RelateToProblem.Click
        Dim SearchCriteriaString As String

        If Session.Item("Tracing") = "False" Then On Error GoTo errorhandler

        If Not IsNothing(Product.SelectedItem) AndAlso Trim(Product.SelectedItem.Text) <> "" Then
            ' In Visual Basic an unassigned string compares equal to "", so the first clause is
            ' written with a leading space and no " And ".
            If SearchCriteriaString = "" Then
                SearchCriteriaString = SearchCriteriaString & " Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            Else : SearchCriteriaString = SearchCriteriaString & " And Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        If Not IsNothing(Version.SelectedItem) AndAlso Trim(Version.SelectedItem.Value) <> "" Then
            If SearchCriteriaString = "" Then
                SearchCriteriaString = SearchCriteriaString & " Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            Else : SearchCriteriaString = SearchCriteriaString & " And Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        If Not IsNothing(Platform.SelectedItem) AndAlso Trim(Platform.SelectedItem.Text) <> "" Then
            If SearchCriteriaString = "" Then
                SearchCriteriaString = SearchCriteriaString & " Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            Else : SearchCriteriaString = SearchCriteriaString & " And Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        If Not IsNothing(Database.SelectedItem) AndAlso Trim(Database.SelectedItem.Text) <> "" Then
            If SearchCriteriaString = "" Then
                SearchCriteriaString = SearchCriteriaString & " Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            Else : SearchCriteriaString = SearchCriteriaString & " And Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        Session.Remove("gbl_ProblemSearchCriteriaString")
        Session.Add("gbl_ProblemSearchCriteriaString", SearchCriteriaString)
        Session.Remove("ProblemSearchDatagridPage")
        ' Stores 0 under ProblemSearchDatagridPage before the redirect, so the search page reads a
        ' page index of 0 for this new filter.
        Session.Add("ProblemSearchDatagridPage", 0)

        Response.Redirect("ProblemSearch.aspx")

errorhandler:
    End Sub

    ''' <summary>
    ''' Text boxes become prefix matches (Like 'value%') and drop-down lists become exact matches on
    ''' their trimmed Text, all joined with " And ". For example, FirstName "Ann" and City "Spring"
    ''' give "FirstName Like 'Ann%' And City Like 'Spring%'". Text-box values are not trimmed, so
    ''' trailing spaces stay inside the pattern.
    ''' </summary>
    Private Sub ContactIDLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactIDLookup.Click
        Dim SearchCriteriaString As String

        If Session.Item("Tracing") = "False" Then On Error GoTo errorhandler

        ' Trim(Nothing) returns "" in Visual Basic, so the non-short-circuit And does not fail
        ' when the text is missing.
        If Not IsNothing(FirstName.Text) And Trim(FirstName.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "FirstName Like '" & Replace(FirstName.Text, "'", "''") & "%'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And FirstName Like '" & Replace(FirstName.Text, "'", "''") & "%'"
            End If
        End If

        If Not IsNothing(LastName.Text) And Trim(LastName.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "LastName Like '" & Replace(LastName.Text, "'", "''") & "%'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And LastName Like '" & Replace(LastName.Text, "'", "''") & "%'"
            End If
        End If
        If Not IsNothing(CompanyDropDownList.SelectedItem) AndAlso Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "CompanyName = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And CompanyName = '" & Trim(Replace(CompanyDropDownList.SelectedItem.Text, "'", "''")) & "'"
            End If
        End If
        If Not IsNothing(BusinessUnit.SelectedItem) AndAlso Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "BusinessUnitName = '" & Trim(Replace(BusinessUnit.SelectedItem.Text, "'", "''")) & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And BusinessUnitName = '" & Trim(Replace(BusinessUnit.SelectedItem.Text, "'", "''")) & "'"
            End If
        End If
        If Not IsNothing(SiteDropDownList.SelectedItem) AndAlso Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "SiteName = '" & Trim(Replace(SiteDropDownList.SelectedItem.Text, "'", "''")) & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And SiteName = '" & Trim(Replace(SiteDropDownList.SelectedItem.Text, "'", "''")) & "'"
            End If
        End If

        If Not IsNothing(Department.SelectedItem) AndAlso Trim(Department.SelectedItem.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "DepartmentName = '" & Trim(Replace(Department.SelectedItem.Text, "'", "''")) & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And DepartmentName = '" & Trim(Replace(Department.SelectedItem.Text, "'", "''")) & "'"
            End If
        End If
        If Not IsNothing(Address.Text) And Trim(Address.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "StreetAddress Like '" & Replace(Address.Text, "'", "''") & "%'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And StreetAddress Like '" & Replace(Address.Text, "'", "''") & "%'"
            End If
        End If
        If Not IsNothing(City.Text) And Trim(City.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "City Like '" & Replace(City.Text, "'", "''") & "%'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And City Like '" & Replace(City.Text, "'", "''") & "%'"
            End If
        End If
        If Not IsNothing(Zip.Text) And Trim(Zip.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "PCode Like '" & Replace(Zip.Text, "'", "''") & "%'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And PCode Like '" & Replace(Zip.Text, "'", "''") & "%'"
            End If
        End If
        If Not IsNothing(State.SelectedItem) AndAlso Trim(State.SelectedItem.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "StateProv = '" & Trim(Replace(State.SelectedItem.Text, "'", "''")) & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And StateProv = '" & Trim(Replace(State.SelectedItem.Text, "'", "''")) & "'"
            End If
        End If
        If Not IsNothing(Phone.Text) And Trim(Phone.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "Phone Like '" & Replace(Phone.Text, "'", "''") & "%'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And Phone Like '" & Replace(Phone.Text, "'", "''") & "%'"
            End If
        End If
        If Not IsNothing(EMail.Text) And Trim(EMail.Text) <> "" Then
            If Len(SearchCriteriaString) < 1 Then
                SearchCriteriaString = "EMail Like '" & Replace(EMail.Text, "'", "''") & "%'"
            Else
                SearchCriteriaString = SearchCriteriaString & " And EMail Like '" & Replace(EMail.Text, "'", "''") & "%'"
            End If
        End If
        ' With no fields filled in, the filter falls back to "1=1" and matches every contact.
        If Len(SearchCriteriaString) = 0 Then
            SearchCriteriaString = "1=1"
        End If
        Session.Remove("IncidentContactSearchCriteria")
        Session.Add("IncidentContactSearchCriteria", SearchCriteriaString)

        ' The list is emptied and given a single blank entry first, so the looked-up IDs appear
        ' below an empty choice.
        ContactID.Items.Clear()
        ContactID.Items.Add(" ")

        If IsNothing(Session.Item("IncidentContactSearchCriteria")) Then
            Session.Add("IncidentContactSearchCriteria", "1=1")
        End If

        Dim objICDS As DataSet
        ' CreateObject binds by ProgID at run time, so EAGet and its argument types are checked
        ' only when the call runs. The local name Incident hides the page class's name inside this
        ' method.
        Dim Incident As Object = CreateObject("BizClass.NET")

        Dim objICDR As DataRow
        ' Contact logins see only their own ContactID. Every other login type gets the contacts
        ' matching the search criteria.
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            ' The filter here is built from LoginID alone, so a contact login's typed search
            ' fields have no effect on the list, even though they were stored in session above.
            ' Both calls pass the table, the column, the filter, 99999, the sort order and the
            ' caller's login type, login ID and session ID.
            objICDS = Incident.EAGet("Contact", "ContactID", "ContactID = '" & Replace(Session.Item("LoginID"), "'", "''") & "'", 99999, "ContactID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        Else
            objICDS = Incident.EAGet("Contact", "ContactID", SearchCriteriaString, 99999, "ContactID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        End If

        ' Only the first table of the returned DataSet is read. Rows with a null ContactID are
        ' skipped, so the leading blank stays the only empty entry.
        For Each objICDR In objICDS.Tables(0).Rows
            If Not IsDBNull(objICDR.Item("ContactID")) Then
                ContactID.Items.Add(New ListItem(objICDR.Item("ContactID").ToString))
            End If
        Next

        ' The DataSet is disposed and the late-bound object released once the list has been
        ' filled.
        objICDS.Dispose()
        Incident = Nothing
        ' Focus goes to the refreshed ContactID list when the page comes back.
        SetFocus(ContactID)
errorhandler:
    End Sub


    ''' <summary>
    ''' Writes the browser's time, not the server's, as a toLocaleString() value into the element
    ''' whose id is ctrl.ClientID. The control must therefore render as an element with a value
    ''' property, such as an input box.
    ''' </summary>
    Private Sub GetClientDateTime(ByVal ctrl As System.Web.UI.Control)
        Dim strdate As String
        'Assign asp date value to a string for client ease
        strdate = "<script language='javascript'>ClientDate = new Date();" & _
                    "document.getElementById('" & ctrl.ClientID & "').value = ClientDate.toLocaleString();</script>"
        ' Startup scripts are keyed by name, and a key that is already registered is ignored. So
        ' only the first call per request under "DateTimeScript" emits script, whichever control
        ' the later calls pass.
        Me.Page.RegisterStartupScript("DateTimeScript", strdate)
    End Sub

End Class
