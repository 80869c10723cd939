' Two lookup buttons on the requisition form send the user to contact search, first copying every
' form value into session so the values outlive the redirect. Each handler checks Read permission
' on the Contact module and then calls SaveDirtyData. It then clears the contact grid's session
' state, sets flags for the contact page, builds a search from the typed text and redirects to the
' LDAP or the database contact page. SaveDirtyData must run before Response.Redirect, because the
' redirect ends the handler and unsaved form values would otherwise be lost.
Imports System.Web.UI.WebControls

Imports ADODB

Partial Public Class Requisition
    Inherits System.Web.UI.Page

    Private Sub AddressLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddressLookup.Click

        ' Errors are trapped only when Tracing is exactly "False"; any error then jumps to
        ' Err_Handler and the Sub returns silently, keeping whatever session changes were already
        ' made. With any other Tracing value no handler is set and the error surfaces.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Apostrophes in the login ID are doubled before the check. A user without Read on Contact
        ' gets a client-side message box, and session and the form data are left untouched.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ' The message is read from Application state under a key made of the session language
            ' followed by the English sentence. If no entry exists for that key, the MsgBox shows
            ' empty text.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Must run before the session reset and redirect below so that the typed requisition
        ' values are still in session when the user comes back.
        SaveDirtyData()

        ' Remove the current search criteria
        Session.Remove("ContactSearchCriteria")
        ' Remove the record lock id
        Session.Remove("RecordLockContactID")
        ' Clear highlighted row.(It is session variable)
        Session.Remove("HighlightedContactDatagridID")
        ' Clear the DataGridItem CurrentPageIndex
        Session.Remove("ContactPageIndex")
        ' These flags tell the contact page how it was reached. ContactDatagridType is the string
        ' "Contact", ContactRedirect is the string "True", but ContactInitialLoad is the Boolean
        ' False, so readers must compare each with the matching type.
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)

        If Session("ContactViaLDAP") = "Enabled" Then
          Session.Remove("LDAPContactSearchCriteria")
          ' Backslash is escaped first so that the backslashes added by the later replacements are
          ' not escaped a second time. The trailing * makes a prefix match. For example, "12 Main
          ' (rear)" becomes "(& (postalAddress=12 Main \28rear\29*) )".
          Session.Add("LDAPContactSearchCriteria", "(& (postalAddress=" & Replace(Replace(Replace(Replace(Address.Text, "\", "\5c"), "*", "\2a"), "(", "\28"), ")", "\29") & "*) )")
          Response.Redirect("LDAPContact.aspx")
        Else
          ' The text is wrapped in % on both sides, so it matches anywhere in the street address.
          ' Quotes are doubled, so "O'Brien" becomes StreetAddress Like '%O''Brien%'. The key was
          ' removed above, so this Add starts from an empty value.
          Session.Add("ContactSearchCriteria", "StreetAddress Like '%" & Replace(Address.Text, "'", "''") & "%'")
          Response.Redirect("Contact.aspx")
        End If

        ' Keeps the normal path from falling into the empty error label.
        Exit Sub
Err_Handler:
    End Sub


    ''' <summary>
    ''' Mirrors AddressLookup_Click step for step, except that it searches on the City text: the
    ''' LDAP attribute is l and the SQL column is City.
    ''' </summary>
    Private Sub CityLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CityLookup.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SaveDirtyData()

        ' Remove the current search criteria
        Session.Remove("ContactSearchCriteria")
        ' Remove the record lock id
        Session.Remove("RecordLockContactID")
        ' Clear highlighted row.(It is session variable)
        Session.Remove("HighlightedContactDatagridID")
        ' Clear the DataGridItem CurrentPageIndex
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)

        If Session("ContactViaLDAP") = "Enabled" Then
          Session.Remove("LDAPContactSearchCriteria")
          ' Uses the same escaping order as the address filter. For example, "St*Paul" becomes "(&
          ' (l=St\2aPaul*) )", which matches cities that start with the literal text "St*Paul".
          Session.Add("LDAPContactSearchCriteria", "(& (l=" & Replace(Replace(Replace(Replace(City.Text, "\", "\5c"), "*", "\2a"), "(", "\28"), ")", "\29") & "*) )")
          Response.Redirect("LDAPContact.aspx")
        Else
          ' Matches the typed city anywhere in the column, with single quotes doubled.
          Session.Add("ContactSearchCriteria", "City Like '%" & Replace(City.Text, "'", "''") & "%'")
          Response.Redirect("Contact.aspx")
        End If

        Exit Sub
Err_Handler:
    End Sub


    ''' <summary>
    ''' Copies each control into a session key made of "Requisition" and a field name. List controls
    ''' store SelectedItem.Text, the visible text rather than the item value. Text fields store
    ''' their Text. A control with no selection or Nothing text is skipped, so its key keeps the
    ''' value from an earlier save.
    ''' </summary>
    Sub SaveDirtyData()

        ' Uses the same Tracing gate as the handlers. When errors are trapped, a failure on one
        ' control stops the copying there, and the caller goes on to redirect without knowing.
        ' Keys before the failure are updated and later keys stay stale.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' The contact list's displayed text is stored, not its value, so code that reads
        ' RequisitionContactID gets that text.
        If Not IsNothing(ContactID.SelectedItem) Then
            Session.Remove("RequisitionContactID")
            Session.Add("RequisitionContactID", ContactID.SelectedItem.Text)
        End If
        If Not IsNothing(FirstName.Text) Then
            Session.Remove("RequisitionFirstName")
            Session.Add("RequisitionFirstName", FirstName.Text)
        End If
        If Not IsNothing(LastName.Text) Then
            Session.Remove("RequisitionLastName")
            Session.Add("RequisitionLastName", LastName.Text)
        End If
        If Not IsNothing(Phone.Text) Then
            Session.Remove("RequisitionPhone")
            Session.Add("RequisitionPhone", Phone.Text)
        End If
        If Not IsNothing(EMail.Text) Then
            Session.Remove("RequisitionEMail")
            Session.Add("RequisitionEMail", EMail.Text)
        End If

        ' The key is RequisitionCompany, not the control's name, so key names cannot be derived
        ' from control names.
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            Session.Remove("RequisitionCompany")
            Session.Add("RequisitionCompany", CompanyDropDownList.SelectedItem.Text)
        End If
        If Not IsNothing(Address.Text) Then
            Session.Remove("RequisitionAddress")
            Session.Add("RequisitionAddress", Address.Text)
        End If
        If Not IsNothing(City.Text) Then
            Session.Remove("RequisitionCity")
            Session.Add("RequisitionCity", City.Text)
        End If
        If Not IsNothing(State.SelectedItem) Then
            Session.Remove("RequisitionState")
            Session.Add("RequisitionState", State.SelectedItem.Text)
        End If
        If Not IsNothing(Zip.Text) Then
            Session.Remove("RequisitionZip")
            Session.Add("RequisitionZip", Zip.Text)
        End If
        If Not IsNothing(Summary.Text) Then
            Session.Remove("RequisitionSummary")
            Session.Add("RequisitionSummary", Summary.Text)
        End If
        If Not IsNothing(Priority.SelectedItem) Then
            Session.Remove("RequisitionPriority")
            Session.Add("RequisitionPriority", Priority.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("RequisitionStatus")
            Session.Add("RequisitionStatus", Status.SelectedItem.Text)
        End If
        If Not IsNothing(SLA.SelectedItem) Then
            Session.Remove("RequisitionSLA")
            Session.Add("RequisitionSLA", SLA.SelectedItem.Text)
        End If
        If Not IsNothing(Product.SelectedItem) Then
            Session.Remove("RequisitionProduct")
            Session.Add("RequisitionProduct", Product.SelectedItem.Text)
        End If
        If Not IsNothing(Version.SelectedItem) Then
            Session.Remove("RequisitionVersion")
            Session.Add("RequisitionVersion", Version.SelectedItem.Text)
        End If
        If Not IsNothing(Platform.SelectedItem) Then
            Session.Remove("RequisitionPlatform")
            Session.Add("RequisitionPlatform", Platform.SelectedItem.Text)
        End If
        If Not IsNothing(Database.SelectedItem) Then
            Session.Remove("RequisitionDatabase")
            Session.Add("RequisitionDatabase", Database.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            Session.Remove("RequisitionAssignedToGroup")
            Session.Add("RequisitionAssignedToGroup", AssignedToGroup.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedTo.SelectedItem) Then
            Session.Remove("RequisitionAssignedTo")
            Session.Add("RequisitionAssignedTo", AssignedTo.SelectedItem.Text)
        End If
        ' The key is written RequisitionAssigneddate, with a lowercase d. Code that reads it back
        ' must use that exact spelling.
        If Not IsNothing(AssignedDate.Text) Then
            Session.Remove("RequisitionAssigneddate")
            Session.Add("RequisitionAssigneddate", AssignedDate.Text)
        End If
        If Not IsNothing(ServiceType.SelectedItem) Then
            Session.Remove("RequisitionServiceType")
            Session.Add("RequisitionServiceType", ServiceType.SelectedItem.Text)
        End If

        ' The organisational fields below follow the same rule: selected text only, and skipped
        ' when nothing is selected.
        If Not IsNothing(BusinessUnit.SelectedItem) Then
            Session.Remove("RequisitionBusinessUnit")
            Session.Add("RequisitionBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If
        ' As with the company list, the key drops the DropDownList suffix and becomes
        ' RequisitionSite.
        If Not IsNothing(SiteDropDownList.SelectedItem) Then
            Session.Remove("RequisitionSite")
            Session.Add("RequisitionSite", SiteDropDownList.SelectedItem.Text)
        End If
        If Not IsNothing(Organization.SelectedItem) Then
            Session.Remove("RequisitionOrganization")
            Session.Add("RequisitionOrganization", Organization.SelectedItem.Text)
        End If
        If Not IsNothing(Department.SelectedItem) Then
            Session.Remove("RequisitionDepartment")
            Session.Add("RequisitionDepartment", Department.SelectedItem.Text)
        End If
        If Not IsNothing(Impact.SelectedItem) Then
            Session.Remove("RequisitionImpact")
            Session.Add("RequisitionImpact", Impact.SelectedItem.Text)
        End If

        If Not IsNothing(Urgency.SelectedItem) Then
            Session.Remove("RequisitionUrgency")
            Session.Add("RequisitionUrgency", Urgency.SelectedItem.Text)
        End If
        If Not IsNothing(Manager.SelectedItem) Then
            Session.Remove("RequisitionManager")
            Session.Add("RequisitionManager", Manager.SelectedItem.Text)
        End If
        If Not IsNothing(VendorSLA.SelectedItem) Then
            Session.Remove("RequisitionVendorSLA")
            Session.Add("RequisitionVendorSLA", VendorSLA.SelectedItem.Text)
        End If
        ' Vendor fields are plain text and are copied as typed, with no format check.
        If Not IsNothing(VendorContact.Text) Then
            Session.Remove("RequisitionVendorContact")
            Session.Add("RequisitionVendorContact", VendorContact.Text)
        End If
        If Not IsNothing(VendorName.Text) Then
            Session.Remove("RequisitionVendorName")
            Session.Add("RequisitionVendorName", VendorName.Text)
        End If
        If Not IsNothing(Duration.Text) Then
            Session.Remove("RequisitionDuration")
            Session.Add("RequisitionDuration", Duration.Text)
        End If
        If Not IsNothing(Sequence.Text) Then
            Session.Remove("RequisitionSequence")
            Session.Add("RequisitionSequence", Sequence.Text)
        End If
        If Not IsNothing(VendorEmail.Text) Then
            Session.Remove("RequisitionVendorEmail")
            Session.Add("RequisitionVendorEmail", VendorEmail.Text)
        End If
        If Not IsNothing(Ticket.Text) Then
            Session.Remove("RequisitionTicket")
            Session.Add("RequisitionTicket", Ticket.Text)
        End If
        If Not IsNothing(VendorPhone.Text) Then
            Session.Remove("RequisitionVendorPhone")
            Session.Add("RequisitionVendorPhone", VendorPhone.Text)
        End If
        ' Date fields are stored as their displayed strings without parsing, so the value comes
        ' back in whatever format was shown on the form.
        If Not IsNothing(CreateDate.Text) Then
            Session.Remove("RequisitionCreateDate")
            Session.Add("RequisitionCreateDate", CreateDate.Text)
        End If
        If Not IsNothing(CompletionDate.Text) Then
            Session.Remove("RequisitionCompletionDate")
            Session.Add("RequisitionCompletionDate", CompletionDate.Text)
        End If
        ' Audit fields such as LastModifiedBy and Submitter are captured too, so every value shown
        ' on the form is carried across the lookup.
        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("RequisitionLastModifiedBy")
            Session.Add("RequisitionLastModifiedBy", LastModifiedBy.Text)
        End If
        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("RequisitionLastModifiedDate")
            Session.Add("RequisitionLastModifiedDate", LastModifiedDate.Text)
        End If
        If Not IsNothing(Submitter.Text) Then
            Session.Remove("RequisitionSubmitter")
            Session.Add("RequisitionSubmitter", Submitter.Text)
        End If

        ' Keeps the normal path from falling into the empty error label.
        Exit Sub
Err_Handler:
    End Sub

End Class
