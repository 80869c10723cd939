' Incident form code-behind that stores the form's current field values in session, then sends the
' user to a contact search. AddressLookup_Click and CityLookup_Click run the same sequence: check
' Contact read permission, call SaveDirtyData, reset the contact-search session keys, build a
' search filter from one text box, and redirect to the LDAP or the database contact page.
' SaveDirtyData copies each control's value into an "Incident"-prefixed session key. When
' Session("Tracing") is "False", errors jump to the end of the method; otherwise they propagate.
Partial Public Class Incident
    Inherits System.Web.UI.Page

    Private Sub AddressLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddressLookup.Click
        ' With tracing off, any runtime error, including one thrown by the redirect, ends the
        ' handler silently at ErrorHandler.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Single quotes in the login ID are doubled before the check, as for a SQL string literal,
        ' so a name like O'Neil is passed as O''Neil.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ' The denial message is a client-side VBScript MsgBox, looked up in Application state
            ' under the session language followed by the English text. The handler stops before
            ' saving any form data or touching search state.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Field values must be written to session before the redirect, because Response.Redirect
        ' leaves this page and the posted control values are not carried over.
        SaveDirtyData()
        ' Clearing the previous criteria, lock, highlight and paging keys makes the contact page
        ' start a fresh search. In the LDAP branch ContactSearchCriteria stays absent, because
        ' only the database branch re-adds it.
        Session.Remove("ContactSearchCriteria")
        Session.Remove("RecordLockContactID")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad")
        ' ContactInitialLoad is stored as the Boolean False, while ContactRedirect holds the
        ' string "True"; readers must compare against those types.
        Session.Add("ContactInitialLoad", False)
        ' The setting is compared to the exact string "Enabled"; any other value, or no value,
        ' takes the database search path.
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            ' Backslash is escaped first so the backslashes added by the later escapes are not
            ' escaped again. The trailing * makes this a prefix match: "a(b" becomes (&
            ' (postalAddress=a\28b*) ), and an empty box gives (postalAddress=*), which matches
            ' every entry with an address.
            Session.Add("LDAPContactSearchCriteria", "(& (postalAddress=" & Replace(Replace(Replace(Replace(Address.Text, "\", "\5c"), "*", "\2a"), "(", "\28"), ")", "\29") & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            ' Doubling quotes keeps the text inside the literal, and the % on both sides makes a
            ' contains match. For example, O'Hara gives StreetAddress Like '%O''Hara%', and an
            ' empty box gives Like '%%', which matches every non-null address.
            Session.Add("ContactSearchCriteria", "StreetAddress Like '%" & Replace(Address.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If
' Normal completion also falls through to this label, which simply ends the handler.
ErrorHandler:
    End Sub
    Private Sub CityLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CityLookup.Click
        ' Mirrors AddressLookup_Click step for step; only the searched field and the filter
        ' attribute differ.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        SaveDirtyData()
        Session.Remove("ContactSearchCriteria")
        Session.Remove("RecordLockContactID")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            ' Same escaping order and prefix match as the address search, but on the l attribute
            ' using City.Text.
            Session.Add("LDAPContactSearchCriteria", "(& (l=" & Replace(Replace(Replace(Replace(City.Text, "\", "\5c"), "*", "\2a"), "(", "\28"), ")", "\29") & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            ' A contains match on the City column, with quotes doubled exactly as in the address
            ' search.
            Session.Add("ContactSearchCriteria", "City Like '%" & Replace(City.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Each field is saved only when its check passes, so a skipped field keeps whatever value an
    ''' earlier call left in session. With tracing off, an error partway through stops the copying:
    ''' the keys already written are updated and the rest keep their old values.
    ''' </summary>
    Sub SaveDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' SelectedItem is Nothing when a list has no selection, for example an empty list, so
        ' drop-down fields are stored only when something is chosen. Most lists store the item's
        ' display text.
        If Not IsNothing(ContactID.SelectedItem) Then
            Session.Remove("IncidentContactID")
            Session.Add("IncidentContactID", ContactID.SelectedItem.Text)
        End If
        ' Text boxes are saved as their raw text, with no trimming or validation, so an empty box
        ' stores an empty string.
        If Not IsNothing(FirstName.Text) Then
            Session.Remove("IncidentFirstName")
            Session.Add("IncidentFirstName", FirstName.Text)
        End If
        If Not IsNothing(LastName.Text) Then
            Session.Remove("IncidentLastName")
            Session.Add("IncidentLastName", LastName.Text)
        End If
        If Not IsNothing(Phone.Text) Then
            Session.Remove("IncidentPhone")
            Session.Add("IncidentPhone", Phone.Text)
        End If
        If Not IsNothing(EMail.Text) Then
            Session.Remove("IncidentEMail")
            Session.Add("IncidentEMail", EMail.Text)
        End If
        If Not IsNothing(Address.Text) Then
            Session.Remove("IncidentAddress")
            Session.Add("IncidentAddress", Address.Text)
        End If
        If Not IsNothing(City.Text) Then
            Session.Remove("IncidentCity")
            Session.Add("IncidentCity", City.Text)
        End If
        If Not IsNothing(State.SelectedItem) Then
            Session.Remove("IncidentState")
            Session.Add("IncidentState", State.SelectedItem.Text)
        End If
        If Not IsNothing(Zip.Text) Then
            Session.Remove("IncidentZip")
            Session.Add("IncidentZip", Zip.Text)
        End If
        If Not IsNothing(Summary.Text) Then
            Session.Remove("IncidentSummary")
            Session.Add("IncidentSummary", Summary.Text)
        End If
        If Not IsNothing(Vendor.SelectedItem) Then
            Session.Remove("IncidentVendor")
            Session.Add("IncidentVendor", Vendor.SelectedItem.Text)
        End If
        ' Unlike the other lists, Priority stores the selected item's Value rather than its
        ' display Text.
        If Not IsNothing(Priority.SelectedItem) Then
            Session.Remove("IncidentPriority")
            Session.Add("IncidentPriority", Priority.SelectedItem.Value)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("IncidentStatus")
            Session.Add("IncidentStatus", Status.SelectedItem.Text)
        End If
        If Not IsNothing(SLA.SelectedItem) Then
            Session.Remove("IncidentSLA")
            Session.Add("IncidentSLA", SLA.SelectedItem.Text)
        End If
        If Not IsNothing(Product.SelectedItem) Then
            Session.Remove("IncidentProduct")
            Session.Add("IncidentProduct", Product.SelectedItem.Text)
        End If
        If Not IsNothing(Version.SelectedItem) Then
            Session.Remove("IncidentVersion")
            Session.Add("IncidentVersion", Version.SelectedItem.Text)
        End If
        If Not IsNothing(Platform.SelectedItem) Then
            Session.Remove("IncidentPlatform")
            Session.Add("IncidentPlatform", Platform.SelectedItem.Text)
        End If
        If Not IsNothing(Database.SelectedItem) Then
            Session.Remove("IncidentDatabase")
            Session.Add("IncidentDatabase", Database.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            Session.Remove("IncidentAssignedToGroup")
            Session.Add("IncidentAssignedToGroup", AssignedToGroup.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedTo.SelectedItem) Then
            Session.Remove("IncidentAssignedTo")
            Session.Add("IncidentAssignedTo", AssignedTo.SelectedItem.Text)
        End If
        ' The session key here is spelled IncidentAssigneddate, with a lowercase d, unlike the
        ' other date keys.
        If Not IsNothing(AssignedDate.Text) Then
            Session.Remove("IncidentAssigneddate")
            Session.Add("IncidentAssigneddate", AssignedDate.Text)
        End If
        If Not IsNothing(StartDate.Text) Then
            Session.Remove("IncidentStartDate")
            Session.Add("IncidentStartDate", StartDate.Text)
        End If
        If Not IsNothing(ResolutionDate.Text) Then
            Session.Remove("IncidentResolutionDate")
            Session.Add("IncidentResolutionDate", ResolutionDate.Text)
        End If
        If Not IsNothing(ServiceType.SelectedItem) Then
            Session.Remove("IncidentServiceType")
            Session.Add("IncidentServiceType", ServiceType.SelectedItem.Text)
        End If
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            Session.Remove("IncidentCompany")
            Session.Add("IncidentCompany", CompanyDropDownList.SelectedItem.Text)
        End If
        If Not IsNothing(BusinessUnit.SelectedItem) Then
            Session.Remove("IncidentBusinessUnit")
            Session.Add("IncidentBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If
        If Not IsNothing(SiteDropDownList.SelectedItem) Then
            Session.Remove("IncidentSite")
            Session.Add("IncidentSite", SiteDropDownList.SelectedItem.Text)
        End If
        If Not IsNothing(Organization.SelectedItem) Then
            Session.Remove("IncidentOrganization")
            Session.Add("IncidentOrganization", Organization.SelectedItem.Text)
        End If
        If Not IsNothing(Department.SelectedItem) Then
            Session.Remove("IncidentDepartment")
            Session.Add("IncidentDepartment", Department.SelectedItem.Text)
        End If
        If Not IsNothing(Impact.SelectedItem) Then
            Session.Remove("IncidentImpact")
            Session.Add("IncidentImpact", Impact.SelectedItem.Text)
        End If
        If Not IsNothing(Urgency.SelectedItem) Then
            Session.Remove("IncidentUrgency")
            Session.Add("IncidentUrgency", Urgency.SelectedItem.Text)
        End If
        If Not IsNothing(Manager.SelectedItem) Then
            Session.Remove("IncidentManager")
            Session.Add("IncidentManager", Manager.SelectedItem.Text)
        End If
        If Not IsNothing(VendorSLA.SelectedItem) Then
            Session.Remove("IncidentVendorSLA")
            Session.Add("IncidentVendorSLA", VendorSLA.SelectedItem.Text)
        End If
        If Not IsNothing(VendorContact.SelectedItem) Then
            Session.Remove("IncidentVendorContact")
            Session.Add("IncidentVendorContact", VendorContact.SelectedItem.Text)
        End If
        If Not IsNothing(Duration.Text) Then
            Session.Remove("IncidentDuration")
            Session.Add("IncidentDuration", Duration.Text)
        End If
        ' Duration, Sequence and the other numeric-looking boxes are stored as strings; no parsing
        ' happens here.
        If Not IsNothing(Sequence.Text) Then
            Session.Remove("IncidentSequence")
            Session.Add("IncidentSequence", Sequence.Text)
        End If
        If Not IsNothing(VendorEmail.Text) Then
            Session.Remove("IncidentVendorEmail")
            Session.Add("IncidentVendorEmail", VendorEmail.Text)
        End If
        If Not IsNothing(Ticket.Text) Then
            Session.Remove("IncidentTicket")
            Session.Add("IncidentTicket", Ticket.Text)
        End If
        If Not IsNothing(VendorPhone.Text) Then
            Session.Remove("IncidentVendorPhone")
            Session.Add("IncidentVendorPhone", VendorPhone.Text)
        End If
        ' Creation and last-modified fields are copied like the others, so whatever those controls
        ' show, even if read-only, is what lands in session.
        If Not IsNothing(CreateDate.Text) Then
            Session.Remove("IncidentCreateDate")
            Session.Add("IncidentCreateDate", CreateDate.Text)
        End If
        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("IncidentLastModifiedBy")
            Session.Add("IncidentLastModifiedBy", LastModifiedBy.Text)
        End If
        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("IncidentLastModifiedDate")
            Session.Add("IncidentLastModifiedDate", LastModifiedDate.Text)
        End If
        If Not IsNothing(Submitter.Text) Then
            Session.Remove("IncidentSubmitter")
            Session.Add("IncidentSubmitter", Submitter.Text)
        End If

' Reached both after normal completion and after a handled error, so callers cannot tell whether
' every field was saved.
ErrorHandler:
    End Sub
End Class
