' Turns the organization search form into one filter string, stores it in session state and calls
' BindData, and sends the user to other pages when navigation links are clicked. The search
' handler adds one clause for each filled field, joining them with " And ". Text fields use a
' prefix match of the form "Column Like 'text%'". The state, company, business unit and site lists
' use an equality test. When nothing is filled the filter is "1=1". Before calling BindData, the
' handler replaces the grid type and clears the stored highlight and page index. Several
' navigation handlers choose their target page from Session("LoginType") and set a session flag
' first. Most of the rest call SaveDirtyData just before Response.Redirect.
Partial Public Class f
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Clauses are appended in the order the fields appear below, and a field only counts when its
    ''' trimmed text is non-blank. Single quotes are doubled before quoting, so an input of O'Neil
    ''' becomes 'O''Neil%'. The trailing % makes each text criterion a "starts with" match rather
    ''' than an exact one.
    ''' </summary>
    Private Sub SearchOrganization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchOrganization.Click

        ' Only when Session("Tracing") is exactly "False" does a runtime error jump to PROC_ERR,
        ' which ends the sub quietly and skips every later step, including the session updates and
        ' BindData. Any other value lets errors propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If
        Dim strAnd As String
        strAnd = " And "
        Dim strFilter As String
        strFilter = ""
        ' Len returns an Integer, and any nonzero length converts to True here. For example, Name
        ' " Acme " trims to "Acme" and yields "OrganizationName Like 'Acme%'".
        If Len(Trim(Name.Text)) Then
            strFilter = "OrganizationName Like '" & Replace(Trim(Name.Text), "'", "''") & "%'"
        End If

        If Len(Trim(Address.Text)) Then
            ' An empty strFilter means no clause exists yet, so the clause is written without
            ' strAnd. Every later block repeats this test. With Name "Acme" and Address "Main",
            ' the result is "OrganizationName Like 'Acme%' And StreetAddress Like 'Main%'".
            If strFilter = "" Then
                strFilter = "StreetAddress Like '" & Replace(Trim(Address.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "StreetAddress Like '" & Replace(Trim(Address.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(City.Text)) Then
            If strFilter = "" Then
                strFilter = "City Like '" & Replace(Trim(City.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "City Like '" & Replace(Trim(City.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(Country.Text)) Then
            If strFilter = "" Then
                strFilter = "Country Like '" & Replace(Trim(Country.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "Country Like '" & Replace(Trim(Country.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(Zip.Text)) Then
            If strFilter = "" Then
                strFilter = "PCode Like '" & Replace(Trim(Zip.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "PCode Like '" & Replace(Trim(Zip.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(Comment.Text)) Then
            If strFilter = "" Then
                strFilter = "Comments Like '" & Replace(Trim(Comment.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "Comments Like '" & Replace(Trim(Comment.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(Phone.Text)) Then
            If strFilter = "" Then
                strFilter = "Phone Like '" & Replace(Trim(Phone.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "Phone Like '" & Replace(Trim(Phone.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(Fax.Text)) Then
            If strFilter = "" Then
                strFilter = "Fax Like '" & Replace(Trim(Fax.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "Fax Like '" & Replace(Trim(Fax.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(Website.Text)) Then
            If strFilter = "" Then
                strFilter = "WebSite Like '" & Replace(Trim(Website.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "WebSite Like '" & Replace(Trim(Website.Text), "'", "''") & "%'"
            End If
        End If

        If Len(Trim(Vendor.Text)) Then
            If strFilter = "" Then
                strFilter = "Vendor Like '" & Replace(Trim(Vendor.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "Vendor Like '" & Replace(Trim(Vendor.Text), "'", "''") & "%'"
            End If
        End If

        ' The drop-down blocks test and match on SelectedItem.Text, the visible text, so a list
        ' item with blank text adds no clause. These lines need the list to have a selected item,
        ' because reading SelectedItem.Text when it is Nothing raises an error.
        If Len(Trim(SLA.SelectedItem.Text)) Then
            If strFilter = "" Then
                strFilter = "SLAName Like '" & Replace(Trim(SLA.SelectedItem.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "SLAName Like '" & Replace(Trim(SLA.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If

        'Lookup Code 
        If Len(Trim(State.SelectedItem.Text)) Then
            ' Unlike the other lists, the state is matched exactly, and on the item's Value rather
            ' than its text. The Value is quoted with quotes doubled but is not trimmed.
            If strFilter = "" Then
                strFilter = "StateProv = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
            Else
                strFilter = strFilter & strAnd & "StateProv = '" & Replace(State.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        ' Status and Category use a prefix match on the visible item text, just like the text
        ' boxes above.
        If Len(Trim(Status.SelectedItem.Text)) Then
            If strFilter = "" Then
                strFilter = "Status Like '" & Replace(Trim(Status.SelectedItem.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "Status Like '" & Replace(Trim(Status.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If
        If Len(Trim(Category.SelectedItem.Text)) Then
            If strFilter = "" Then
                strFilter = "Category Like '" & Replace(Trim(Category.SelectedItem.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "Category Like '" & Replace(Trim(Category.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If

        ' Connectivity follows the same pattern, so a selected text of "Fibre" would also match
        ' any stored value that begins with "Fibre".
        If Len(Trim(Connectivity.SelectedItem.Text)) Then
            If strFilter = "" Then
                strFilter = "Connectivity Like '" & Replace(Trim(Connectivity.SelectedItem.Text), "'", "''") & "%'"
            Else
                strFilter = strFilter & strAnd & "Connectivity Like '" & Replace(Trim(Connectivity.SelectedItem.Text), "'", "''") & "%'"
            End If
        End If
        If Len(Trim(CompanyDropDown.SelectedItem.Text)) Then
            If strFilter = "" Then
                ' The ID is compared as a number and is not quoted. CLng converts the item Value,
                ' so a Value of "42" gives "CompanyID = 42". A non-numeric Value raises a
                ' conversion error, which with tracing "False" ends the handler at PROC_ERR before
                ' the session is updated.
                strFilter = "CompanyID = " & CLng(CompanyDropDown.SelectedItem.Value)
            Else
                strFilter = strFilter & strAnd & "CompanyID = " & CLng(CompanyDropDown.SelectedItem.Value)
            End If
        End If

        If Len(Trim(BusinessUnitDropDown.SelectedItem.Text)) Then
            If strFilter = "" Then
                ' Business unit and site work like company: a row is included only when the
                ' non-blank item text is shown, and its numeric Value is then compared for
                ' equality.
                strFilter = "BusinessUnitID = " & CLng(BusinessUnitDropDown.SelectedItem.Value)
            Else
                strFilter = strFilter & strAnd & "BusinessUnitID = " & CLng(BusinessUnitDropDown.SelectedItem.Value)
            End If
        End If

        If Len(Trim(SiteDropDown.SelectedItem.Text)) Then
            If strFilter = "" Then
                strFilter = "SiteID = " & CLng(SiteDropDown.SelectedItem.Value)
            Else
                strFilter = strFilter & strAnd & "SiteID = " & CLng(SiteDropDown.SelectedItem.Value)
            End If
        End If
        If Len(Trim(StartDate.Text)) > 0 Then
            ' A date is added only when IsDate accepts the trimmed text; other text is ignored
            ' without any message. CDate parses using the current culture. The parts are joined
            ' without zero padding, so month 3 and day 7 produce "-3-7". The time is fixed at
            ' 12:00:00 and compared with =, so only stored values at exactly that time match.
            If IsDate(Trim(StartDate.Text)) Then
                If strFilter = "" Then
                    strFilter = "StartDate = '" & Year(CDate(Trim(StartDate.Text))) & "-" & Month(CDate(Trim(StartDate.Text))) & "-" & Day(CDate(Trim(StartDate.Text))) & " 12:00:00'"
                Else
                    ' This branch adds an extra space after strAnd, giving " And  StartDate =
                    ' ..."; the doubled space does not change the condition.
                    strFilter = strFilter & strAnd & " StartDate = '" & Year(CDate(Trim(StartDate.Text))) & "-" & Month(CDate(Trim(StartDate.Text))) & "-" & Day(CDate(Trim(StartDate.Text))) & " 12:00:00'"
                End If
            End If
        End If
        If Len(Trim(EndDate.Text)) > 0 Then
            If IsDate(Trim(EndDate.Text)) Then
                If strFilter = "" Then
                    strFilter = "EndDate = '" & Year(CDate(Trim(EndDate.Text))) & "-" & Month(CDate(Trim(EndDate.Text))) & "-" & Day(CDate(Trim(EndDate.Text))) & " 12:00:00'"
                Else
                    strFilter = strFilter & strAnd & " EndDate = '" & Year(CDate(Trim(EndDate.Text))) & "-" & Month(CDate(Trim(EndDate.Text))) & "-" & Day(CDate(Trim(EndDate.Text))) & " 12:00:00'"
                End If
            End If
        End If
        ' Renewal and expiry dates follow the same rules as StartDate: the text must pass IsDate,
        ' the value is unpadded year-month-day at 12:00:00, and the comparison is an exact
        ' equality.
        If Len(Trim(RenewalDate.Text)) > 0 Then
            If IsDate(Trim(RenewalDate.Text)) Then
                If strFilter = "" Then
                    strFilter = "RenewalDate = '" & Year(CDate(Trim(RenewalDate.Text))) & "-" & Month(CDate(Trim(RenewalDate.Text))) & "-" & Day(CDate(Trim(RenewalDate.Text))) & " 12:00:00'"
                Else
                    strFilter = strFilter & strAnd & " RenewalDate = '" & Year(CDate(Trim(RenewalDate.Text))) & "-" & Month(CDate(Trim(RenewalDate.Text))) & "-" & Day(CDate(Trim(RenewalDate.Text))) & " 12:00:00'"
                End If
            End If
        End If
        If Len(Trim(ExpiryDate.Text)) > 0 Then
            If IsDate(Trim(ExpiryDate.Text)) Then
                If strFilter = "" Then
                    strFilter = "ExpiryDate = '" & Year(CDate(Trim(ExpiryDate.Text))) & "-" & Month(CDate(Trim(ExpiryDate.Text))) & "-" & Day(CDate(Trim(ExpiryDate.Text))) & " 12:00:00'"
                Else
                    strFilter = strFilter & strAnd & " ExpiryDate = '" & Year(CDate(Trim(ExpiryDate.Text))) & "-" & Month(CDate(Trim(ExpiryDate.Text))) & "-" & Day(CDate(Trim(ExpiryDate.Text))) & " 12:00:00'"
                End If
            End If
        End If
        ' "1=1" is an always-true condition, so the stored criteria string is never empty even
        ' when no field was filled.
        If strFilter = "" Then
            strFilter = "1=1"
        End If
        ' Each value is removed and then added again, which replaces any earlier value. The
        ' highlight and page index are cleared, so no selection or page number from a previous
        ' search is still in session when BindData runs.
        Session.Remove("OrganizationSearchCriteria")
        Session.Add("OrganizationSearchCriteria", strFilter)
        Session.Remove("OrganizationDatagridType")
        Session.Add("OrganizationDatagridType", "Organization")
        Session.Remove("HighlightedOrganizationDatagridID")
        Session.Remove("OrganizationPageIndex")
        ' BindData receives the grid type that was stored just above, "Organization".
        BindData(Session("OrganizationDatagridType"))
' Normal completion also reaches this label; there is nothing after it, so the label marks only
' the exit point.
PROC_ERR:
    End Sub

    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        ' The redirect happens only when LastPage has been set. Otherwise the click does nothing
        ' beyond the postback.
        If Not IsNothing(Session("LastPage")) Then
            Response.Redirect(Session("LastPage"))
        End If
    End Sub


    ''' <summary>
    ''' The OpenIncidentRedirect flag is set before leaving so the next page can read it. Logins of
    ''' type "Contact" or "LDAP-Contact" go to ContactSearch.aspx, and all other logins go to
    ''' Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

    End Sub


    ''' <summary>
    ''' Works the same way but sets StartNewIncident, sending contact logins to ServiceRequest.aspx
    ''' and all others to Incident.aspx.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        ' Only a LoginType of exactly "Contact" stays on the page. Instead of redirecting, a
        ' VBScript MsgBox block is written into the ErrorMessage label. Its text is looked up in
        ' Application under the session language followed by the message key, and its title comes
        ' from Session("MsgBoxTitle").
        If Session("LoginType") = "Contact" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " _
                & Application.Item(Session("Language") & " Only Agents can change their profile.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The target page is whatever Session("ConsolePage") holds.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' This handler and GoBackButton_Click both go to Incident.aspx.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub GoBackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBackButton.Click
        Response.Redirect("Incident.aspx")
    End Sub
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Sets the Priority1Redirect flag, then picks the search page by login type, the same way
        ' as LinkButton2_Click.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If
        ' Session.Abandon comes first so the session state is discarded before the user is sent
        ' back to Login.aspx.
        Session.Abandon()
        Response.Redirect("Login.aspx")
PROC_ERR:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' From here to the end, the handlers share one pattern: SaveDirtyData runs on this request
        ' first, and then Response.Redirect goes to a fixed page. The order matters because
        ' Response.Redirect ends the current response, so nothing placed after it would run.
        SaveDirtyData()
        Response.Redirect("CompanySearch.aspx")
    End Sub

    Private Sub BusinessUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.Click
        SaveDirtyData()
        Response.Redirect("BusinessUnit.aspx")
    End Sub

    Private Sub Sites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sites.Click
        SaveDirtyData()
        Response.Redirect("Site.aspx")
    End Sub

    Private Sub Organization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.Click
        ' Organization_Click redirects to Organizations.aspx, which is a different page from the
        ' one this search form posts back to.
        SaveDirtyData()
        Response.Redirect("Organizations.aspx")
    End Sub

    Private Sub Department_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Department.Click
        SaveDirtyData()
        Response.Redirect("Department.aspx")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        SaveDirtyData()
        Response.Redirect("Contact.aspx")
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("CompanyAssociations.aspx")
    End Sub

    Private Sub CompanyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyButton.Click
        ' The company link follows the same pattern, calling SaveDirtyData before going to
        ' Company.aspx.
        SaveDirtyData()
        Response.Redirect("Company.aspx")
    End Sub
End Class
