Imports System.Data.SqlClient
Imports System.data
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports System.drawing

Partial Public Class BusinessUnit
   Inherits System.Web.UI.Page

   Private Sub Organization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.Click

      ' The error handler is installed only when Tracing is exactly "False". If it is missing or
      ' holds any other value, errors propagate so they show in the trace. Otherwise any error
      ' silently ends the sub.
      If Session("Tracing") = "False" Then
         On Error GoTo ErrorHandler
      Else
         'If turned on, display page and error and sub information in the trace
      End If

      'Save Data
      SaveDirtyData()

      ' load Organization.aspx page
      Response.Redirect("Organization.aspx")

ErrorHandler:
   End Sub

   Private Sub Department_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Department.Click

      If Session("Tracing") = "False" Then
         On Error GoTo ErrorHandler
      Else
         'If turned on, display page and error and sub information in the trace
      End If

      'Save Data
      SaveDirtyData()

      ' load Department.aspx page
      Response.Redirect("Department.aspx")

ErrorHandler:

   End Sub

   ''' <summary>
   ''' This opens Contact.aspx with no search criteria or record lock, unlike ContactLookUp_Click.
   ''' </summary>
   Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

      If Session("Tracing") = "False" Then
         On Error GoTo ErrorHandler
      Else
         'If turned on, display page and error and sub information in the trace
      End If

      'Save Data
      SaveDirtyData()

      ' load Contact.aspx page
      Response.Redirect("Contact.aspx")

ErrorHandler:

   End Sub

   Private Sub CompanyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyButton.Click

      If Session("Tracing") = "False" Then
         On Error GoTo ErrorHandler
      Else
         'If turned on, display page and error and sub information in the trace
      End If

      'Save Data
      SaveDirtyData()

      ' load Company.aspx page
      Response.Redirect("Company.aspx")

ErrorHandler:
   End Sub

   Private Sub CompanyLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyLookUp.Click

      Dim CompanyID As Long

      If Session("Tracing") = "False" Then
         On Error GoTo ErrorHandler
      Else
         'If turned on, display page and error and sub information in the trace
      End If

      'Save Data
      SaveDirtyData()

      ' Trim treats a blank or all-space item as no selection. If SelectedItem is Nothing, this
      ' line throws, and the handler is skipped unless On Error is active.
      If Trim(CompanyDropDown.SelectedItem.Text) <> "" Then


         ' The conversion to Long throws if the item's value is not numeric. Under On Error that
         ' jumps to ErrorHandler, so the redirect below never happens.
         CompanyID = CType(CompanyDropDown.SelectedItem.Value, Long)

         'Build and save search string as session variables
         Session.Remove("CompanySearchCriteria")
         ' The criterion is built from a Long, so only digits reach the string. For example,
         ' CompanyID 42 gives "CompanyID = 42".
         Session.Add("CompanySearchCriteria", "CompanyID = " & CompanyID)

         'Capture Record Lock Info using Session variables
         Session.Remove("RecordLockCompanyID")
         Session.Add("RecordLockCompanyID", CompanyID)

         'Capture the page that redirected to Company
         Session.Remove("CompanyRedirect")
         ' Only the company lookup sets CompanyRedirect. The site, organization and department
         ' lookups write no matching flag.
         Session.Add("CompanyRedirect", "True")

      End If

      ' The InitialLoad flag is set to False whether or not a company was selected. This is the
      ' only value the lookup writes when the dropdown is blank.
      Session.Remove("CompanyInitialLoad")
      Session.Add("CompanyInitialLoad", False)

      'redirect to Company form
      Response.Redirect("Company.aspx")

ErrorHandler:
   End Sub

   Private Sub SiteLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteLookUp.Click

      Dim SiteID As Long

      If Session("Tracing") = "False" Then
         On Error GoTo ErrorHandler
      Else
         'If turned on, display page and error and sub information in the trace
      End If

      'Save Data
      SaveDirtyData()

      ' Only an item whose text is exactly one space counts as no selection here. Any other text,
      ' including an empty string, goes on to the Long conversion.
      If SiteDropDown.SelectedItem.Text <> " " Then

         SiteID = CType(SiteDropDown.SelectedItem.Value, Long)

         'Build and save search string as session variables
         Session.Remove("SiteSearchCriteria")
         Session.Add("SiteSearchCriteria", "SiteID = " & SiteID)

         'Capture Record Lock Info using Session variables
         Session.Remove("RecordLockSiteID")
         Session.Add("RecordLockSiteID", SiteID)
      End If

      ' The InitialLoad flag is set to False whether or not a site was selected.
      Session.Remove("SiteInitialLoad")
      Session.Add("SiteInitialLoad", False)

      Response.Redirect("Site.aspx")

ErrorHandler:
   End Sub

   Private Sub OrganizationLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrganizationLookUp.Click

      Dim OrganizationID As Long

      If Session("Tracing") = "False" Then
         On Error GoTo ErrorHandler
      Else
         'If turned on, display page and error and sub information in the trace
      End If

      'Save Data
      SaveDirtyData()

      ' As with the site list, only text that is exactly one space skips the criteria and
      ' record-lock keys.
      If OrganizationDropDown.SelectedItem.Text <> " " Then

         OrganizationID = CType(OrganizationDropDown.SelectedItem.Value, Long)

         'Build and save search string as session variables
         Session.Remove("OrganizationSearchCriteria")
         Session.Add("OrganizationSearchCriteria", "OrganizationID = " & OrganizationID)

         'Capture Record Lock Info using Session variables
         Session.Remove("RecordLockOrganizationID")
         Session.Add("RecordLockOrganizationID", OrganizationID)

      End If

      ' The InitialLoad flag is set to False whether or not an organization was selected.
      Session.Remove("OrganizationInitialLoad")
      Session.Add("OrganizationInitialLoad", False)

      'redirect to Organization form
      Response.Redirect("Organization.aspx")

ErrorHandler:
   End Sub

   Private Sub DepartmentLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DepartmentLookUp.Click

      Dim DepartmentID As Long

      If Session("Tracing") = "False" Then
         On Error GoTo ErrorHandler
      Else
         'If turned on, display page and error and sub information in the trace
      End If

      'Save Data
      SaveDirtyData()

      ' As with the site list, only text that is exactly one space skips the criteria and
      ' record-lock keys.
      If DepartmentDropDown.SelectedItem.Text <> " " Then

         DepartmentID = CType(DepartmentDropDown.SelectedItem.Value, Long)

         'Build and save search string as session variables
         Session.Remove("DepartmentSearchCriteria")
         Session.Add("DepartmentSearchCriteria", "DepartmentID = " & DepartmentID)

         'Capture Record Lock Info using Session variables
         Session.Remove("RecordLockDepartmentID")
         Session.Add("RecordLockDepartmentID", DepartmentID)

      End If

      ' The InitialLoad flag is set to False whether or not a department was selected.
      Session.Remove("DepartmentInitialLoad")
      Session.Add("DepartmentInitialLoad", False)

      'redirect to Department form
      Response.Redirect("Department.aspx")

ErrorHandler:
   End Sub

   Private Sub ContactLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactLookUp.Click

      If Session("Tracing") = "False" Then
         On Error GoTo ErrorHandler
      Else
         'If turned on, display page and error and sub information in the trace
      End If

      'Save Data
      SaveDirtyData()

      ' SelectedItem is Nothing when the contact list has no items, so no contact criteria or
      ' record lock is written.
      If IsNothing(ContactDropDown.SelectedItem) Then
         'Do nothing
      Else
         ' A blank value skips the criteria and record lock but still redirects. The redirect then
         ' goes to Contact.aspx, or to LDAPContact.aspx with criteria from the item's text.
         If Trim(ContactDropDown.SelectedItem.Value) <> "" Then

            'Remove the session variables if they still exist for Highlighted Datagrid ID
            Session.Remove("HighlightedContactDatagridID")

            'Remove the session variables if they still exist for Contact Page Index
            Session.Remove("ContactPageIndex")

            'Remove the session variables if they still exist for Contact Datagrid Type
            Session.Remove("ContactDatagridType")

            'Add Session variable for the datagrid type
            Session.Add("ContactDatagridType", "Contact")

            'Build and save search string as session variables
            Session.Remove("ContactSearchCriteria")
            ' Single quotes are doubled so the value stays inside its quoted literal. For example,
            ' O'Neil is stored as ContactID = 'O''Neil'.
            Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(ContactDropDown.SelectedItem.Value, "'", "''") & "'")

            'Capture the page that redirected to Contact
            Session.Remove("ContactRedirect")
            ' This flag is written only when a contact value is present.
            Session.Add("ContactRedirect", "True")

            Dim admin As Object
            Dim AdminRS As New ADODB.Recordset

            admin = CreateObject("EasyAccess.biz")
            ' The same quoted criterion is passed to the lookup, with the session's login type,
            ' login ID and session ID. Only the Contact_ID field of the first returned row is
            ' used.
            AdminRS = admin.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(ContactDropDown.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' RecordLockContactID is replaced only when a row is found. With no match, any earlier
            ' value in the session is left as it was.
            If Not AdminRS.EOF Then
               AdminRS.MoveFirst()

               'Remove the session variables if they still exist
               Session.Remove("RecordLockContactID")
               Session.Add("RecordLockContactID", AdminRS.Fields("Contact_ID").Value)
            End If
            ' The recordset is closed on the success path only. An error before this line jumps
            ' straight to ErrorHandler.
            AdminRS.Close()
            admin = Nothing

         End If
      End If

      If Session("ContactViaLDAP") = "Enabled" Then
         'Remove the session variables if they still exist for the Contact Search Criteria
         '  (criteria will change based upon the Contact dropdown selection)
         Session.Remove("LDAPContactSearchCriteria")

         If Not (IsNothing(ContactDropDown.SelectedItem)) Then
            ' The item's display text is escaped, then a bare asterisk is appended as a wildcard,
            ' so the directory search is a prefix match. For example, "smith" gives
            ' "(sAMAccountName=smith*) " and "a*b" gives "(sAMAccountName=a\2ab*) ". This search
            ' uses the item's Text, while the database search above uses its Value.
            Session.Add("LDAPContactSearchCriteria", "(sAMAccountName=" & EscapeLdapFilterValue(ContactDropDown.SelectedItem.Text) & "*) ")
         End If

         ' Both branches end the request, so ErrorHandler is reached only after an error.
         Response.Redirect("LDAPContact.aspx")
      Else
         Response.Redirect("Contact.aspx")

      End If

ErrorHandler:

   End Sub

   'Save dirty form data using a subroutine
   Public Sub SaveDirtyData()

      If Session("Tracing") = "False" Then
         On Error GoTo ErrorHandler
      Else
         'If turned on, display page and error and sub information in the trace
      End If

      'Use session variables to save dirty data across postback on this form
      If Not (IsNothing(DBID.Text)) Then
         Session.Remove("BusinessUnitDBID")
         Session.Add("BusinessUnitDBID", DBID.Text)
      End If

      If Not (IsNothing(Name.Text)) Then
         Session.Remove("BusinessUnitBusinessUnitName")
         Session.Add("BusinessUnitBusinessUnitName", Name.Text)
      End If

      ' For company, organization, site and department, the display text and the value are kept
      ' under separate keys. The contact list keeps its text only.
      If Not (IsNothing(CompanyDropDown.SelectedItem)) Then
         Session.Remove("BusinessUnitCompanyDropDownName")
         Session.Add("BusinessUnitCompanyDropDownName", CompanyDropDown.SelectedItem.Text)
      End If

      If Not (IsNothing(CompanyDropDown.SelectedItem)) Then
         Session.Remove("BusinessUnitCompanyDropDownID")
         Session.Add("BusinessUnitCompanyDropDownID", CompanyDropDown.SelectedItem.Value)
      End If

      If Not (IsNothing(OrganizationDropDown.SelectedItem)) Then
         Session.Remove("BusinessUnitOrganizationsDropDownName")
         Session.Add("BusinessUnitOrganizationsDropDownName", OrganizationDropDown.SelectedItem.Text)
      End If

      If Not (IsNothing(OrganizationDropDown.SelectedItem)) Then
         Session.Remove("BusinessUnitOrganizationsDropDownID")
         Session.Add("BusinessUnitOrganizationsDropDownID", OrganizationDropDown.SelectedItem.Value)
      End If

      If Not (IsNothing(SiteDropDown.SelectedItem)) Then
         Session.Remove("BusinessUnitSitesDropDownName")
         Session.Add("BusinessUnitSitesDropDownName", SiteDropDown.SelectedItem.Text)
      End If

      If Not (IsNothing(SiteDropDown.SelectedItem)) Then
         Session.Remove("BusinessUnitSitesDropDownID")
         Session.Add("BusinessUnitSitesDropDownID", SiteDropDown.SelectedItem.Value)
      End If

      If Not (IsNothing(DepartmentDropDown.SelectedItem)) Then
         Session.Remove("BusinessUnitDepartmentDropDownName")
         Session.Add("BusinessUnitDepartmentDropDownName", DepartmentDropDown.SelectedItem.Text)
      End If

      If Not (IsNothing(DepartmentDropDown.SelectedItem)) Then
         Session.Remove("BusinessUnitDepartmentDropDownID")
         Session.Add("BusinessUnitDepartmentDropDownID", DepartmentDropDown.SelectedItem.Value)
      End If

      If Not (IsNothing(ContactDropDown.SelectedItem)) Then
         Session.Remove("BusinessUnitContactDropDown")
         Session.Add("BusinessUnitContactDropDown", ContactDropDown.SelectedItem.Text)
      End If

      If Not (IsNothing(Address.Text)) Then
         Session.Remove("BusinessUnitAddress")
         Session.Add("BusinessUnitAddress", Address.Text)
      End If

      If Not (IsNothing(City.Text)) Then
         Session.Remove("BusinessUnitCity")
         Session.Add("BusinessUnitCity", City.Text)
      End If

      ' State, Status, Category, Connectivity, SLA, AttributesList and ValuesList are stored by
      ' display text, not by value. Restoring them means matching on text.
      If Not (IsNothing(State.SelectedItem)) Then
         Session.Remove("BusinessUnitState")
         Session.Add("BusinessUnitState", State.SelectedItem.Text)
      End If

      If Not (IsNothing(Country.Text)) Then
         Session.Remove("BusinessUnitCountry")
         Session.Add("BusinessUnitCountry", Country.Text)
      End If

      If Not (IsNothing(Zip.Text)) Then
         Session.Remove("BusinessUnitZip")
         Session.Add("BusinessUnitZip", Zip.Text)
      End If

      If Not (IsNothing(Phone.Text)) Then
         Session.Remove("BusinessUnitPhone")
         Session.Add("BusinessUnitPhone", Phone.Text)
      End If

      If Not (IsNothing(Fax.Text)) Then
         Session.Remove("BusinessUnitFax")
         Session.Add("BusinessUnitFax", Fax.Text)
      End If

      If Not (IsNothing(Website.Text)) Then
         Session.Remove("BusinessUnitWebsite")
         Session.Add("BusinessUnitWebsite", Website.Text)
      End If

      If Not (IsNothing(Vendor.Text)) Then
         Session.Remove("BusinessUnitVendor")
         Session.Add("BusinessUnitVendor", Vendor.Text)
      End If

      If Not (IsNothing(Status.SelectedItem)) Then
         Session.Remove("BusinessUnitStatus")
         Session.Add("BusinessUnitStatus", Status.SelectedItem.Text)
      End If

      If Not (IsNothing(Category.SelectedItem)) Then
         Session.Remove("BusinessUnitCategory")
         Session.Add("BusinessUnitCategory", Category.SelectedItem.Text)
      End If

      If Not (IsNothing(Connectivity.SelectedItem)) Then
         Session.Remove("BusinessUnitConnectivity")
         Session.Add("BusinessUnitConnectivity", Connectivity.SelectedItem.Text)
      End If

      If Not (IsNothing(SLA.SelectedItem)) Then
         Session.Remove("BusinessUnitSLA")
         Session.Add("BusinessUnitSLA", SLA.SelectedItem.Text)
      End If

      If Not (IsNothing(Comment.Text)) Then
         Session.Remove("BusinessUnitComment")
         Session.Add("BusinessUnitComment", Comment.Text)
      End If

      If Not (IsNothing(StartDate.Text)) Then
         Session.Remove("BusinessUnitStartDate")
         Session.Add("BusinessUnitStartDate", StartDate.Text)
      End If

      If Not (IsNothing(EndDate.Text)) Then
         Session.Remove("BusinessUnitEndDate")
         Session.Add("BusinessUnitEndDate", EndDate.Text)
      End If

      If Not (IsNothing(ExpiryDate.Text)) Then
         Session.Remove("BusinessUnitExpiryDate")
         Session.Add("BusinessUnitExpiryDate", ExpiryDate.Text)
      End If

      If Not (IsNothing(RenewalDate.Text)) Then
         Session.Remove("BusinessUnitRenewalDate")
         Session.Add("BusinessUnitRenewalDate", RenewalDate.Text)
      End If

      If Not (IsNothing(JournalEntry.Text)) Then
         Session.Remove("BusinessUnitJournalEntry")
         Session.Add("BusinessUnitJournalEntry", JournalEntry.Text)
      End If

      If Not (IsNothing(AttributesList.SelectedItem)) Then
         Session.Remove("BusinessUnitAttributesList")
         Session.Add("BusinessUnitAttributesList", AttributesList.SelectedItem.Text)
      End If

      If Not (IsNothing(ValuesList.SelectedItem)) Then
         Session.Remove("BusinessUnitValuesList")
         Session.Add("BusinessUnitValuesList", ValuesList.SelectedItem.Text)
      End If

      If Not (IsNothing(AttributeValue.Text)) Then
         Session.Remove("BusinessUnitAttributeValue")
         Session.Add("BusinessUnitAttributeValue", AttributeValue.Text)
      End If

      If Not (IsNothing(Attribute.Text)) Then
         Session.Remove("BusinessUnitAttribute")
         Session.Add("BusinessUnitAttribute", Attribute.Text)
      End If

ErrorHandler:

   End Sub

   ''' <summary>
   ''' Only keys with the BusinessUnit prefix are removed here. Search criteria, record locks,
   ''' InitialLoad and redirect flags set by the lookups stay in the session.
   ''' </summary>
   Public Sub ClearDirtyData()
      If Session("Tracing") = "False" Then
         On Error GoTo ErrorHandler
      Else
         'If turned on, display page and error and sub information in the trace
      End If

      'Remove session variables for Attribute
      Session.Remove("BusinessUnitAttribute")

      'Remove session variables for Value List
      Session.Remove("BusinessUnitValuesList")

      'Remove session variables for Attributes List
      Session.Remove("BusinessUnitAttributesList")

      'Remove session variables for Attribute Value
      Session.Remove("BusinessUnitAttributeValue")

      'Remove session variables for Journal Entry
      Session.Remove("BusinessUnitJournalEntry")

      'Remove the session variables if they still exist for Business Unit DBID
      Session.Remove("BusinessUnitDBID")

      'Remove the session variables if they still exist for Business Unit Name
      Session.Remove("BusinessUnitName")

      'Remove the session variables if they still exist for Business Units' Company Dropdown Name
      Session.Remove("BusinessUnitCompanyDropDownName")

      'Remove the session variables if they still exist for Business Units' Company Dropdown ID 
      Session.Remove("BusinessUnitCompanyDropDownID")

      'Remove the session variables if they still exist for Business Unit Name
      Session.Remove("BusinessUnitBusinessUnitName")

      'Remove the session variables if they still exist for Business Units' Organization/Customer Dropdown Name
      Session.Remove("BusinessUnitOrganizationsDropDownName")

      'Remove the session variables if they still exist for Business Units' Organization/Customer Dropdown ID
      Session.Remove("BusinessUnitOrganizationsDropDownID")

      'Remove the session variables if they still exist for Business Units' Site Dropdown Name
      Session.Remove("BusinessUnitSitesDropDownName")

      'Remove the session variables if they still exist for Business Units' Site Dropdown ID
      Session.Remove("BusinessUnitSitesDropDownID")

      'Remove the session variables if they still exist for Business Units' Contact Dropdown
      Session.Remove("BusinessUnitContactDropDown")

      'Remove the session variables if they still exist for Business Units' Department Dropdown Name
      Session.Remove("BusinessUnitDepartmentDropDownName")

      'Remove the session variables if they still exist for Business Units' Department Dropdown ID
      Session.Remove("BusinessUnitDepartmentDropDownID")

      'Remove the session variables if they still exist for Business Units' Address
      Session.Remove("BusinessUnitAddress")

      'Remove the session variables if they still exist for Business Units' City
      Session.Remove("BusinessUnitCity")

      'Remove the session variables if they still exist for Business Units' State
      Session.Remove("BusinessUnitState")

      'Remove the session variables if they still exist for Business Units' Country
      Session.Remove("BusinessUnitCountry")

      'Remove the session variables if they still exist for Business Units' Zip
      Session.Remove("BusinessUnitZip")

      'Remove the session variables if they still exist for Business Units' Phone
      Session.Remove("BusinessUnitPhone")

      'Remove the session variables if they still exist for Business Units' Fax
      Session.Remove("BusinessUnitFax")

      'Remove the session variables if they still exist for Business Units' Website
      Session.Remove("BusinessUnitWebsite")

      'Remove the session variables if they still exist for Business Units' Vendor/Supplier
      Session.Remove("BusinessUnitVendor")

      'Remove the session variables if they still exist for Business Units' Status
      Session.Remove("BusinessUnitStatus")

      'Remove the session variables if they still exist for Business Units' Category
      Session.Remove("BusinessUnitCategory")

      'Remove the session variables if they still exist for Business Units' Connectivity
      Session.Remove("BusinessUnitConnectivity")

      'Remove the session variables if they still exist for Business Units' SLA
      Session.Remove("BusinessUnitSLA")

      'Remove the session variables if they still exist for Business Units' Comment
      Session.Remove("BusinessUnitComment")

      'Remove the session variables if they still exist for Business Units' Start Date
      Session.Remove("BusinessUnitStartDate")

      'Remove the session variables if they still exist for Business Units End Date
      Session.Remove("BusinessUnitEndDate")

      'Remove the session variables if they still exist for Business Units Expiry Date
      Session.Remove("BusinessUnitExpiryDate")

      'Remove the session variables if they still exist for Business Units Renewal Date
      Session.Remove("BusinessUnitRenewalDate")

ErrorHandler:
   End Sub

   'Escape a value for use inside an LDAP search filter (RFC 4515)
   Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
      ' A Nothing input yields an empty string, which leaves only the caller's trailing wildcard
      ' in the filter.
      If value Is Nothing Then
         Return String.Empty
      End If

      Dim sb As New System.Text.StringBuilder()
      ' Each character is mapped exactly once, so a backslash added by an escape is never escaped
      ' again and the order of the cases does not matter. For example, "a(b)*" becomes
      ' "a\28b\29\2a".
      For Each c As Char In value
         Select Case c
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


End Class
