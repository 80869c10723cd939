' Implements the site search page. The search click turns each filled form field into a SQL-style
' condition and joins them with " And " into one filter string. It stores that string in session
' under SiteSearchCriteria, clears the paging, highlight and lock keys, and calls BindData with
' grid type "Site" to refresh the results grid. The other handlers call SaveDirtyData (or
' ClearDirtyData on logout), sometimes set a session flag, and redirect, with the target often
' chosen by LoginType. Each handler turns on its silent error label only when Session("Tracing")
' equals "False"; otherwise run-time errors are left unhandled and surface.
Imports System
Imports Microsoft.VisualBasic
Imports System.Web


Partial Class Site
    Inherits System.Web.UI.Page

    Private Sub LinkButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton4.Click

        ' Only the exact string "False" switches on the silent error exit; any other Tracing value
        ' leaves errors unhandled so they are shown.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_GoBack_Click
        End If

        ' The redirect happens only if a previous page was stored; with no LastPage entry the
        ' click does nothing.
        If Not IsNothing(Session("LastPage")) Then
            Response.Redirect(Session("LastPage"))
        End If

        Exit Sub

Err_GoBack_Click:
        Exit Sub

    End Sub

    Private Sub SearchOffice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchOffice.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_SearchComplaint_Click
        End If

        ' An empty strSearchStr means no condition has been added yet, and each field checks it to
        ' decide whether strAnd must go in front.
        Dim strSearchStr As String = ""
        Dim strAnd As String = " And "

        ' Name is tested without Trim, unlike the other text boxes, so whitespace-only input still
        ' adds a clause whose trimmed prefix is empty, giving "SiteName Like '%'".
        If Name.Text <> "" Then
            ' Single quotes are doubled so input stays inside the literal, and the trailing %
            ' makes a prefix match; for example, "O'Brien " becomes SiteName Like 'O''Brien%'.
            strSearchStr = "SiteName Like '" & Replace$(Trim(Name.Text), "'", "''") & "%'"
        End If

        If Trim(Address.Text).Length <> 0 Then
            If strSearchStr = "" Then
                strSearchStr = "StreetAddress Like '" & Replace$(Trim(Address.Text), "'", "''") & "%'"
            Else
                ' For example, Name "Acme" and Address "12 Main" give "SiteName Like 'Acme%' And
                ' StreetAddress Like '12 Main%'".
                strSearchStr = strSearchStr & strAnd & "StreetAddress Like '" & Replace$(Trim(Address.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(City.Text).Length <> 0 Then
            If strSearchStr = "" Then
                strSearchStr = "City Like '" & Replace$(Trim(City.Text), "'", "''") & "%'"
            Else
                strSearchStr = strSearchStr & strAnd & "City Like '" & Replace$(Trim(City.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Country.Text).Length <> 0 Then
            If strSearchStr = "" Then
                strSearchStr = "Country Like '" & Replace$(Trim(Country.Text), "'", "''") & "%'"
            Else
                strSearchStr = strSearchStr & strAnd & "Country Like '" & Replace$(Trim(Country.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Zip.Text).Length <> 0 Then
            If strSearchStr = "" Then
                strSearchStr = "PCode Like '" & Replace$(Trim(Zip.Text), "'", "''") & "%'"
            Else
                strSearchStr = strSearchStr & strAnd & "PCode Like '" & Replace$(Trim(Zip.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Comment.Text).Length <> 0 Then
            If strSearchStr = "" Then
                strSearchStr = "Comments Like '" & Replace$(Trim(Comment.Text), "'", "''") & "%'"
            Else
                strSearchStr = strSearchStr & strAnd & "Comments Like '" & Replace$(Trim(Comment.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Phone.Text).Length <> 0 Then
            If strSearchStr = "" Then
                strSearchStr = "Phone Like '" & Replace$(Trim(Phone.Text), "'", "''") & "%'"
            Else
                strSearchStr = strSearchStr & strAnd & "Phone Like '" & Replace$(Trim(Phone.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(Fax.Text).Length <> 0 Then
            If strSearchStr = "" Then
                strSearchStr = "Fax Like '" & Replace$(Trim(Fax.Text), "'", "''") & "%'"
            Else
                strSearchStr = strSearchStr & strAnd & "Fax Like '" & Replace$(Trim(Fax.Text), "'", "''") & "%'"
            End If
        End If

        ' Drop-down filters read SelectedItem.Value, and an item whose value is blank adds no
        ' condition.
        If Trim(SLA.SelectedItem.Value).Length <> 0 Then
            If strSearchStr = "" Then
                strSearchStr = "SLAName Like '" & Replace$(Trim(SLA.SelectedItem.Value), "'", "''") & "%'"
            Else
                strSearchStr = strSearchStr & strAnd & "SLAName Like '" & Replace$(Trim(SLA.SelectedItem.Value), "'", "''") & "%'"
            End If
        End If

        ' State and Status use = instead of Like, so they need an exact match with no prefix
        ' wildcard.
        If Trim(State.SelectedItem.Value).Length <> 0 Then
            If strSearchStr = "" Then
                strSearchStr = "StateProv = '" & Replace$(Trim(State.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchStr = strSearchStr & strAnd & "StateProv = '" & Replace$(Trim(State.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Trim(Status.SelectedItem.Value).Length <> 0 Then
            If strSearchStr = "" Then
                strSearchStr = "Status = '" & Replace$(Trim(Status.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchStr = strSearchStr & strAnd & "Status = '" & Replace$(Trim(Status.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        ' The check is on the item's Text, but the condition uses its Value after it passes
        ' through IdFilterValue, so only a reprinted whole number reaches the filter.
        If Trim(CompanyDropDown.SelectedItem.Text).Length <> 0 Then
            If strSearchStr = "" Then
                strSearchStr = "CompanyID = " & IdFilterValue(CompanyDropDown.SelectedItem.Value)
            Else
                strSearchStr = strSearchStr & strAnd & "CompanyID = " & IdFilterValue(CompanyDropDown.SelectedItem.Value)
            End If
        End If

        If Trim(BusinessUnitDropDown.SelectedItem.Text).Length <> 0 Then
            If strSearchStr = "" Then
                strSearchStr = "BusinessUnitID = " & IdFilterValue(BusinessUnitDropDown.SelectedItem.Value)
            Else
                strSearchStr = strSearchStr & strAnd & "BusinessUnitID = " & IdFilterValue(BusinessUnitDropDown.SelectedItem.Value)
            End If
        End If

        'Start Date Filter
        If Len(Trim(StartDate.Text)) > 0 Then
            ' Text that IsDate rejects is skipped without a message. The date is rebuilt from
            ' Year, Month and Day with no zero padding and a fixed time of 12:00:00, so month 3
            ' day 7 gives "-3-7 12:00:00". The = test then matches only stored values at exactly
            ' that time.
            If IsDate(Trim(StartDate.Text)) Then
                If strSearchStr = "" Then
                    strSearchStr = "StartDate = '" & Year(Trim(StartDate.Text)) & "-" & Month(Trim(StartDate.Text)) & "-" & _
                        Day(Trim(StartDate.Text)) & " 12:00:00'"
                Else
                    strSearchStr = strSearchStr & strAnd & " StartDate = '" & Year(Trim(StartDate.Text)) & "-" & Month(Trim(StartDate.Text)) & "-" & _
                        Day(Trim(StartDate.Text)) & " 12:00:00'"
                End If
            End If
        End If

        ' End Date Filter
        If Len(Trim(EndDate.Text)) > 0 Then
            ' Builds the end date in the same way as the start date: unparseable text is ignored
            ' and the fixed noon time is used.
            If IsDate(Trim(EndDate.Text)) Then
                If strSearchStr = "" Then
                    strSearchStr = "EndDate = '" & Year(Trim(EndDate.Text)) & "-" & Month(Trim(EndDate.Text)) & "-" & _
                        Day(Trim(EndDate.Text)) & " 12:00:00'"
                Else
                    strSearchStr = strSearchStr & strAnd & " EndDate = '" & Year(Trim(EndDate.Text)) & "-" & Month(Trim(EndDate.Text)) & "-" & _
                        Day(Trim(EndDate.Text)) & " 12:00:00'"
                End If
            End If
        End If

        'Renewal  Date Filter
        If Len(Trim(RenewalDate.Text)) > 0 Then
            ' Builds the renewal date in the same way as the start date, including the
            ' exact-equality match at 12:00:00.
            If IsDate(Trim(RenewalDate.Text)) Then
                If strSearchStr = "" Then
                    strSearchStr = "RenewalDate = '" & Year(Trim(RenewalDate.Text)) & "-" & Month(Trim(RenewalDate.Text)) & "-" & _
                        Day(Trim(RenewalDate.Text)) & " 12:00:00'"
                Else
                    strSearchStr = strSearchStr & strAnd & " RenewalDate = '" & Year(Trim(RenewalDate.Text)) & "-" & Month(Trim(RenewalDate.Text)) & "-" & _
                        Day(Trim(RenewalDate.Text)) & " 12:00:00'"
                End If
            End If
        End If

        'Expiry Date Filter
        If Len(Trim(ExpiryDate.Text)) > 0 Then
            ' Builds the expiry date in the same way as the start date. Parsing uses the current
            ' culture, so the same text can give a different day and month on a server with
            ' another culture.
            If IsDate(Trim(ExpiryDate.Text)) Then
                If strSearchStr = "" Then
                    strSearchStr = "ExpiryDate = '" & Year(Trim(ExpiryDate.Text)) & "-" & Month(Trim(ExpiryDate.Text)) & "-" & _
                        Day(Trim(ExpiryDate.Text)) & " 12:00:00'"
                Else
                    strSearchStr = strSearchStr & strAnd & " ExpiryDate = '" & Year(Trim(ExpiryDate.Text)) & "-" & Month(Trim(ExpiryDate.Text)) & "-" & _
                        Day(Trim(ExpiryDate.Text)) & " 12:00:00'"
                End If
            End If
        End If

        ' With no field filled in, "1=1" is an always-true condition, so the grid lists every site
        ' instead of receiving an empty filter.
        If strSearchStr = "" Then
            strSearchStr = "1=1"
        End If

        'Destroy the present search and set the new search
        Session.Remove("SiteSearchCriteria")
        ' The old criteria are removed before the new string is added, so only the latest search
        ' stays in session.
        Session.Add("SiteSearchCriteria", strSearchStr)
        ' The page index, highlighted row and record lock are cleared so the new results open at
        ' the first page with nothing selected or locked.
        Session.Remove("SitePageIndex")
        Session.Remove("HighlightedSiteID")
        Session.Remove("RecordLockSiteID")

        Session.Remove("SiteDatagridType")
        ' The grid type is set to "Site" before BindData reads it back from session on the next
        ' line.
        Session.Add("SiteDatagridType", "Site")
        Session.Remove("HighlightedSiteDatagridID")
        Session.Remove("SitePageIndex")

        'Attach the new web form
        BindData(Session("SiteDatagridType"))

        Exit Sub

Err_SearchComplaint_Click:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Parses the value as a Long using invariant culture and reprints it. NumberStyles.Integer
    ''' allows surrounding spaces and a sign, so " 42 " gives "42" and "-7" gives "-7". Empty,
    ''' non-numeric or out-of-range text throws, and when Tracing is "False" the search handler then
    ''' exits without saving any criteria.
    ''' </summary>
    Private Function IdFilterValue(ByVal value As String) As String
        Return Long.Parse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Search_Click
        End If

        'Clear the incidnet page indicator and recordlock
        Session.Remove("OpenIncidentRedirect")
        ' The OpenIncidentRedirect flag is set to "True" in session before leaving, so the target
        ' search page can read it.
        Session.Add("OpenIncidentRedirect", "True")

        'Redirect to the search page
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

        Exit Sub

Err_Search_Click:
        Exit Sub

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_OpenNewIncident
        End If

        'Clear the incidnet page indicator and recordlock
        Session.Remove("StartNewIncident")
        ' The StartNewIncident flag is stored before the redirect, so the incident page it lands
        ' on can read it.
        Session.Add("StartNewIncident", "True")

        ' Contact logins open ServiceRequest.aspx, while all other logins open Incident.aspx.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If

        Exit Sub

Err_OpenNewIncident:
        Exit Sub

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_ChangeSettings_Click
        End If

        ' Pending edits are saved before the profile check, so they are kept even when the
        ' redirect is refused.
        Call SaveDirtyData()

        If Session("LoginType") = "Contact" Then
            ' Only LoginType "Contact" is blocked here, and LDAP-Contact goes on to
            ' ChangeProfile.aspx. The refusal is a client-side VBScript MsgBox written into the
            ' ErrorMessage label, with its text looked up in Application state under the Language
            ' value followed by the English phrase.
            ErrorMessage.Text = "<script language=" & """" & _
                  "vbscript" & """" & ">" & "MsgBox  " & """" & " " & _
                  Application(Session("Language") & "Only Agents can change their profile ") & _
                  " " & """" & ", vbInformation, " & """" & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        Else
            Response.Redirect("ChangeProfile.aspx")
            Exit Sub
        End If

Err_ChangeSettings_Click:

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_ChangePassword_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()

        ' Pending edits have already been saved by this point, so leaving for the password page
        ' does not lose them.
        Response.Redirect("ChangePassword.aspx")

        Exit Sub

Err_ChangePassword_Click:

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_MainConsole_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()
        ' The console address comes from session, so each user returns to whichever ConsolePage
        ' was stored for them.
        Response.Redirect(Session("ConsolePage"))
        Exit Sub

Err_MainConsole_Click:

    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Go_Back_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()

        ' Saves pending edits and then returns to Incident.aspx.
        Response.Redirect("Incident.aspx")

        Exit Sub

Err_Go_Back_Click:


    End Sub

    Private Sub GoBackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo Err_GoBackButton_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()

        ' Behaves the same as GoBack_Click: it saves pending edits, then goes to Incident.aspx.
        Response.Redirect("Incident.aspx")

        Exit Sub

Err_GoBackButton_Click:
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Priority1Search_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()

        'Remove and redo indicator
        Session.Remove("Priority1Redirect")
        ' The Priority1Redirect flag is removed and added again, so it reads "True" whatever value
        ' it held before.
        Session.Add("Priority1Redirect", "True")

        ' Uses the same login-type split as LinkButton2, sending contacts to ContactSearch.aspx
        ' and everyone else to Search.aspx.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

        Exit Sub

Err_Priority1Search_Click:
        Exit Sub

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Logout_Click
        End If

        'Clear all dirty data
        Call ClearDirtyData()

        'Logout User
        Session.Abandon()

        Response.Redirect("Login.aspx")

        Exit Sub

Err_Logout_Click:

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Search_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()

        ' Saves pending edits before leaving for the company search page.
        Response.Redirect("CompanySearch.aspx")

        Exit Sub

Err_Search_Click:

    End Sub

    Private Sub Sites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sites.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Site_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()

        ' Goes to Site.aspx after saving pending edits.
        Response.Redirect("Site.aspx")

        Exit Sub

Err_Site_Click:

    End Sub

    Private Sub Organization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Organization_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()

        ' Goes to Organization.aspx after saving pending edits.
        Response.Redirect("Organization.aspx")

        Exit Sub

Err_Organization_Click:

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Contacts_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()

        ' Button1 goes to Contact.aspx after saving pending edits.
        Response.Redirect("Contact.aspx")

        Exit Sub

Err_Contacts_Click:

    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Associations_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()

        ' Goes to CompanyAssociations.aspx after saving pending edits.
        Response.Redirect("CompanyAssociations.aspx")

        Exit Sub

Err_Associations_Click:

    End Sub

    Private Sub CompanyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyButton.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Company_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()

        ' Goes to Company.aspx after saving pending edits.
        Response.Redirect("Company.aspx")

        Exit Sub

Err_Company_Click:

    End Sub

    Private Sub BusinessUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_BusinessUnit_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()

        ' Goes to BusinessUnit.aspx after saving pending edits.
        Response.Redirect("BusinessUnit.aspx")

        Exit Sub

Err_BusinessUnit_Click:

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Department_Click
        End If

        'Save any dirty data
        Call SaveDirtyData()

        ' Button2 goes to Department.aspx after saving pending edits, using the same
        ' save-then-redirect order as the other navigation handlers.
        Response.Redirect("Department.aspx")

        Exit Sub

Err_Department_Click:
    End Sub

End Class
