' Keeps a company form's unsaved field values in the session while the user leaves to look up a
' related site, organization, department or contact. Each lookup handler first calls SaveDirtyData
' to copy the text boxes and dropdown selections into Company-prefixed session keys. It then
' writes search criteria, record lock IDs and initial-load flags for the target page and
' redirects. RestoreDirtyData reads the same keys back into the controls, and ClearDirtyData
' removes them, so all three must keep the same key names. The contact handler also queries a
' late-bound business object, which returns an ADODB recordset, to find the contact's key, and
' picks an LDAP or non-LDAP contact page from a session setting. Runtime errors are swallowed at a
' NoTrace label only when the Tracing session value is "False".
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB
Imports System.Security.Cryptography
Imports System.Security
Imports System.Web.UI.WebControls.WebControl
Imports System.Security.Permissions
Imports System.Drawing.Color
Imports Microsoft.Win32
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared


Partial Class Company
    Inherits System.web.UI.Page

#Region "  Site Lookup Button Routines "   

    ''' <summary>
    ''' Saves the form, records which site to open, and redirects to Site.aspx. SiteInitialLoad is
    ''' set to False even when no site is chosen.
    ''' </summary>
    Private Sub SiteLookUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SiteLookUp.Click

        ' When Session("Tracing") is exactly "False", any runtime error jumps to NoTrace and the
        ' handler ends without redirecting. If the key is missing or holds any other value, errors
        ' propagate, because a late-bound comparison of Nothing with "False" is false.
        If Session("Tracing") = "False" Then On Error GoTo NoTrace

        '==============================================================================
        '  1)  Check SiteDropDown.SelectedItem.Text for leading space before checking 'Value'. 
        '       The reason for checking 'Text' is that the underlying table has an explicit 
        '       one space entry in the first record for empty foreign key values.   
        '       This leading space acts as the 'Value' field in the dropdown box.
        '
        '  2) Invoke routine to save dirty data
        '==============================================================================

        SaveDirtyData()

        ' The placeholder row's text is a single space, so choosing it skips the criteria and lock
        ' keys. Any values left in the session by an earlier lookup then stay in place.
        If SiteDropDown.SelectedItem.Text <> " " Then

            ' Value is a string implicitly converted to Long. A non-numeric value raises a
            ' conversion error, which with tracing off lands on NoTrace and skips the redirect.
            Dim Site_ID As Long = SiteDropDown.SelectedItem.Value

            Session.Remove("SiteSearchCriteria")
            ' Builds a criteria fragment from the numeric ID. For example, value "42" gives
            ' "SiteID = 42". Because the value passes through Long, only a number reaches the
            ' string.
            Session.Add("SiteSearchCriteria", "SiteID = " & Site_ID)

            Session.Remove("RecordLockSiteID")
            ' Stores the ID as a Long, not as the dropdown's string, under the record lock key.
            Session.Add("RecordLockSiteID", Site_ID)

        End If

        'Set the following session to false 
        Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", False)

        ' The redirect comes after SaveDirtyData, so the form values are already in the session
        ' when the next page loads.
        Response.Redirect("Site.aspx")

' Target of the On Error statement above. Reaching it just ends the routine.
NoTrace:

    End Sub

#End Region

#Region "  Organization Lookup Button Routines "   

    ''' <summary>
    ''' Follows the same pattern as the site lookup, using the organization dropdown,
    ''' Organization-prefixed session keys and Organization.aspx.
    ''' </summary>
    Private Sub OrganizationLookUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrganizationLookUp.Click

        If Session("Tracing") = "False" Then On Error GoTo NoTrace

        '=================================================================================
        '  1)  Check OrganizationDropDown.SelectedItem.Text for leading space before 
        '      checking 'Value'.  The reason for checking 'Text' is that the underlying 
        '      table has an explicit one space entry in the first record for 
        '       empty foreign key values.   
        '       This leading space acts as the 'Value' field in the dropdown box.
        '
        '  2)  Invoke routine to save dirty data
        '=================================================================================

        SaveDirtyData()

        If OrganizationDropDown.SelectedItem.Text <> " " Then

            ' As with the site ID, a non-numeric value fails here and, with tracing off, ends the
            ' handler before any session change or redirect.
            Dim Organization_ID As Long = OrganizationDropDown.SelectedItem.Value

            Session.Remove("OrganizationSearchCriteria")
            ' For example, value "7" gives "OrganizationID = 7".
            Session.Add("OrganizationSearchCriteria", "OrganizationID = " & Organization_ID)

            Session.Remove("RecordLockOrganizationID")
            Session.Add("RecordLockOrganizationID", Organization_ID)

        End If

        'Set the following session to false 
        Session.Remove("OrganizationInitialLoad")
        Session.Add("OrganizationInitialLoad", False)

        Response.Redirect("Organization.aspx")

