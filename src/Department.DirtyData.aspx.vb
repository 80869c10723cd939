' Copies the Department form's current values into Session before each navigation button sends the
' user to another page, so the form can be rebuilt when the user returns. Every handler calls
' SaveDirtyData first and Response.Redirect last; the Session keys written in between are flags
' and search criteria for the target page to read. The lookup handlers take the selected dropdown
' item and store a search filter and a record-lock ID for the related record. ContactLookUp also
' fetches the contact's database ID through a COM business object. When LDAP contacts are enabled,
' it builds an LDAP filter instead. ClearDirtyData removes the saved form keys.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB

Partial Public Class Department
    Inherits System.Web.UI.Page
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Only when Session "Tracing" holds "False" is the handler installed. A runtime error then
        ' jumps to Err_Handler, which is the end of the sub, so the handler quits without
        ' redirecting. For any other value, including a missing key, errors propagate.
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler
        SaveDirtyData()
        '... redirect to search and open the incident
        Session.Remove("Priority1Redirect")
        ' The Remove-then-Add pattern used throughout this page clears any earlier value before
        ' the new one is stored.
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect") 'a priority 1 incident's address has priority
        '... remove "search datagrid page" variable because we want it to be recomputed since we could be coming from a different datagrid
        Session.Remove("SearchDatagridPage")
        ' The redirect comes after all Session writes, so the target page sees the flags already
        ' set.
        Response.Redirect("Search.aspx")
Err_Handler:
    End Sub
    ''' <summary>
    ''' This handler has no error trap of its own; SaveDirtyData still has its own.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        SaveDirtyData()
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        SaveDirtyData()
        ' The destination URL comes from Session, so it depends on whatever page stored
        ' "ConsolePage" earlier in the session.
        Response.Redirect(Session.Item("ConsolePage"))
    End Sub
    ''' <summary>
    ''' Like Button1_Click, this only saves and redirects. It sets none of the Contact search keys
    ''' that ContactLookUp_Click writes.
    ''' </summary>
    Private Sub ContactButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("Contact.aspx")
    End Sub
    Private Sub CompanyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyButton.Click
        SaveDirtyData()
        Response.Redirect("Company.aspx")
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
        SaveDirtyData()
        Response.Redirect("Organization.aspx")
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        SaveDirtyData()
        Response.Redirect("Contact.aspx")
    End Sub
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("CompanyAssociations.aspx")
    End Sub
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("CompanySearch.aspx")
    End Sub
    ''' <summary>
    ''' Sends the user to the Company page. If a real company is selected, the page first gets a
    ''' filter on its ID, a record-lock ID and a redirect flag.
    ''' </summary>
    Private Sub CompanyLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyLookUp.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler
        SaveDirtyData()
        Dim lngCompanyID As Long
        ' A single-space text marks the empty choice. Jumping past the criteria leaves any earlier
        ' criteria and lock keys as they were, but still clears the initial-load flag and
        ' redirects.
        If Me.CompanyDropDown.SelectedItem.Text = " " Then GoTo SkipCompanySearchCriteria
        'SEARCH CRITERIA
        lngCompanyID = Me.CompanyDropDown.SelectedItem.Value
        Session.Remove("DepartmentSearchCriteria")
        ' The value is converted to Long before it is formatted. A selected value of "42" gives
        ' "CompanyID = 42". A non-numeric value raises an error instead, which ends the handler
        ' when tracing is "False".
        Session.Add("DepartmentSearchCriteria", "CompanyID = " & CStr(lngCompanyID))
        Session.Remove("RecordLockCompanyID")
        ' The lock ID is stored as a Long, not as the string used in the criteria.
        Session.Add("RecordLockCompanyID", lngCompanyID)
        Session.Remove("CompanyRedirect")
        Session.Add("CompanyRedirect", "True")
SkipCompanySearchCriteria:
        Session.Remove("CompanyInitialLoad")
        ' This runs on both paths and stores a Boolean False rather than the string "False" used
        ' by the redirect flags.
        Session.Add("CompanyInitialLoad", False)
        Response.Redirect("Company.aspx")
