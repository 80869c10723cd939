' The page keeps an organization form's unsaved entries in session state while the user jumps to
' related Company, Business Unit, Site, Department or Contact pages. Each lookup click handler
' first calls SaveDirtyData to copy every field into an Organization-prefixed session key. If a
' real item is chosen, the handler then writes search criteria and a record-lock ID for the target
' page and redirects. ClearDirtyData removes every key SaveDirtyData writes. When the session
' value Tracing is "False", errors jump to the ErrorHandler label at each handler's end and the
' handler quietly stops; otherwise errors propagate normally.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared

Partial Public Class f
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    Private Sub CompanyLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyLookUp.Click
        ' Error trapping is switched on only when tracing is off, so with tracing on an exception
        ' reaches the normal ASP.NET error handling instead of being swallowed.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Saving must come before the redirect, because Response.Redirect ends the response and
        ' nothing after it runs.
        SaveDirtyData()

        ' A single-space entry is the blank choice; only a real company gets search criteria and a
        ' lock ID.
        If CompanyDropDown.SelectedItem.Text <> " " Then
            ' The item's string Value is converted implicitly to Long. A non-numeric value raises
            ' an error, which ends the handler when trapping is on. For example, "42" yields the
            ' criteria "CompanyID = 42" with no quotes, since the ID is numeric.
            Dim CompanyID As Long = CompanyDropDown.SelectedItem.Value
            Session.Remove("CompanySearchCriteria")
            ' The criteria string is the hand-off to Company.aspx, which reads it from session.
            Session.Add("CompanySearchCriteria", "CompanyID = " & CompanyID)
            Session.Remove("RecordLockCompanyID")
            Session.Add("RecordLockCompanyID", CompanyID)
            Session.Remove("CompanyRedirect")
            ' Only the company and contact lookups set a redirect flag; the other lookups do not.
            Session.Add("CompanyRedirect", "True")
        End If
        ' InitialLoad is reset on every click, whether or not an item was chosen.
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)
        Response.Redirect("Company.aspx")

' The label is the last statement, so a trapped error simply ends the sub with nothing reported.
ErrorHandler:
    End Sub 'CompanyLookUp_Click

    ''' <summary>
    ''' Follows the company lookup's sequence for business units, without a redirect flag.
    ''' </summary>
    Private Sub BusinessUnitLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnitLookUp.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()

        If BusinessUnitDropDown.SelectedItem.Text <> " " Then
            ' For example, value "7" gives the criteria "BusinessUnitID = 7".
            Dim BusinessUnitID As Long = BusinessUnitDropDown.SelectedItem.Value
            Session.Remove("BusinessUnitSearchCriteria")
            Session.Add("BusinessUnitSearchCriteria", "BusinessUnitID = " & BusinessUnitID)
            Session.Remove("RecordLockBusinessUnitID")
            Session.Add("RecordLockBusinessUnitID", BusinessUnitID)
        End If
        Session.Remove("BusinessUnitInitialLoad")
        Session.Add("BusinessUnitInitialLoad", False)
        ' Redirect ends the response, so the label below is reached only through an error.
        Response.Redirect("BusinessUnit.aspx")

ErrorHandler:
    End Sub 'BusinessUnitLookUp_Click

    ''' <summary>
    ''' Follows the company lookup's sequence for sites, without a redirect flag.
    ''' </summary>
    Private Sub SiteLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteLookUp.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()

        If SiteDropDown.SelectedItem.Text <> " " Then
            Dim SiteID As Long = SiteDropDown.SelectedItem.Value
            Session.Remove("SiteSearchCriteria")
            Session.Add("SiteSearchCriteria", "SiteID = " & SiteID)
            Session.Remove("RecordLockSiteID")
            Session.Add("RecordLockSiteID", SiteID)
        End If
        Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", False)
        ' The site page receives its criteria and lock ID only through session.
        Response.Redirect("Site.aspx")

