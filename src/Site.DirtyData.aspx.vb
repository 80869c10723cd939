' Keeps the Site form's unsaved input in session state and moves the user to related record pages.
' Each lookup click handler first calls SaveDirtyData, which copies every form field into a
' session key prefixed "Site". The handler then, if a choice is present, writes search criteria
' and a record-lock ID for the target page, and redirects there. ClearDirtyData removes every key
' SaveDirtyData writes, plus a few more. Each method uses the same error pattern: errors jump to a
' label at the end of the method, but only when the session's Tracing value is "False".
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HTMLControls
Imports System.EventArgs
Imports ADODB
Imports System.Object
Imports System.Web

Partial Class Site

    Inherits System.Web.UI.Page

    ''' <summary>
    ''' When a company is chosen, the company page is primed to load that record and lock its ID.
    ''' The initial-load flag and the redirect happen whether or not anything was chosen.
    ''' </summary>
    Private Sub CompanyLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyLookUp.Click
        ' Error trapping applies only when Tracing is exactly "False". Any other value, or an
        ' unset one, lets runtime errors propagate instead of jumping silently to ErrorHandler.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        ' Saving runs before anything else, so the current field values are already in session
        ' when the redirect leaves this page.
        SaveDirtyData()

        ' Trim makes both an empty text and a blank-padded text count as no selection. If
        ' SelectedItem itself is Nothing, this line raises an error, which goes to ErrorHandler
        ' when tracing is off and skips the redirect.
        If Trim(Me.CompanyDropDown.SelectedItem.Text) <> "" Then
            Dim ID As Long
            ' The item's Value string is converted implicitly to Long. For example, "42" gives the
            ' criteria "CompanyID = 42". A non-numeric value raises a conversion error here.
            ID = Me.CompanyDropDown.SelectedItem.Value

            ' Each Remove/Add pair replaces whatever an earlier lookup left under the same key.
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "CompanyID = " & ID)

            Session.Remove("RecordLockCompanyID")
            Session.Add("RecordLockCompanyID", ID)

            Session.Remove("CompanyRedirect")
            Session.Add("CompanyRedirect", "True")
        End If

        Session.Remove("CompanyInitialLoad")
        ' Set to False on every click, even when no company was chosen.
        Session.Add("CompanyInitialLoad", False)
        Response.Redirect("Company.aspx")