NoTrace:

    End Sub

#End Region

#Region "  Department Lookup Button Routines "   

    ''' <summary>
    ''' Follows the same pattern as the site lookup, using the department dropdown,
    ''' Department-prefixed session keys and Department.aspx.
    ''' </summary>
    Private Sub DepartmentLookUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DepartmentLookUp.Click

        If Session("Tracing") = "False" Then On Error GoTo NoTrace

        '============================================================================
        '  1) Check DepartmentDropDown.SelectedItem.Text for leading space before 
        '     checking 'Value'.  The reason for checking 'Text' is that the underlying 
        '     table has an explicit one space entry in the first record for empty 
        '     foreign key values.  This space acts as the 'Value' field in the dropdown box.
        '
        '  2) Invoke routine to save dirty data
        '============================================================================

        SaveDirtyData()

        If DepartmentDropDown.SelectedItem.Text <> " " Then

            Dim Department_ID As Long = DepartmentDropDown.SelectedItem.Value

            Session.Remove("DepartmentSearchCriteria")
            ' For example, value "15" gives "DepartmentID = 15".
            Session.Add("DepartmentSearchCriteria", "DepartmentID = " & Department_ID)

            Session.Remove("RecordLockDepartmentID")
            Session.Add("RecordLockDepartmentID", Department_ID)

        End If

        ' This runs whether or not a department was selected, so the flag is False every time this
        ' button is used.
        Session.Remove("DepartmentInitialLoad")
        Session.Add("DepartmentInitialLoad", False)

        Response.Redirect("Department.aspx")

NoTrace:

    End Sub

#End Region