Err_Handler:
    End Sub
    ''' <summary>
    ''' Follows the same pattern as CompanyLookUp_Click, but sets no redirect flag before going to
    ''' the BusinessUnit page.
    ''' </summary>
    Private Sub BusinessUnitLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnitLookUp.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler
        SaveDirtyData()
        Dim lngBusinessUnitID As Long
        If Me.BusinessUnitDropDown.SelectedItem.Text = " " Then GoTo SkipBusinessUnitSearchCriteria
        'SEARCH CRITERIA
        lngBusinessUnitID = Me.BusinessUnitDropDown.SelectedItem.Value
        Session.Remove("BusinessUnitSearchCriteria")
        ' A selected value of 7 becomes the filter "BusinessUnitID = 7".
        Session.Add("BusinessUnitSearchCriteria", "BusinessUnitID = " & CStr(lngBusinessUnitID))
        Session.Remove("RecordLockBusinessUnitID")
        Session.Add("RecordLockBusinessUnitID", lngBusinessUnitID)
SkipBusinessUnitSearchCriteria:
        Session.Remove("BusinessUnitInitialLoad")
        Session.Add("BusinessUnitInitialLoad", False)
        Response.Redirect("BusinessUnit.aspx")
Err_Handler:
    End Sub
    ''' <summary>
    ''' Follows the same pattern for sites: SiteID filter, lock ID, SiteInitialLoad set to False,
    ''' then redirect.
    ''' </summary>
    Private Sub SiteLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteLookUp.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler
        SaveDirtyData()
        Dim lngSiteID As Long
        If Me.SiteDropDown.SelectedItem.Text = " " Then GoTo SkipSiteSearchCriteria
        'SEARCH CRITERIA
        lngSiteID = Me.SiteDropDown.SelectedItem.Value
        Session.Remove("SiteSearchCriteria")
        ' The Long conversion above means only a numeric dropdown value reaches this string.
        Session.Add("SiteSearchCriteria", "SiteID = " & CStr(lngSiteID))
        Session.Remove("RecordLockSiteID")
        Session.Add("RecordLockSiteID", lngSiteID)
SkipSiteSearchCriteria:
        Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", False)
        Response.Redirect("Site.aspx")
Err_Handler:
    End Sub
    ''' <summary>
    ''' Follows the same pattern for organizations, writing "OrganizationSearchCriteria" and
    ''' "RecordLockOrganizationID".
    ''' </summary>
    Private Sub OrganizationLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrganizationLookUp.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler
        SaveDirtyData()
        Dim lngOrganizationID As Long
        If Me.OrganizationDropDown.SelectedItem.Text = " " Then GoTo SkipOrganizationSearchCriteria
        'SEARCH CRITERIA
        lngOrganizationID = Me.OrganizationDropDown.SelectedItem.Value
        Session.Remove("DOrganizationSearchCriteria")
        Session.Add("OrganizationSearchCriteria", "OrganizationID = " & CStr(lngOrganizationID))
        Session.Remove("RecordLockOrganizationID")
        Session.Add("RecordLockOrganizationID", lngOrganizationID)
SkipOrganizationSearchCriteria:
        Session.Remove("OrganizationInitialLoad")
        Session.Add("OrganizationInitialLoad", False)
        Response.Redirect("Organization.aspx")