ErrorHandler:
    End Sub 'SiteLookUp_Click

    ''' <summary>
    ''' Follows the company lookup's sequence for departments, without a redirect flag.
    ''' </summary>
    Private Sub DepartmentLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DepartmentLookUp.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()

        If DepartmentDropDown.SelectedItem.Text <> " " Then
            Dim DepartmentID As Long = DepartmentDropDown.SelectedItem.Value
            Session.Remove("DepartmentSearchCriteria")
            Session.Add("DepartmentSearchCriteria", "DepartmentID = " & DepartmentID)
            Session.Remove("RecordLockDepartmentID")
            Session.Add("RecordLockDepartmentID", DepartmentID)
        End If
        Session.Remove("DepartmentInitialLoad")
        Session.Add("DepartmentInitialLoad", False)
        ' The department page is reached even with the blank choice; it then has only InitialLoad
        ' reset.
        Response.Redirect("Department.aspx")

ErrorHandler:
    End Sub 'DepartmentLookUp_Click

    ''' <summary>
    ''' Unlike the other lookups, this one guards against a missing selection and looks up the
    ''' record key through a COM component before redirecting. It can send the user to an LDAP page
    ''' instead of Contact.aspx.
    ''' </summary>
    Private Sub ContactLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactLookUp.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()

        ' Checking SelectedItem first avoids a null reference when the list has no selection.
        If IsNothing(ContactDropDown.SelectedItem) = False Then
            If Trim(ContactDropDown.SelectedItem.Value) <> "" Then
                ' The stored highlight and page index are cleared and the grid type is set to
                ' "Contact", so the target grid does not reuse earlier paging state.
                Session.Remove("HighlightedContactDatagridID")
                Session.Remove("ContactPageIndex")
                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "Contact")

                Session.Remove("ContactSearchCriteria")
                ' ContactID is textual, so it is quoted and any single quote is doubled. For
                ' example, ab'c becomes ContactID = 'ab''c'.
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(ContactDropDown.SelectedItem.Value, "'", "''") & "'")
                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")

                Dim EasyAccess
                Dim RS As New ADODB.Recordset
                ' EasyAccess.biz is created late-bound by ProgID, so EAGet's arguments and return
                ' type are checked only at run time.
                EasyAccess = CreateObject("EasyAccess.biz")
                ' The same escaped filter is passed to EAGet, together with the caller's login
                ' type, login ID and session ID.
                RS = EasyAccess.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(ContactDropDown.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' If no row matches, RecordLockContactID keeps whatever value it held before.
                If Not RS.EOF Then
                    RS.MoveFirst()
                    Session.Remove("RecordLockContactID")
                    Session.Add("RecordLockContactID", RS.Fields("Contact_ID").Value)
                End If
                ' The recordset is closed and the COM reference dropped before the redirect ends
                ' the request.
                RS.Close()
                EasyAccess = Nothing
            End If
        End If

        ' The session value "Enabled" selects the LDAP contact page; any other value uses the
        ' database page.
        If Session("ContactViaLDAP") = "Enabled" Then
            ' The old LDAP criteria are always removed, so with no selection the LDAP page gets no
            ' stale filter.
            Session.Remove("LDAPContactSearchCriteria")
            ' Backslash is escaped first so the backslashes added for *, ( and ) are not escaped
            ' again. For example, a*b becomes "(sAMAccountName=a\2ab*) ". The trailing * makes it
            ' a prefix match on the item's display text rather than its value.
            If IsNothing(ContactDropDown.SelectedItem) = False Then Session.Add("LDAPContactSearchCriteria", "(sAMAccountName=" & Replace(Replace(Replace(Replace(ContactDropDown.SelectedItem.Text, "\", "\5c"), "*", "\2a"), "(", "\28"), ")", "\29") & "*) ")
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

ErrorHandler:
    End Sub 'ContactLookUp_Click

    ''' <summary>
    ''' Each control is copied into its own session key with a Remove-then-Add pair. Lists store
    ''' SelectedItem.Text, except the five relationship drop-downs, which also store Value under a
    ''' separate ID key. A control whose check finds Nothing leaves its previous session value in
    ''' place.
    ''' </summary>
    Public Sub SaveDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' DBID and Name are saved first; their order does not matter, since each key is
        ' independent.
        If IsNothing(DBID.Text) = False Then
            Session.Remove("OrganizationDBID")
            Session.Add("OrganizationDBID", DBID.Text)
        End If
        If IsNothing(Name.Text) = False Then
            Session.Remove("OrganizationName")
            Session.Add("OrganizationName", Name.Text)
        End If
        ' Name and ID are stored separately, so the display text and the key can both be
        ' recovered.
        If IsNothing(CompanyDropDown.SelectedItem) = False Then
            Session.Remove("OrganizationCompanyDropDownName")
            Session.Add("OrganizationCompanyDropDownName", CompanyDropDown.SelectedItem.Text)
        End If
        If IsNothing(CompanyDropDown.SelectedItem) = False Then
            Session.Remove("OrganizationCompanyDropDownID")
            Session.Add("OrganizationCompanyDropDownID", CompanyDropDown.SelectedItem.Value)
        End If
        If IsNothing(SiteDropDown.SelectedItem) = False Then
            Session.Remove("OrganizationSiteDropDownName")
            Session.Add("OrganizationSiteDropDownName", SiteDropDown.SelectedItem.Text)
        End If
        If IsNothing(SiteDropDown.SelectedItem) = False Then
            Session.Remove("OrganizationSiteDropDownID")
            Session.Add("OrganizationSiteDropDownID", SiteDropDown.SelectedItem.Value)
        End If
        If IsNothing(BusinessUnitDropDown.SelectedItem) = False Then
            Session.Remove("OrganizationBusinessUnitDropDownName")
            Session.Add("OrganizationBusinessUnitDropDownName", BusinessUnitDropDown.SelectedItem.Text)
        End If
        If IsNothing(BusinessUnitDropDown.SelectedItem) = False Then
            Session.Remove("OrganizationBusinessUnitDropDownID")
            Session.Add("OrganizationBusinessUnitDropDownID", BusinessUnitDropDown.SelectedItem.Value)
        End If
        If IsNothing(DepartmentDropDown.SelectedItem) = False Then
            Session.Remove("OrganizationDepartmentDropDownName")
            Session.Add("OrganizationDepartmentDropDownName", DepartmentDropDown.SelectedItem.Text)
        End If
        If IsNothing(DepartmentDropDown.SelectedItem) = False Then
            Session.Remove("OrganizationDepartmentDropDownID")
            Session.Add("OrganizationDepartmentDropDownID", DepartmentDropDown.SelectedItem.Value)
        End If
        If IsNothing(ContactDropDown.SelectedItem) = False Then
            Session.Remove("OrganizationContactDropDownName")
            Session.Add("OrganizationContactDropDownName", ContactDropDown.SelectedItem.Text)
        End If
        If IsNothing(ContactDropDown.SelectedItem) = False Then
            Session.Remove("OrganizationContactDropDownID")
            Session.Add("OrganizationContactDropDownID", ContactDropDown.SelectedItem.Value)
        End If
        If IsNothing(Address.Text) = False Then
            Session.Remove("OrganizationAddress")
            Session.Add("OrganizationAddress", Address.Text)
        End If
        If IsNothing(City.Text) = False Then
            Session.Remove("OrganizationCity")
            Session.Add("OrganizationCity", City.Text)
        End If
        ' State and the later lists store display text, not Value, so any lookup by key has to
        ' match on text.
        If IsNothing(State.SelectedItem) = False Then
            Session.Remove("OrganizationState")
            Session.Add("OrganizationState", State.SelectedItem.Text)
        End If
        If IsNothing(Country.Text) = False Then
            Session.Remove("OrganizationCountry")
            Session.Add("OrganizationCountry", Country.Text)
        End If
        If IsNothing(Zip.Text) = False Then
            Session.Remove("OrganizationZip")
            Session.Add("OrganizationZip", Zip.Text)
        End If
        If IsNothing(Phone.Text) = False Then
            Session.Remove("OrganizationPhone")
            Session.Add("OrganizationPhone", Phone.Text)
        End If
        If IsNothing(Fax.Text) = False Then
            Session.Remove("OrganizationFax")
            Session.Add("OrganizationFax", Fax.Text)
        End If
        If IsNothing(Website.Text) = False Then
            Session.Remove("OrganizationWebsite")
            Session.Add("OrganizationWebsite", Website.Text)
        End If
        If IsNothing(Vendor.Text) = False Then
            Session.Remove("OrganizationVendor")
            Session.Add("OrganizationVendor", Vendor.Text)
        End If
        ' SelectedItem is Nothing when no item is selected, so an unselected list leaves its key
        ' untouched rather than blanking it.
        If IsNothing(Status.SelectedItem) = False Then
            Session.Remove("OrganizationStatus")
            Session.Add("OrganizationStatus", Status.SelectedItem.Text)
        End If
        If IsNothing(Category.SelectedItem) = False Then
            Session.Remove("OrganizationCategory")
            Session.Add("OrganizationCategory", Category.SelectedItem.Text)
        End If
        If IsNothing(Connectivity.SelectedItem) = False Then
            Session.Remove("OrganizationConnectivity")
            Session.Add("OrganizationConnectivity", Connectivity.SelectedItem.Text)
        End If
        If IsNothing(SLA.SelectedItem) = False Then
            Session.Remove("OrganizationSLA")
            Session.Add("OrganizationSLA", SLA.SelectedItem.Text)
        End If
        If IsNothing(Comment.Text) = False Then
            Session.Remove("OrganizationComment")
            Session.Add("OrganizationComment", Comment.Text)
        End If
        If IsNothing(StartDate.Text) = False Then
            Session.Remove("OrganizationStartDate")
            Session.Add("OrganizationStartDate", StartDate.Text)
        End If
        If IsNothing(EndDate.Text) = False Then
            Session.Remove("OrganizationEndDate")
            Session.Add("OrganizationEndDate", EndDate.Text)
        End If
        If IsNothing(ExpiryDate.Text) = False Then
            Session.Remove("OrganizationExpiryDate")
            Session.Add("OrganizationExpiryDate", ExpiryDate.Text)
        End If
        If IsNothing(RenewalDate.Text) = False Then
            Session.Remove("OrganizationRenewalDate")
            Session.Add("OrganizationRenewalDate", RenewalDate.Text)
        End If
        ' The journal entry and the attribute fields are saved like the other fields and are
        ' cleared by ClearDirtyData.
        If IsNothing(JournalEntry.Text) = False Then
            Session.Remove("OrganizationJournalEntry")
            Session.Add("OrganizationJournalEntry", JournalEntry.Text)
        End If
        If IsNothing(AttributesList.SelectedItem) = False Then
            Session.Remove("OrganizationAttributesList")
            Session.Add("OrganizationAttributesList", AttributesList.SelectedItem.Text)
        End If
        If IsNothing(ValuesList.SelectedItem) = False Then
            Session.Remove("OrganizationValuesList")
            Session.Add("OrganizationValuesList", ValuesList.SelectedItem.Text)
        End If
        If IsNothing(AttributeValue.Text) = False Then
            Session.Remove("OrganizationAttributeValue")
            Session.Add("OrganizationAttributeValue", AttributeValue.Text)
        End If
        If IsNothing(Attribute.Text) = False Then
            Session.Remove("OrganizationAttribute")
            Session.Add("OrganizationAttribute", Attribute.Text)
        End If


' Reached only through a trapped error; the keys written before the failure stay written.
ErrorHandler:
    End Sub 'SaveDirtyData

    ''' <summary>
    ''' Removes every key SaveDirtyData writes, plus the Organizations drop-down pair. No error trap
    ''' is set here, and removing a key that is absent from session does nothing.
    ''' </summary>
    Public Sub ClearDirtyData()
        Session.Remove("OrganizationAttribute")
        Session.Remove("OrganizationValuesList")
        Session.Remove("OrganizationAttributesList")
        Session.Remove("OrganizationAttributeValue")
        Session.Remove("OrganizationJournalEntry")

        ' The core organization fields are removed in the same grouping as the form.
        Session.Remove("OrganizationDBID")
        Session.Remove("OrganizationName")
        Session.Remove("OrganizationCompanyDropDownName")
        Session.Remove("OrganizationCompanyDropDownID")
        Session.Remove("OrganizationBusinessUnitDropDownName")
        Session.Remove("OrganizationBusinessUnitDropDownID")
        Session.Remove("OrganizationOrganizationsDropDownName")
        Session.Remove("OrganizationOrganizationsDropDownID")
        Session.Remove("OrganizationSiteDropDownName")
        Session.Remove("OrganizationSiteDropDownID")
        Session.Remove("OrganizationDepartmentDropDownName")
        Session.Remove("OrganizationDepartmentDropDownID")
        Session.Remove("OrganizationContactDropDownName")
        Session.Remove("OrganizationContactDropDownID")
        Session.Remove("OrganizationAddress")
        Session.Remove("OrganizationCity")
        Session.Remove("OrganizationState")
        Session.Remove("OrganizationCountry")
        Session.Remove("OrganizationZip")
        Session.Remove("OrganizationPhone")
        Session.Remove("OrganizationFax")
        Session.Remove("OrganizationWebsite")
        Session.Remove("OrganizationVendor")
        Session.Remove("OrganizationStatus")
        Session.Remove("OrganizationCategory")
        Session.Remove("OrganizationConnectivity")
        Session.Remove("OrganizationSLA")
        Session.Remove("OrganizationComment")
        Session.Remove("OrganizationStartDate")
        Session.Remove("OrganizationEndDate")
        Session.Remove("OrganizationExpiryDate")
        Session.Remove("OrganizationRenewalDate")
    End Sub 'ClearDirtyData

End Class