#Region "  Save Dirty Data Button Routines "   

    ''' <summary>
    ''' Copies each control into a Company-prefixed session key, text boxes by Text and dropdowns by
    ''' their selected item. Each guard skips a control whose Text or SelectedItem is Nothing, which
    ''' leaves the earlier session value in place. An empty string still passes the guard and is
    ''' stored.
    ''' </summary>
    Sub SaveDirtyData()

        ' Uses the same tracing rule as the handlers. An error part way through leaves the keys
        ' written so far in the session and skips the rest.
        If Session("Tracing") = "False" Then On Error GoTo NoTrace

        'Check for empty fields before saving value in the session object 

        If IsNothing(DBID.Text) = False Then
            Session.Remove("CompanyDBID")
            Session.Add("CompanyDBID", DBID.Text)
        End If

        If IsNothing(Name.Text) = False Then
            Session.Remove("CompanyName")
            Session.Add("CompanyName", Name.Text)
        End If

        ' Dropdowns linked to other records store both display text and value, under separate Name
        ' and ID keys, because RestoreDirtyData needs both to rebuild the selected item.
        If IsNothing(BusinessUnitDropdown.SelectedItem) = False Then
            Session.Remove("CompanyBusinessUnitDropDownName")
            Session.Add("CompanyBusinessUnitDropDownName", BusinessUnitDropdown.SelectedItem.Text)
        End If

        If IsNothing(BusinessUnitDropdown.SelectedItem) = False Then
            Session.Remove("CompanyBusinessUnitDropDownID")
            Session.Add("CompanyBusinessUnitDropDownID", BusinessUnitDropdown.SelectedItem.Value)
        End If

        If IsNothing(OrganizationDropDown.SelectedItem) = False Then
            Session.Remove("CompanyOrganizationsDropDownName")
            Session.Add("CompanyOrganizationsDropDownName", OrganizationDropDown.SelectedItem.Text)
        End If

        If IsNothing(OrganizationDropDown.SelectedItem) = False Then
            Session.Remove("CompanyOrganizationsDropDownID")
            Session.Add("CompanyOrganizationsDropDownID", OrganizationDropDown.SelectedItem.Value)
        End If

        If IsNothing(SiteDropDown.SelectedItem) = False Then
            Session.Remove("CompanySitesDropDownName")
            Session.Add("CompanySitesDropDownName", SiteDropDown.SelectedItem.Text)
        End If

        If IsNothing(SiteDropDown.SelectedItem) = False Then
            Session.Remove("CompanySitesDropDownID")
            Session.Add("CompanySitesDropDownID", SiteDropDown.SelectedItem.Value)
        End If

        If IsNothing(DepartmentDropDown.SelectedItem) = False Then
            Session.Remove("CompanyDepartmentDropDownName")
            Session.Add("CompanyDepartmentDropDownName", DepartmentDropDown.SelectedItem.Text)
        End If

        If IsNothing(DepartmentDropDown.SelectedItem) = False Then
            Session.Remove("CompanyDepartmentDropDownID")
            Session.Add("CompanyDepartmentDropDownID", DepartmentDropDown.SelectedItem.Value)
        End If

        If IsNothing(Address.Text) = False Then
            Session.Remove("CompanyAddress")
            Session.Add("CompanyAddress", Address.Text)
        End If

        If IsNothing(City.Text) = False Then
            Session.Remove("CompanyCity")
            Session.Add("CompanyCity", City.Text)
        End If

        ' For State, Status, Category, Connectivity and SLA only the display text is saved, so
        ' only the text of those selections can be restored.
        If IsNothing(State.SelectedItem) = False Then
            Session.Remove("CompanyState")
            Session.Add("CompanyState", State.SelectedItem.Text)
        End If

        If IsNothing(Country.Text) = False Then
            Session.Remove("CompanyCountry")
            Session.Add("CompanyCountry", Country.Text)
        End If

        If IsNothing(Zip.Text) = False Then
            Session.Remove("CompanyZip")
            Session.Add("CompanyZip", Zip.Text)
        End If

        If IsNothing(Phone.Text) = False Then
            Session.Remove("CompanyPhone")
            Session.Add("CompanyPhone", Phone.Text)
        End If

        If IsNothing(Fax.Text) = False Then
            Session.Remove("CompanyFax")
            Session.Add("CompanyFax", Fax.Text)
        End If

        If IsNothing(Website.Text) = False Then
            Session.Remove("CompanyWebsite")
            Session.Add("CompanyWebsite", Website.Text)
        End If

        If IsNothing(Vendor.Text) = False Then
            Session.Remove("CompanyVendor")
            Session.Add("CompanyVendor", Vendor.Text)
        End If

        If IsNothing(Status.SelectedItem) = False Then
            Session.Remove("CompanyStatus")
            Session.Add("CompanyStatus", Status.SelectedItem.Text)
        End If

        If IsNothing(Category.SelectedItem) = False Then
            Session.Remove("CompanyCategory")
            Session.Add("CompanyCategory", Category.SelectedItem.Text)
        End If

        If IsNothing(Connectivity.SelectedItem) = False Then
            Session.Remove("CompanyConnectivity")
            Session.Add("CompanyConnectivity", Connectivity.SelectedItem.Text)
        End If

        If IsNothing(SLA.SelectedItem) = False Then
            Session.Remove("CompanySLA")
            Session.Add("CompanySLA", SLA.SelectedItem.Text)
        End If

        If IsNothing(Comment.Text) = False Then
            Session.Remove("CompanyComment")
            Session.Add("CompanyComment", Comment.Text)
        End If

        ' Dates are kept as the raw text entered, with no parsing, so whatever the box holds comes
        ' back unchanged.
        If IsNothing(StartDate.Text) = False Then
            Session.Remove("CompanyStartDate")
            Session.Add("CompanyStartDate", StartDate.Text)
        End If

        If IsNothing(EndDate.Text) = False Then
            Session.Remove("CompanyEndDate")
            Session.Add("CompanyEndDate", EndDate.Text)
        End If

        If IsNothing(ExpiryDate.Text) = False Then
            Session.Remove("CompanyExpiryDate")
            Session.Add("CompanyExpiryDate", ExpiryDate.Text)
        End If

        If IsNothing(RenewalDate.Text) = False Then
            Session.Remove("CompanyRenewalDate")
            Session.Add("CompanyRenewalDate", RenewalDate.Text)
        End If