Err_Handler:
    End Sub
    ''' <summary>
    ''' Prepares the Contact page for the selected contact, or the LDAP contact page when Session
    ''' "ContactViaLDAP" is "Enabled". With no selection or a blank value, only the redirect
    ''' happens.
    ''' </summary>
    Private Sub ContactLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactLookUp.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler
        SaveDirtyData()
        '...need to delete these variables
        If Not IsNothing(Me.ContactDropDown.SelectedItem) Then
            ' An empty or space-only value skips the database search and lookup, but the LDAP
            ' branch below still runs.
            If Trim$(Me.ContactDropDown.SelectedItem.Value) <> "" Then
                ' Removing the highlighted row and page index makes the contact datagrid start
                ' fresh for the new criteria.
                Session.Remove("HighlightedContactDatagridID")
                Session.Remove("ContactPageIndex")
                Session.Remove("ContactDatagridType") 'in the drop down, the datagrid shows contacts of unsorted type
                Session.Add("ContactDatagridType", "Contact")

                Session.Remove("ContactSearchCriteria")
                ' The contact value is quoted as a SQL string literal, and embedded single quotes
                ' are doubled. A value of O'Neil gives "ContactID = 'O''Neil'".
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(CType(Me.ContactDropDown.SelectedItem.Value, String), "'", "''") & "'")
                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")
                'Get Contact ID
                Dim biz As Object
                ' The new Recordset is replaced by the one EAGet returns; it only gives rs its
                ' declared type.
                Dim rs As New ADODB.Recordset 'RS= Recordset description
                ' The business object is late-bound through COM by its ProgID, so its methods are
                ' resolved at run time.
                biz = CreateObject("EasyAccess.biz")
                ' The arguments are passed as given: table "Contact", column "Contact_ID", the
                ' same quoted filter as the criteria above, 9999, ascending order by Contact_ID,
                ' and the login type, login ID and session ID from Session.
                rs = biz.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(CType(Me.ContactDropDown.SelectedItem.Value, String), "'", "''") & "'", 9999, "Contact_ID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                ' Only the first matching row is read. If no row matches, RecordLockContactID
                ' keeps whatever earlier value it had.
                If Not rs.EOF Then
                    rs.MoveFirst()
                    Session.Remove("RecordLockContactID")
                    Session.Add("RecordLockContactID", rs.Fields("Contact_ID").Value)
                End If
                ' The recordset is closed on both the match and no-match paths before the object
                ' reference is dropped.
                rs.Close()
                biz = Nothing
            End If
        End If
        '... load LDAP contact based on web.config setting
        If Session.Item("ContactViaLDAP") = "Enabled" Then
            ' The old filter is removed before the conditional Add, so a stale filter does not
            ' survive when nothing is selected.
            Session.Remove("LDAPContactSearchCriteria")
            If Not IsNothing(Me.ContactDropDown.SelectedItem) Then
                ' The filter uses the item's display Text, escaped, plus a trailing wildcard for a
                ' prefix match. Text "smith" gives "(sAMAccountName=smith*) ", and "a*b" gives
                ' "(sAMAccountName=a\2ab*) ".
                Session.Add("LDAPContactSearchCriteria", "(sAMAccountName=" & EscapeLDAPFilterValue(Me.ContactDropDown.SelectedItem.Text) & "*) ") 'get the selected person
            End If
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If
Err_Handler:
    End Sub
    ''' <summary>
    ''' Escapes the characters that have special meaning in an LDAP search filter, writing each one
    ''' as a backslash and two hex digits. A Nothing input is returned unchanged.
    ''' </summary>
    Private Function EscapeLDAPFilterValue(ByVal value As String) As String
        If value Is Nothing Then Return value
        ' The backslash must be replaced first. Otherwise the backslashes added by the later
        ' replacements would be escaped again, and "(" would end up as "\5c28" instead of "\28".
        value = Replace(value, "\", "\5c")
        value = Replace(value, "*", "\2a")
        value = Replace(value, "(", "\28")
        value = Replace(value, ")", "\29")
        ' Chr(0) is the NUL character, escaped as "\00".
        value = Replace(value, Chr(0), "\00")
        Return value
    End Function
    ''' <summary>
    ''' Writes every form control into a Session key prefixed "Department". Text boxes store their
    ''' Text. List controls store their selected item's Text, and the five entity dropdowns also
    ''' store its Value, so both label and ID can be restored. A list with no selection leaves its
    ''' key as it was.
    ''' </summary>
    Sub SaveDirtyData()
        ' With the trap installed, an error on any field stops the remaining fields from being
        ' saved. The calling handler still continues, because this sub returns normally from
        ' Err_Handler.
        If Session.Item("Tracing") = "False" Then On Error GoTo Err_Handler

        If Not IsNothing(Me.DBID.Text) Then
            Session.Remove("DepartmentDBID")
            Session.Add("DepartmentDBID", Me.DBID.Text)
        End If

        If Not IsNothing(Me.Name.Text) Then
            Session.Remove("DepartmentName")
            Session.Add("DepartmentName", Me.Name.Text)
        End If
        ' The Name and ID of each dropdown are saved in separate blocks. Both rely on the same
        ' SelectedItem check, so they are written together or not at all.
        If Not IsNothing(Me.CompanyDropDown.SelectedItem) Then
            Session.Remove("DepartmentCompanyDropDownName")
            Session.Add("DepartmentCompanyDropDownName", Me.CompanyDropDown.SelectedItem.Text)
        End If
        If Not IsNothing(Me.CompanyDropDown.SelectedItem) Then
            Session.Remove("DepartmentCompanyDropDownID")
            Session.Add("DepartmentCompanyDropDownID", Me.CompanyDropDown.SelectedItem.Value)
        End If
        If Not IsNothing(Me.SiteDropDown.SelectedItem) Then
            Session.Remove("DepartmentSiteDropDownName")
            Session.Add("DepartmentSiteDropDownName", Me.SiteDropDown.SelectedItem.Text)
        End If
        If Not IsNothing(Me.SiteDropDown.SelectedItem) Then
            Session.Remove("DepartmentSiteDropDownID")
            Session.Add("DepartmentSiteDropDownID", Me.SiteDropDown.SelectedItem.Value)
        End If
        If Not IsNothing(Me.BusinessUnitDropDown.SelectedItem) Then
            Session.Remove("DepartmentBusinessUnitDropDownName")
            Session.Add("DepartmentBusinessUnitDropDownName", Me.BusinessUnitDropDown.SelectedItem.Text)
        End If
        If Not IsNothing(Me.BusinessUnitDropDown.SelectedItem) Then
            Session.Remove("DepartmentBusinessUnitDropDownID")
            Session.Add("DepartmentBusinessUnitDropDownID", Me.BusinessUnitDropDown.SelectedItem.Value)
        End If
        If Not IsNothing(Me.OrganizationDropDown.SelectedItem) Then
            Session.Remove("DepartmentOrganizationDropDownName")
            Session.Add("DepartmentOrganizationDropDownName", Me.OrganizationDropDown.SelectedItem.Text)
        End If
        If Not IsNothing(Me.OrganizationDropDown.SelectedItem) Then
            Session.Remove("DepartmentOrganizationDropDownID")
            Session.Add("DepartmentOrganizationDropDownID", Me.OrganizationDropDown.SelectedItem.Value)
        End If

        If Not IsNothing(Me.ContactDropDown.SelectedItem) Then
            Session.Remove("DepartmentContactDropDownName")
            Session.Add("DepartmentContactDropDownName", Me.ContactDropDown.SelectedItem.Text)
        End If
        If Not IsNothing(Me.ContactDropDown.SelectedItem) Then
            Session.Remove("DepartmentContactDropDownID")
            Session.Add("DepartmentContactDropDownID", Me.ContactDropDown.SelectedItem.Value)
        End If
        If Not IsNothing(Me.Address.Text) Then
            Session.Remove("DepartmentAddress")
            Session.Add("DepartmentAddress", Me.Address.Text)
        End If
        If Not IsNothing(Me.City.Text) Then
            Session.Remove("DepartmentCity")
            Session.Add("DepartmentCity", Me.City.Text)
        End If
        ' Only the display Text is kept for State, Status, Category, Connectivity and SLA, not
        ' their item Values.
        If Not IsNothing(Me.State.SelectedItem) Then
            Session.Remove("DepartmentState")
            Session.Add("DepartmentState", Me.State.SelectedItem.Text)
        End If
        If Not IsNothing(Me.Country.Text) Then
            Session.Remove("DepartmentCountry")
            Session.Add("DepartmentCountry", Me.Country.Text)
        End If
        If Not IsNothing(Me.Zip.Text) Then
            Session.Remove("DepartmentZip")
            Session.Add("DepartmentZip", Me.Zip.Text)
        End If
        If Not IsNothing(Me.Phone.Text) Then
            Session.Remove("DepartmentPhone")
            Session.Add("DepartmentPhone", Me.Phone.Text)
        End If
        If Not IsNothing(Me.Fax.Text) Then
            Session.Remove("DepartmentFax")
            Session.Add("DepartmentFax", Me.Fax.Text)
        End If
        If Not IsNothing(Me.Website.Text) Then
            Session.Remove("DepartmentWebsite")
            Session.Add("DepartmentWebsite", Me.Website.Text)
        End If
        If Not IsNothing(Me.Vendor.Text) Then
            Session.Remove("DepartmentVendor")
            Session.Add("DepartmentVendor", Me.Vendor.Text)
        End If
        If Not IsNothing(Me.Status.SelectedItem) Then
            Session.Remove("DepartmentStatus")
            Session.Add("DepartmentStatus", Me.Status.SelectedItem.Text)
        End If
        If Not IsNothing(Me.Category.SelectedItem) Then
            Session.Remove("DepartmentCategory")
            Session.Add("DepartmentCategory", Me.Category.SelectedItem.Text)
        End If
        If Not IsNothing(Me.Connectivity.SelectedItem) Then
            Session.Remove("DepartmentConnectivity")
            Session.Add("DepartmentConnectivity", Me.Connectivity.SelectedItem.Text)
        End If
        If Not IsNothing(Me.SLA.SelectedItem) Then
            Session.Remove("DepartmentSLA")
            Session.Add("DepartmentSLA", Me.SLA.SelectedItem.Text)
        End If
        If Not IsNothing(Me.Comment.Text) Then
            Session.Remove("DepartmentComment")
            Session.Add("DepartmentComment", Me.Comment.Text)
        End If

        If Not IsNothing(Me.StartDate.Text) Then
            Session.Remove("DepartmentStartDate")
            Session.Add("DepartmentStartDate", Me.StartDate.Text)
        End If
        If Not IsNothing(Me.EndDate.Text) Then
            Session.Remove("DepartmentEndDate")
            Session.Add("DepartmentEndDate", Me.EndDate.Text)
        End If
        If Not IsNothing(Me.ExpiryDate.Text) Then
            Session.Remove("DepartmentExpiryDate")
            Session.Add("DepartmentExpiryDate", Me.ExpiryDate.Text)
        End If
        If Not IsNothing(Me.RenewalDate.Text) Then
            Session.Remove("DepartmentRenewalDate")
            Session.Add("DepartmentRenewalDate", Me.RenewalDate.Text)
        End If

        If Not IsNothing(Me.JournalEntry.Text) Then
            Session.Remove("DepartmentJournalEntry")
            Session.Add("DepartmentJournalEntry", Me.JournalEntry.Text)
        End If
        '... attributes list
        If Not IsNothing(Me.AttributesList.SelectedItem) Then
            ' The attributes and values lists store the selected item's Text. The two text boxes
            ' that follow store the attribute and value typed in.
            Session.Remove("DepartmentAttributesList")
            Session.Add("DepartmentAttributesList", Me.AttributesList.SelectedItem.Text)
        End If
        If Not IsNothing(Me.ValuesList.SelectedItem) Then
            Session.Remove("DepartmentValuesList")
            Session.Add("DepartmentValuesList", Me.ValuesList.SelectedItem.Text)
        End If
        If Not IsNothing(Me.AttributeValue.Text) Then
            Session.Remove("DepartmentAttributeValue")
            Session.Add("DepartmentAttributeValue", Me.AttributeValue.Text)
        End If
        If Not IsNothing(Me.Attribute.Text) Then
            Session.Remove("DepartmentAttribute")
            Session.Add("DepartmentAttribute", Me.Attribute.Text)
        End If
Err_Handler:
    End Sub
    ''' <summary>
    ''' Removes the form keys written by SaveDirtyData, plus two DepartmentDepartmentDropDown keys
    ''' that SaveDirtyData never writes. The navigation flags, search criteria and record-lock IDs
    ''' set by the click handlers are left in place.
    ''' </summary>
    Sub ClearDirtyData()
        Session.Remove("DepartmentAttribute")
        Session.Remove("DepartmentValuesList")
        Session.Remove("DepartmentAttributesList")
        Session.Remove("DepartmentAttributeValue")
        Session.Remove("DepartmentJournalEntry")
        Session.Remove("DepartmentDBID")
        Session.Remove("DepartmentName")
        Session.Remove("DepartmentCompanyDropDownName")
        Session.Remove("DepartmentCompanyDropDownID")
        Session.Remove("DepartmentBusinessUnitDropDownName")
        Session.Remove("DepartmentBusinessUnitDropDownID")
        Session.Remove("DepartmentOrganizationDropDownName")
        Session.Remove("DepartmentOrganizationDropDownID")
        Session.Remove("DepartmentSiteDropDownName")
        Session.Remove("DepartmentSiteDropDownID")
        Session.Remove("DepartmentDepartmentDropDownName")
        Session.Remove("DepartmentDepartmentDropDownID")
        Session.Remove("DepartmentContactDropDownName")
        Session.Remove("DepartmentContactDropDownID")
        Session.Remove("DepartmentAddress")
        Session.Remove("DepartmentCity")
        Session.Remove("DepartmentState")
        Session.Remove("DepartmentCountry")
        Session.Remove("DepartmentZip")
        Session.Remove("DepartmentPhone")
        Session.Remove("DepartmentFax")
        Session.Remove("DepartmentWebsite")
        Session.Remove("DepartmentVendor")
        Session.Remove("DepartmentStatus")
        Session.Remove("DepartmentCategory")
        Session.Remove("DepartmentConnectivity")
        Session.Remove("DepartmentSLA")
        Session.Remove("DepartmentComment")
        Session.Remove("DepartmentStartDate")
        Session.Remove("DepartmentEndDate")
        Session.Remove("DepartmentExpiryDate")
        Session.Remove("DepartmentRenewalDate")
    End Sub
End Class