ErrorHandler:
    End Sub

    Private Sub BusinessUnitLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnitLookUp.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        ' Unlike the company check, this one is not trimmed. Only a text of exactly one space
        ' counts as no selection, so an empty text still reaches the Long conversion below.
        If Me.BusinessUnitDropDown.SelectedItem.Text <> " " Then
            Dim ID As Long
            ID = Me.BusinessUnitDropDown.SelectedItem.Value

            Session.Remove("BusinessUnitSearchCriteria")
            Session.Add("BusinessUnitSearchCriteria", "BusinessUnitID = " & ID)

            Session.Remove("RecordLockBusinessUnitID")
            Session.Add("RecordLockBusinessUnitID", ID)
        End If

        Session.Remove("BusinessUnitInitialLoad")
        Session.Add("BusinessUnitInitialLoad", False)
        Response.Redirect("BusinessUnit.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Same flow as the business-unit handler: save the form, store criteria and lock ID for a
    ''' chosen organization, then go to its page.
    ''' </summary>
    Private Sub OrganizationLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles organizationLookUp.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        If Me.OrganizationDropDown.SelectedItem.Text <> " " Then
            Dim ID As Long
            ID = Me.OrganizationDropDown.SelectedItem.Value

            Session.Remove("OrganizationSearchCriteria")
            Session.Add("OrganizationSearchCriteria", "OrganizationID = " & ID)

            Session.Remove("RecordLockOrganizationID")
            Session.Add("RecordLockOrganizationID", ID)
        End If

        Session.Remove("OrganizationInitialLoad")
        Session.Add("OrganizationInitialLoad", False)
        Response.Redirect("Organization.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Same flow again for departments, with the same single-space test for "nothing chosen".
    ''' </summary>
    Private Sub DepartmentLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DepartmentLookUp.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        If Me.DepartmentDropDown.SelectedItem.Text <> " " Then
            Dim ID As Long
            ID = Me.DepartmentDropDown.SelectedItem.Value

            Session.Remove("DepartmentSearchCriteria")
            Session.Add("DepartmentSearchCriteria", "DepartmentID = " & ID)

            Session.Remove("RecordLockDepartmentID")
            Session.Add("RecordLockDepartmentID", ID)
        End If

        Session.Remove("DepartmentInitialLoad")
        Session.Add("DepartmentInitialLoad", False)
        Response.Redirect("Department.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Contact IDs are kept as strings, not numbers. Both the contact page criteria and the record
    ''' lock come from the selected value, and the lock ID is looked up through the EasyAccess.biz
    ''' object.
    ''' </summary>
    Private Sub ContactLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactLookUp.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()

        ' Both the Nothing check and the trimmed-value check must pass before any contact state is
        ' set, so an empty dropdown skips straight to the redirect choice.
        If Not IsNothing(ContactDropDown.SelectedItem) Then
            If Trim(Me.ContactDropDown.SelectedItem.Value) <> "" Then
                ' Clearing the highlighted row and page index makes the contact grid start fresh
                ' for the new criteria.
                Session.Remove("HighlightedContactDatagridID")
                Session.Remove("ContactPageIndex")
                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "Contact")

                Session.Remove("ContactSearchCriteria")
                ' Single quotes are doubled inside the quoted literal. For example, O'Neil becomes
                ' ContactID = 'O''Neil'.
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(Me.ContactDropDown.SelectedItem.Value, "'", "''") & "'")

                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")

                Dim recordSet1 As New ADODB.Recordset
                Dim biz As Object
                ' The object is created late-bound by ProgID, so EAGet's signature is resolved
                ' only at run time.
                biz = CreateObject("EasyAccess.biz")

                ' The call passes the table name, the Contact_ID column, the same quoted filter,
                ' the number 9999, an ascending sort on Contact_ID, and the session's login type,
                ' login ID and session ID. It returns an ADODB recordset.
                recordSet1 = biz.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(Me.ContactDropDown.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' Removing the key before the query means an earlier lookup's lock ID cannot
                ' survive when this filter matches no row.
                Session.Remove("RecordLockContactID")
                ' EOF is checked before any field is read. When rows exist, only the first row's
                ' Contact_ID becomes the lock ID.
                If Not recordSet1.EOF Then
                    recordSet1.MoveFirst()

                    Session.Remove("RecordLockContactID")
                    Session.Add("RecordLockContactID", recordSet1.Fields("Contact_ID").Value)

                End If

                ' Closed whether or not a row was found. When none is found, RecordLockContactID
                ' is left unset.
                recordSet1.Close()
                biz = Nothing

            End If
        End If

        ' LDAP mode sends the user to the LDAP contact page with a directory filter built from the
        ' item's display text, not its value.
        If Session("ContactViaLDAP") = "Enabled" Then
            ' The old LDAP criteria are removed even when nothing is selected, so the LDAP page
            ' never receives a stale filter.
            Session.Remove("LDAPContactSearchCriteria")
            If Not IsNothing(ContactDropDown.SelectedItem) Then
                ' Backslash is escaped first so the escapes added afterwards are not escaped
                ' again. A trailing * makes the filter a prefix match. For example, the text
                ' a*b(c) becomes (sAMAccountName=a\2ab\28c\29*) with a trailing space.
                Session.Add("LDAPContactSearchCriteria", "(sAMAccountName=" & Replace(Replace(Replace(Replace(ContactDropDown.SelectedItem.Text, "\", "\5c"), "*", "\2a"), "(", "\28"), ")", "\29") & "*) ")
            End If
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

ErrorHandler:
    End Sub
    ''' <summary>
    ''' Copies each input into its own "Site" session key. Dropdowns for company, organization,
    ''' business unit and department store both Text and Value. State, Status, SLA and the two
    ''' attribute lists store only Text. If an error is trapped partway through, the fields after
    ''' the failing one keep whatever an earlier save stored.
    ''' </summary>
    Public Sub SaveDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Not IsNothing(Me.DBID.Text) Then
            Session.Remove("SiteDBID")
            Session.Add("SiteDBID", Me.DBID.Text)
        End If

        ' Me.Name here refers to the page's control of that name, which is stored under
        ' SiteSiteName.
        If Not IsNothing(Me.Name.Text) Then
            Session.Remove("SiteSiteName")
            Session.Add("SiteSiteName", Me.Name.Text)
        End If

        ' These checks test SelectedItem itself, so a dropdown with no items is skipped.
        If Not IsNothing(Me.CompanyDropDown.SelectedItem) Then
            Session.Remove("SiteCompanyDropDownName")
            Session.Add("SiteCompanyDropDownName", Me.CompanyDropDown.SelectedItem.Text)
        End If

        If Not IsNothing(Me.CompanyDropDown.SelectedItem) Then
            Session.Remove("SiteCompanyDropDownID")
            Session.Add("SiteCompanyDropDownID", Me.CompanyDropDown.SelectedItem.Value)
        End If

        ' Organization values go under keys spelled "Organizations", and ClearDirtyData removes
        ' them under the same spelling.
        If Not IsNothing(Me.OrganizationDropDown.SelectedItem) Then
            Session.Remove("SiteOrganizationsDropDownName")
            Session.Add("SiteOrganizationsDropDownName", Me.OrganizationDropDown.SelectedItem.Text)
        End If

        If Not IsNothing(Me.OrganizationDropDown.SelectedItem) Then
            Session.Remove("SiteOrganizationsDropDownID")
            Session.Add("SiteOrganizationsDropDownID", Me.OrganizationDropDown.SelectedItem.Value)
        End If

        If Not IsNothing(Me.BusinessUnitDropDown.SelectedItem) Then
            Session.Remove("SiteBusinessUnitDropDownName")
            Session.Add("SiteBusinessUnitDropDownName", Me.BusinessUnitDropDown.SelectedItem.Text)
        End If

        If Not IsNothing(Me.BusinessUnitDropDown.SelectedItem) Then
            Session.Remove("SiteBusinessUnitDropDownID")
            Session.Add("SiteBusinessUnitDropDownID", Me.BusinessUnitDropDown.SelectedItem.Value)
        End If

        If Not IsNothing(Me.DepartmentDropDown.SelectedItem) Then
            Session.Remove("SiteDepartmentDropDownName")
            Session.Add("SiteDepartmentDropDownName", Me.DepartmentDropDown.SelectedItem.Text)
        End If

        If Not IsNothing(Me.DepartmentDropDown.SelectedItem) Then
            Session.Remove("SiteDepartmentDropDownID")
            Session.Add("SiteDepartmentDropDownID", Me.DepartmentDropDown.SelectedItem.Value)
        End If

        If Not IsNothing(Me.Address.Text) Then
            Session.Remove("SiteAddress")
            Session.Add("SiteAddress", Me.Address.Text)
        End If

        If Not IsNothing(Me.City.Text) Then
            Session.Remove("SiteCity")
            Session.Add("SiteCity", Me.City.Text)
        End If

        If Not IsNothing(Me.State.SelectedItem) Then
            Session.Remove("SiteState")
            Session.Add("SiteState", Me.State.SelectedItem.Text)
        End If

        If Not IsNothing(Me.Country.Text) Then
            Session.Remove("SiteCountry")
            Session.Add("SiteCountry", Me.Country.Text)
        End If

        If Not IsNothing(Me.Zip.Text) Then
            Session.Remove("SiteZip")
            Session.Add("SiteZip", Me.Zip.Text)
        End If

        If Not IsNothing(Me.Phone.Text) Then
            Session.Remove("SitePhone")
            Session.Add("SitePhone", Me.Phone.Text)
        End If

        If Not IsNothing(Me.Fax.Text) Then
            Session.Remove("SiteFax")
            Session.Add("SiteFax", Me.Fax.Text)
        End If

        If Not IsNothing(Me.Status.SelectedItem) Then
            Session.Remove("SiteStatus")
            Session.Add("SiteStatus", Me.Status.SelectedItem.Text)
        End If

        If Not IsNothing(Me.SLA.SelectedItem) Then
            Session.Remove("SiteSLA")
            Session.Add("SiteSLA", Me.SLA.SelectedItem.Text)
        End If

        ' SiteComment is written twice in a row with the same text, and the second write leaves
        ' the same value.
        If Not IsNothing(Me.Comment.Text) Then
            Session.Remove("SiteComment")
            Session.Add("SiteComment", Me.Comment.Text)
        End If

        If Not IsNothing(Me.Comment.Text) Then
            Session.Remove("SiteComment")
            Session.Add("SiteComment", Me.Comment.Text)
        End If

        If Not IsNothing(Me.StartDate.Text) Then
            Session.Remove("SiteStartDate")
            Session.Add("SiteStartDate", Me.StartDate.Text)
        End If

        If Not IsNothing(Me.EndDate.Text) Then
            Session.Remove("SiteEndDate")
            Session.Add("SiteEndDate", Me.EndDate.Text)
        End If

        If Not IsNothing(Me.ExpiryDate.Text) Then
            Session.Remove("SiteExpiryDate")
            Session.Add("SiteExpiryDate", Me.ExpiryDate.Text)
        End If

        If Not IsNothing(Me.RenewalDate.Text) Then
            Session.Remove("SiteRenewalDate")
            Session.Add("SiteRenewalDate", Me.RenewalDate.Text)
        End If

        If Not IsNothing(Me.JournalEntry.Text) Then
            Session.Remove("SiteJournalEntry")
            Session.Add("SiteJournalEntry", Me.JournalEntry.Text)
        End If

        If Not IsNothing(Me.AttributesList.SelectedItem) Then
            Session.Remove("SiteAttributesList")
            Session.Add("SiteAttributesList", Me.AttributesList.SelectedItem.Text)
        End If

        If Not IsNothing(Me.ValuesList.SelectedItem) Then
            Session.Remove("SiteValuesList")
            Session.Add("SiteValuesList", Me.ValuesList.SelectedItem.Text)
        End If

        If Not IsNothing(Me.AttributeValue.Text) Then
            Session.Remove("SiteAttributeValue")
            Session.Add("SiteAttributeValue", Me.AttributeValue.Text)
        End If

        If Not IsNothing(Me.Attribute.Text) Then
            Session.Remove("SiteAttribute")
            Session.Add("SiteAttribute", Me.Attribute.Text)
        End If

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Removes every key SaveDirtyData writes. It also removes sites-dropdown, Website, Vendor,
    ''' Category and Connectivity keys that nothing here sets. It leaves alone the search-criteria,
    ''' record-lock and initial-load keys set by the lookup handlers. None of the handlers here call
    ''' it.
    ''' </summary>
    Public Sub ClearDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("SiteAttribute")
        Session.Remove("SiteValuesList")
        Session.Remove("SiteAttributesList")
        Session.Remove("SiteAttributeValue")
        Session.Remove("SiteJournalEntry")
        Session.Remove("SiteDBID")
        Session.Remove("SiteSiteName")
        Session.Remove("SiteCompanyDropDownName")
        Session.Remove("SiteCompanyDropDownID")
        Session.Remove("SiteBusinessUnitDropDownName")
        Session.Remove("SiteBusinessUnitDropDownID")
        Session.Remove("SiteOrganizationsDropDownName")
        Session.Remove("SiteOrganizationsDropDownID")
        Session.Remove("SiteSitesDropDownName")
        Session.Remove("SiteSitesDropDownID")
        Session.Remove("SiteDepartmentDropDownName")
        Session.Remove("SiteDepartmentDropDownID")
        Session.Remove("SiteAddress")
        Session.Remove("SiteCity")
        Session.Remove("SiteState")
        Session.Remove("SiteCountry")
        Session.Remove("SiteZip")
        Session.Remove("SitePhone")
        Session.Remove("SiteFax")
        Session.Remove("SiteWebsite")
        Session.Remove("SiteVendor")
        Session.Remove("SiteStatus")
        Session.Remove("SiteCategory")
        Session.Remove("SiteConnectivity")
        Session.Remove("SiteSLA")
        Session.Remove("SiteComment")
        Session.Remove("SiteStartDate")
        Session.Remove("SiteEndDate")
        Session.Remove("SiteExpiryDate")
        Session.Remove("SiteRenewalDate")
' The label is reached both by normal fall-through and by a trapped error. Nothing follows it, so
' either way the method simply returns.
ErrorHandler:
    End Sub


End Class