NoTrace:

    End Sub

#End Region

#Region "  Clear Dirty Data Button Routines "   

    ''' <summary>
    ''' Removes the session keys that hold saved form values, so a later RestoreDirtyData finds
    ''' nothing and leaves the controls as they were loaded.
    ''' </summary>
    Sub ClearDirtyData()

        'Clear dirty data from session variables 
        On Error Resume Next
        ' On Error Resume Next lets the removals continue past any failing call instead of
        ' stopping at the first one.
        Session.Remove("CompanyDBID")
        Session.Remove("CompanyName")
        Session.Remove("CompanyCompanyDropDownName")
        Session.Remove("CompanyCompanyDropDownID")
        Session.Remove("CompanyBusinessUnitDropDownName")
        Session.Remove("CompanyBusinessUnitDropDownID")
        Session.Remove("CompanyOrganizationsDropDownName")
        Session.Remove("CompanyOrganizationsDropDownID")
        Session.Remove("CompanySitesDropDownName")
        Session.Remove("CompanySitesDropDownID")
        Session.Remove("CompanyDepartmentDropDownName")
        Session.Remove("CompanyDepartmentDropDownID")
        Session.Remove("CompanyAddress")
        Session.Remove("CompanyCity")
        Session.Remove("CompanyState")
        Session.Remove("CompanyCountry")
        Session.Remove("CompanyZip")
        Session.Remove("CompanyPhone")
        Session.Remove("CompanyFax")
        Session.Remove("CompanyWebsite")
        Session.Remove("CompanyVendor")
        Session.Remove("CompanyStatus")
        Session.Remove("CompanyCategory")
        Session.Remove("CompanyConnectivity")
        Session.Remove("CompanySLA")
        Session.Remove("CompanyComment")
        Session.Remove("CompanyStartDate")
        Session.Remove("CompanyEndDate")
        Session.Remove("CompanyExpiryDate")
        Session.Remove("CompanyRenewalDate")
    End Sub

#End Region

