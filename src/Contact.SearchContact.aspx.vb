' Handles the search form and navigation links of a contact page. The search handler turns each
' filled form field into a SQL-style condition, joins the conditions with And, stores the result
' in session under ContactSearchCriteria, and then calls BindData with the grid type Contact. Text
' fields match by prefix using Like with a trailing %, and the state is matched with =. Dropdown
' IDs are reparsed as whole numbers, and dates are matched at exactly noon. The other click
' handlers call SaveDirtyData and then redirect; some set session flags first, and the incident
' links pick their target from the LoginType session value.
Partial Public Class Contact
    Inherits System.Web.UI.Page

    Private Sub SearchContactButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SearchContactButton.Click
        ' Only when Tracing is the string False does a runtime error jump to ErrorHandler at the
        ' end, which leaves the method quietly; with any other value, errors surface to the
        ' caller.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' SearchString starts empty, and each block below checks it: the first condition is
        ' written bare and later ones are prefixed with Criteria. For example, first name Ann plus
        ' city Rome gives FirstName Like 'Ann%' And City Like 'Rome%'.
        Dim SearchString As String = ""
        Dim Criteria As String = " And "

        ' ContactID is tested without trimming, unlike the fields below, so input of only spaces
        ' still adds ContactID Like '%'.
        If ContactID.Text <> "" Then
            ' Each single quote in the input is doubled so it stays inside the quoted literal;
            ' O'Neil becomes O''Neil. The trailing % makes this a starts-with match.
            SearchString = "ContactID Like '" & Replace(Trim(ContactID.Text), "'", "''") & "%'"
        End If

        ' Length is an Integer used as a Boolean, so any nonzero length counts as filled and
        ' whitespace-only input adds nothing.
        If Trim(FirstName.Text).Length Then
            If SearchString = "" Then
                SearchString = "FirstName Like '" & Replace(Trim(FirstName.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "FirstName Like '" & Replace(Trim(FirstName.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(LastName.Text).Length Then
            If SearchString = "" Then
                SearchString = "LastName Like '" & Replace(Trim(LastName.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "LastName Like '" & Replace(Trim(LastName.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Email.Text).Length Then
            If SearchString = "" Then
                SearchString = "EMail Like '" & Replace(Trim(Email.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "EMail Like '" & Replace(Trim(Email.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Notes.Text).Length Then
            If SearchString = "" Then
                SearchString = "Comments Like '" & Replace(Trim(Notes.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "Comments Like '" & Replace(Trim(Notes.Text), "'", "''") & "%'"
            End If
        End If

        ' The state test reads the selected item's Value, not its Text, and uses = rather than
        ' Like, so only an exact code matches; an item with a blank Value adds no condition.
        If Trim(State.SelectedItem.Value).Length Then
            If SearchString = "" Then
                SearchString = "StateProv = '" & Replace(Trim(State.SelectedItem.Value), "'", "''") & "'"
            Else
                SearchString = SearchString & Criteria & "StateProv = '" & Replace(Trim(State.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Trim(Phone.Text).Length Then
            If SearchString = "" Then
                SearchString = "Phone Like '" & Replace(Trim(Phone.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "Phone Like '" & Replace(Trim(Phone.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Pager.Text).Length Then
            If SearchString = "" Then
                SearchString = "Pager Like '" & Replace(Trim(Pager.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "Pager Like '" & Replace(Trim(Pager.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Fax.Text).Length Then
            If SearchString = "" Then
                SearchString = "Fax Like '" & Replace(Trim(Fax.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "Fax Like '" & Replace(Trim(Fax.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Title.Text).Length Then
            If SearchString = "" Then
                SearchString = "Title Like '" & Replace(Trim(Title.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "Title Like '" & Replace(Trim(Title.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Role.Text).Length Then
            If SearchString = "" Then
                SearchString = "Role Like '" & Replace(Trim(Role.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "Role Like '" & Replace(Trim(Role.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Workstation.Text).Length Then
            If SearchString = "" Then
                SearchString = "Workstation Like '" & Replace(Trim(Workstation.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "Workstation Like '" & Replace(Trim(Workstation.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(City.Text).Length Then
            If SearchString = "" Then
                SearchString = "City Like '" & Replace(Trim(City.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "City Like '" & Replace(Trim(City.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Address.Text).Length Then
            If SearchString = "" Then
                SearchString = "StreetAddress Like '" & Replace(Trim(Address.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "StreetAddress Like '" & Replace(Trim(Address.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Country.Text).Length Then
            If SearchString = "" Then
                SearchString = "Country Like '" & Replace(Trim(Country.Text), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "Country Like '" & Replace(Trim(Country.Text), "'", "''") & "%'"
            End If
        End If


        ' The language filter also reads Value but, unlike the state, uses a prefix Like on the
        ' SLAName column.
        If Trim(DefaultLanguage.SelectedItem.Value).Length Then
            If SearchString = "" Then
                SearchString = "SLAName Like '" & Replace(Trim(DefaultLanguage.SelectedItem.Value), "'", "''") & "%'"
            Else
                SearchString = SearchString & Criteria & "SLAName Like '" & Replace(Trim(DefaultLanguage.SelectedItem.Value), "'", "''") & "%'"
            End If
        End If


        ' Dropdowns are tested on their displayed Text, while the clause uses their Value through
        ' IdValue. An item with nonblank Text and a blank or non-numeric Value makes the parse
        ' throw, which ends the handler before any session value is changed.
        If Trim(CompanyDropDown.SelectedItem.Text) <> "" Then
            If SearchString = "" Then
                SearchString = "CompanyID = " & IdValue(CompanyDropDown.SelectedItem)
            Else
                SearchString = SearchString & Criteria & "CompanyID = " & IdValue(CompanyDropDown.SelectedItem)
            End If
        End If

        If Trim(BusinessUnitDropdown.SelectedItem.Text) <> "" Then
            If SearchString = "" Then
                SearchString = "BusinessUnitID = " & IdValue(BusinessUnitDropdown.SelectedItem)
            Else
                SearchString = SearchString & Criteria & "BusinessUnitID = " & IdValue(BusinessUnitDropdown.SelectedItem)
            End If
        End If


        If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
            If SearchString = "" Then
                SearchString = "SiteID = " & IdValue(SiteDropDown.SelectedItem)
            Else
                SearchString = SearchString & Criteria & "SiteID = " & IdValue(SiteDropDown.SelectedItem)
            End If
        End If

        If Trim(OrganizationDropDown.SelectedItem.Text) <> "" Then
            If SearchString = "" Then
                SearchString = "OrganizationID = " & IdValue(OrganizationDropDown.SelectedItem)
            Else
                SearchString = SearchString & Criteria & "OrganizationID = " & IdValue(OrganizationDropDown.SelectedItem)
            End If
        End If

        If Trim(DepartmentDropDown.SelectedItem.Text) <> "" Then
            If SearchString = "" Then
                SearchString = "DepartmentID = " & IdValue(DepartmentDropDown.SelectedItem)
            Else
                SearchString = SearchString & Criteria & "DepartmentID = " & IdValue(DepartmentDropDown.SelectedItem)
            End If
        End If

        ' Dates that IsDate rejects are skipped without notice. Accepted ones are parsed by CDate
        ' under the current culture and written as year-month-day without zero padding plus a
        ' fixed 12:00:00 time, so March 5 becomes ...-3-5 12:00:00. The equality therefore matches
        ' only stored values at exactly noon.
        If Len(Trim(StartDate.Text)) > 0 Then
            If IsDate((Trim(StartDate.Text))) Then
                If SearchString = "" Then
                    SearchString = "StartDate = '" & Year(CDate(Trim(StartDate.Text))) & "-" & Month(CDate(Trim(StartDate.Text))) & "-" & Day(CDate(Trim(StartDate.Text))) & " 12:00:00" & "'"
                Else
                    ' The text after Criteria carries an extra leading space, giving And
                    ' StartDate; the doubled space does not change the condition.
                    SearchString = SearchString & Criteria & " StartDate = '" & Year(CDate(Trim(StartDate.Text))) & "-" & Month(CDate(Trim(StartDate.Text))) & "-" & Day(CDate(Trim(StartDate.Text))) & " 12:00:00" & "'"
                End If
            End If
        End If

        If Len(Trim(EndDate.Text)) > 0 Then
            If IsDate((Trim(EndDate.Text))) Then
                If SearchString = "" Then
                    SearchString = "EndDate = '" & Year(CDate(Trim(EndDate.Text))) & "-" & Month(CDate(Trim(EndDate.Text))) & "-" & Day(CDate(Trim(EndDate.Text))) & " 12:00:00" & "'"
                Else
                    SearchString = SearchString & Criteria & " EndDate = '" & Year(CDate(Trim(EndDate.Text))) & "-" & Month(CDate(Trim(EndDate.Text))) & "-" & Day(CDate(Trim(EndDate.Text))) & " 12:00:00" & "'"
                End If
            End If
        End If

        If Len(Trim(RenewalDate.Text)) > 0 Then
            If IsDate((Trim(RenewalDate.Text))) Then
                If SearchString = "" Then
                    SearchString = "RenewalDate = '" & Year(CDate(Trim(RenewalDate.Text))) & "-" & Month(CDate(Trim(RenewalDate.Text))) & "-" & Day(CDate(Trim(RenewalDate.Text))) & " 12:00:00" & "'"
                Else
                    SearchString = SearchString & Criteria & " RenewalDate = '" & Year(CDate(Trim(RenewalDate.Text))) & "-" & Month(CDate(Trim(RenewalDate.Text))) & "-" & Day(CDate(Trim(RenewalDate.Text))) & " 12:00:00" & "'"
                End If
            End If
        End If

        If Len(Trim(ExpiryDate.Text)) > 0 Then
            If IsDate((Trim(ExpiryDate.Text))) Then
                If SearchString = "" Then
                    SearchString = "ExpiryDate = '" & Year(CDate(Trim(ExpiryDate.Text))) & "-" & Month(CDate(Trim(ExpiryDate.Text))) & "-" & Day(CDate(Trim(ExpiryDate.Text))) & " 12:00:00" & "'"
                Else
                    SearchString = SearchString & Criteria & " ExpiryDate = '" & Year(CDate(Trim(ExpiryDate.Text))) & "-" & Month(CDate(Trim(ExpiryDate.Text))) & "-" & Day(CDate(Trim(ExpiryDate.Text))) & " 12:00:00" & "'"
                End If
            End If
        End If

        ' With no field filled, 1=1 is stored so the criteria string is never empty and selects
        ' every row.
        If SearchString = "" Then
            SearchString = "1=1"
        End If
        ' Removing before adding leaves a single ContactSearchCriteria entry that holds only this
        ' search.
        Session.Remove("ContactSearchCriteria")
        Session.Add("ContactSearchCriteria", SearchString)

        ' Clearing the highlighted row and the page index lets the new result start without the
        ' previous grid's selection or paging.
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")

        ' BindData receives the grid type that was just stored, which is Contact.
        BindData(Session("ContactDatagridType"))

' Normal flow also falls through this label; it only marks where a trapped error resumes, skipping
' whatever steps had not yet run.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Parses the value as a 64-bit integer under invariant culture and prints it back, so the
    ''' clause carries only digits with an optional leading minus sign; ' 0042 ' becomes 42. Text
    ''' that is not an integer or lies outside the Long range throws.
    ''' </summary>
    Private Shared Function IdValue(ByVal item As System.Web.UI.WebControls.ListItem) As String
        Return Long.Parse(Trim(item.Value), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function


    Private Sub FrequentlyAsked_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FrequentlyAsked.Click
        ' Pending edits are saved first because the redirect ends processing of this request.
        SaveDirtyData()
        Response.Redirect("Company.aspx")
    End Sub


    Private Sub LinkButton4_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveDirtyData()
        ' With no LastPage in session the user stays on this page, although the edits have already
        ' been saved.
        If Not IsNothing(Session("LastPage")) Then
            Response.Redirect(Session("LastPage"))
        End If
    End Sub

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Abandon discards every session value, including the search criteria and flags set
        ' elsewhere in this class, before the login page is shown.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton2.Click
        SaveDirtyData()
        ' Remove then Add leaves OpenIncidentRedirect holding the string True, not a Boolean.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        ' Contact and LDAP-Contact logins go to ContactSearch.aspx; any other LoginType value goes
        ' to Search.aspx. Both comparisons are evaluated because Or does not short-circuit.
        If (Session("LoginType") = "Contact") Or (Session("LoginType") = "LDAP-Contact") Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton3.Click
        SaveDirtyData()
        ' StartNewIncident is stored as the string True in the same remove-then-add pattern before
        ' leaving.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        ' Users who logged in as Contact or LDAP-Contact get ServiceRequest.aspx, and every other
        ' login type gets Incident.aspx.
        If (Session("LoginType") = "Contact") Or (Session("LoginType") = "LDAP-Contact") Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeSettings.Click
        ' As with the other links, SaveDirtyData runs before Redirect, since nothing after the
        ' redirect in this request is reached.
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangePassword.Click
        ' Saves pending edits the same way before moving to the password page.
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
    End Sub

End Class