#Region "  Restore Dirty Data Button Routines "   

    ''' <summary>
    ''' Writes saved session values back into the controls, skipping each key that is absent. Every
    ''' dropdown restored here needs at least one item. Otherwise SelectedItem is Nothing after
    ''' setting index 0, and the assignment fails, which with tracing off ends the routine at
    ''' NoTrace.
    ''' </summary>
    Sub RestoreDirtyData()

        ' Uses the same tracing rule as SaveDirtyData. An error leaves the controls filled so far
        ' and skips the rest.
        If Session("Tracing") = "False" Then On Error GoTo NoTrace

        'Load dirty data into field boxes `

        'Take the dirty data stored in the session object and reload it into the respective form fields
        If IsNothing(Session("CompanyDBID")) = False Then
            DBID.Text = CType(Session("CompanyDBID"), String)
        End If

        If IsNothing(Session("CompanyName")) = False Then
            Name.Text = CType(Session("CompanyName"), String)
        End If

        If IsNothing(Session("CompanyBusinessUnitDropDownID")) = False Then
            ' This does not search the list for the saved ID. It selects the first item and
            ' overwrites its text and value with the saved pair. For example, a saved name "North"
            ' with ID "12" turns item 0 into North/12 for this request.
            BusinessUnitDropdown.SelectedIndex = 0
            BusinessUnitDropdown.SelectedItem.Text = CType(Session("CompanyBusinessUnitDropDownName"), String)
            BusinessUnitDropdown.SelectedItem.Value = CType(Session("CompanyBusinessUnitDropDownID"), String)
        End If

        ' The ID key gates the block but the Name key is read as well. SaveDirtyData writes the
        ' two together, so they are normally both present.
        If IsNothing(Session("CompanySitesDropDownID")) = False Then
            SiteDropDown.SelectedIndex = 0
            SiteDropDown.SelectedItem.Text = CType(Session("CompanySitesDropDownName"), String)
            SiteDropDown.SelectedItem.Value = CType(Session("CompanySitesDropDownID"), String)
        End If

        If IsNothing(Session("CompanyOrganizationsDropDownID")) = False Then
            OrganizationDropDown.SelectedIndex = 0
            OrganizationDropDown.SelectedItem.Text = CType(Session("CompanyOrganizationsDropDownName"), String)
            OrganizationDropDown.SelectedItem.Value = CType(Session("CompanyOrganizationsDropDownID"), String)
        End If

        If IsNothing(Session("CompanyDepartmentDropDownID")) = False Then
            DepartmentDropDown.SelectedIndex = 0
            DepartmentDropDown.SelectedItem.Text = CType(Session("CompanyDepartmentDropDownName"), String)
            DepartmentDropDown.SelectedItem.Value = CType(Session("CompanyDepartmentDropDownID"), String)
        End If

        If IsNothing(Session("CompanyAddress")) = False Then
            Address.Text = CType(Session("CompanyAddress"), String)
        End If

        If IsNothing(Session("CompanyCity")) = False Then
            City.Text = CType(Session("CompanyCity"), String)
        End If

        If IsNothing(Session("CompanyState")) = False Then
            ' Only the text of item 0 changes here. Its value stays whatever the list held, since
            ' no value was saved for this field.
            State.SelectedIndex = 0
            State.SelectedItem.Text = CType(Session("CompanyState"), String)
        End If

        If IsNothing(Session("CompanyCountry")) = False Then
            Country.Text = CType(Session("CompanyCountry"), String)
        End If

        If IsNothing(Session("CompanyZip")) = False Then
            Zip.Text = CType(Session("CompanyZip"), String)
        End If

        If IsNothing(Session("CompanyPhone")) = False Then
            Phone.Text = CType(Session("CompanyPhone"), String)
        End If

        If IsNothing(Session("CompanyFax")) = False Then
            Fax.Text = CType(Session("CompanyFax"), String)
        End If

        If IsNothing(Session("CompanyWebsite")) = False Then
            Website.Text = CType(Session("CompanyWebsite"), String)
        End If

        If IsNothing(Session("CompanyVendor")) = False Then
            Vendor.Text = CType(Session("CompanyVendor"), String)
        End If

        If IsNothing(Session("CompanyStatus")) = False Then
            ' Follows the same text-only restore as State, and likewise for Category, Connectivity
            ' and SLA below.
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = CType(Session("CompanyStatus"), String)
        End If

        If IsNothing(Session("CompanyCategory")) = False Then
            Category.SelectedIndex = 0
            Category.SelectedItem.Text = CType(Session("CompanyCategory"), String)
        End If

        If IsNothing(Session("CompanyConnectivity")) = False Then
            Connectivity.SelectedIndex = 0
            Connectivity.SelectedItem.Text = CType(Session("CompanyConnectivity"), String)
        End If

        If IsNothing(Session("CompanySLA")) = False Then
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = CType(Session("CompanySLA"), String)
        End If

        If IsNothing(Session("CompanyComment")) = False Then
            Comment.Text = CType(Session("CompanyComment"), String)
        End If

        If IsNothing(Session("CompanyStartDate")) = False Then
            StartDate.Text = CType(Session("CompanyStartDate"), String)
        End If

        If IsNothing(Session("CompanyEndDate")) = False Then
            EndDate.Text = CType(Session("CompanyEndDate"), String)
        End If

        If IsNothing(Session("CompanyExpiryDate")) = False Then
            ExpiryDate.Text = CType(Session("CompanyExpiryDate"), String)
        End If

        If IsNothing(Session("CompanyRenewalDate")) = False Then
            RenewalDate.Text = CType(Session("CompanyRenewalDate"), String)
        End If

NoTrace:

    End Sub

#End Region

#Region " Contact Lookup Button routine "

    ''' <summary>
    ''' Saves the form, looks up the selected contact's key, sets contact grid keys, and redirects
    ''' to the LDAP or the standard contact page.
    ''' </summary>
    Private Sub ContactLookUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactLookUp.Click


        ' Uses the same tracing rule as the other handlers. A failing EAGet call with tracing off
        ' skips the redirect.
        If Session("Tracing") = "False" Then On Error GoTo NoTrace

        '====================================================
        '  1) Save dirty data held in form fields 
        '  2) Create Recordset Instance
        '  3) Retrieve recordset for the selected organization 
        '  4) Check if contact type is LDAP or BAS histtiorically based 
        '     and redirect to relevant web form 
        '====================================================

        'Save any dirty data.  If any unexpected changes have occurred that
        'have caused data in text fields to become dirty, then stored and restore this 
        'data between web form calls.
        Dim Biz As Object
        ' This New Recordset is replaced by the one EAGet returns and is only used inside the If
        ' below.
        Dim rs As New Recordset


        ' Runs before the selection check, so the form is saved even when no contact is chosen.
        SaveDirtyData()

        ' Needs a selected item whose value is not blank after trimming. The placeholder row fails
        ' this test, so no criteria or lock key is set, but the redirect below still runs.
        If IsNothing(ContactDropDown.SelectedItem) = False AndAlso Trim(ContactDropDown.SelectedItem.Value) <> "" Then

            'Reset Contact datagrid index session variables so that we always go to the first page when datagrid reloads
            Session.Remove("HighlightedContactDatagridID")
            ' Removing the highlight and page index makes the contact grid start on its first page
            ' when it reloads.
            Session.Remove("ContactPageIndex")

            'Set datagrid session variable so that we can show orgs for this contact
            Session.Remove("ContactDatagridType")
            ' The "Contact" grid type tells the contact page to show organizations for this
            ' contact, per the comment above.
            Session.Add("ContactDatagridType", "Contact")

            Session.Remove("ContactSearchCriteria")
            ' The contact ID is text, so it is quoted and each single quote is doubled. For
            ' example, value ab'c gives "ContactID = 'ab''c'".
            Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(ContactDropDown.SelectedItem.Value, "'", "''") & "'")

            Session.Remove("ContactRedirect")
            Session.Add("ContactRedirect", "True")

            ' Creates a late-bound COM object by ProgID. Its EAGet method returns the ADODB
            ' recordset used below.
            Biz = CreateObject("EasyAccess.biz")
            ' Requests the Contact_ID column of matching Contact rows, sorted ascending, and
            ' passes the session's login type, login ID and session ID along with the criteria.
            rs = Biz.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(ContactDropDown.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' With no match, the lock key keeps its earlier value. With several matches, the first
            ' by ascending Contact_ID is used.
            If rs.EOF = False Then
                rs.MoveFirst()
                Session.Remove("RecordLockContactID")
                Session.Add("RecordLockContactID", rs.Fields("Contact_ID").Value)
            End If

            ' The recordset is closed whether or not a row was found, and the business object
            ' reference is then dropped.
            rs.Close()

            Biz = Nothing

        End If

        'Determine whether the user should go to the LDAP or BAS based contact table 
        If Session("ContactViaLDAP") = "Enabled" Then

            ' Cleared first so an earlier filter does not survive when no contact item is
            ' selected.
            Session.Remove("LDAPContactSearchCriteria")

            If IsNothing(ContactDropDown.SelectedItem) = False Then
                ' Filters on the displayed Text, not the value, escaped and followed by a
                ' wildcard. For example, "abc" gives "(sAMAccountName=abc*) ", which matches
                ' account names starting with that text. The trailing space is part of the stored
                ' string.
                Session.Add("LDAPContactSearchCriteria", "(sAMAccountName=" & EscapeLdapFilterValue(ContactDropDown.SelectedItem.Text) & "*) ")
            End If

            ' This redirect runs whether or not the contact block above set any keys.
            Response.Redirect("LDAPContact.aspx")

        Else

            ' Taken for any ContactViaLDAP value other than "Enabled", including a missing key.
            Response.Redirect("Contact.aspx")

        End If

NoTrace:

    End Sub

    ''' <summary>
    ''' Replaces backslash, asterisk, both parentheses and the NUL character with a backslash and
    ''' two hex digits, so they are matched literally instead of read as filter syntax. All other
    ''' characters pass unchanged. Nothing comes back as Nothing, and an empty string as empty.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then Return value
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            Select Case c
                ' Backslash is escaped like the others, so a literal backslash in the input is not
                ' read as the start of an escape. For example, a*(b) becomes a\2a\28b\29.
                Case "\"c
                    sb.Append("\5c")
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                Case ChrW(0)
                    sb.Append("\00")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

#End Region

End Class
