' Code-behind handlers for a contact page, each of which first calls SaveDirtyData to copy the
' form's current field and dropdown values into session keys prefixed "Contact" and then redirects
' to another page. SelectContact_Click also copies the chosen contact into "SelectedContact" keys
' and sets the AddContactToIncident flag before returning to the incident page.
' CompanyLookup_Click asks a COM component for the selected company's ID and leaves it in session
' for Company.aspx. ClearDirtyData removes the "Contact" keys that SaveDirtyData writes, along
' with a few others.
Imports System
Imports System.Configuration
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports ADODB

Partial Public Class Contact
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Hands the contact on the form to the incident page through session: an empty ContactID shows
    ''' a message and stays on the page, otherwise each SelectedContact key is refreshed and the
    ''' browser is redirected.
    ''' </summary>
    Private Sub SelectContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectContact.Click

        'Add Contact to Incident
        'If no contact is selected present user with error message
        'Else, make a Incident.Contact.Contactid and ticket.contact.first name, last name, e-mail, and  create SessionVariables for Saving to the IncidentLog Table

        If Session("Tracing") = "False" Then On Error GoTo ProcedureError
        ' Runs before the ContactID check, so the Contact keys are saved even when the handler
        ' stops early with the message.
        SaveDirtyData()

        'Add Company to Session
        If ContactID.Text = "" Then
            ' The message text comes from Application under a key made of the session language
            ' plus the English sentence, e.g. "French" gives "French Please select a Contact to
            ' Select for the Incident."; it is put into ErrorMessage as a VBScript MsgBox script
            ' titled with Session("MsgBoxTitle").
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Contact to Select for the Incident.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not ContactID.Text = "" Then
            ' Each key is removed and then added, so the stored value is always the current
            ' control value.
            Session.Remove("SelectedContactID")
            Session.Add("SelectedContactID", ContactID.Text)
            Session.Remove("SelectedContactFirstName")
            Session.Add("SelectedContactFirstName", FirstName.Text)
            Session.Remove("SelectedContactLastName")
            Session.Add("SelectedContactLastName", LastName.Text)
            Session.Remove("SelectedContactEMail")
            Session.Add("SelectedContactEMail", Email.Text)
            Session.Remove("SelectedContactAddress")
            Session.Add("SelectedContactAddress", Address.Text)
            Session.Remove("SelectedContactPhone")
            Session.Add("SelectedContactPhone", Phone.Text)
            Session.Remove("SelectedContactCity")
            Session.Add("SelectedContactCity", City.Text)
            Session.Remove("SelectedContactState")
            ' The dropdowns' SelectedItem is read directly here, so a list with no selection
            ' raises an error; with tracing off that jumps to ProcedureError, skipping the
            ' redirect and leaving only the keys set before it.
            Session.Add("SelectedContactState", State.SelectedItem.Text)
            Session.Remove("SelectedContactCompany")
            Session.Add("SelectedContactCompany", CompanyDropDown.SelectedItem.Text)
            Session.Remove("SelectedContactBusinessUnit")
            Session.Add("SelectedContactBusinessUnit", BusinessUnitDropdown.SelectedItem.Text)
            Session.Remove("SelectedContactSite")
            Session.Add("SelectedContactSite", SiteDropDown.SelectedItem.Text)
            Session.Remove("SelectedContactOrganization")
            Session.Add("SelectedContactOrganization", OrganizationDropDown.SelectedItem.Text)
            Session.Remove("SelectedContactDepartment")
            Session.Add("SelectedContactDepartment", DepartmentDropDown.SelectedItem.Text)
            Session.Remove("SelectedContactZip")
            Session.Add("SelectedContactZip", ZIP.Text)
        End If
        ' Set on every path that reaches here, that is whenever a contact ID was present.
        Session.Remove("AddContactToIncident")
        Session.Add("AddContactToIncident", True) 'Setting to handle IncidentCreationRedirect with Contact ID
        ' If Session("IncidentPage") is Nothing the redirect falls back to Incident.aspx.
        Response.Redirect(If(Session("IncidentPage"), "Incident.aspx"))

' Reached only through On Error when Session("Tracing") is "False"; it simply ends the handler, so
' an error shows nothing to the user.
ProcedureError:

    End Sub

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click

        'Redirect Back to Incident
        SaveDirtyData()
        ' Always returns to Incident.aspx and ignores Session("IncidentPage").
        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        'Redirect to ConsolePage
        SaveDirtyData()
        ' The target comes straight from Session("ConsolePage"), with no fallback if the key is
        ' missing.
        Response.Redirect(Session("ConsolePage"))

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        SaveDirtyData()
        ' Stores the string "True", not a Boolean, so readers must compare it as text.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        ' Both conditions are evaluated with Or; logins of type "Contact" or "LDAP-Contact" go to
        ' ContactSearch.aspx and every other type goes to Search.aspx.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Prepares session state for Company.aspx from the company dropdown and always redirects there
    ''' unless an error occurs while tracing is off.
    ''' </summary>
    Private Sub CompanyLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyLookup.Click

        'Check for Company Selection

        Dim EasyAccess As Object
        Dim CompanyRecordset As New ADODB.Recordset
        Dim CompanyID As Long
        Dim CompanyName As String

        If Session("Tracing") = "False" Then On Error GoTo ProcedureError
        SaveDirtyData()

        ' An item whose text is a single space counts as no company chosen; the lookup is then
        ' skipped but the redirect still happens.
        If Not CompanyDropDown.SelectedItem.Text = " " Then
            Session.Remove("CompanySearchCriteria")
            ' The criteria is a LIKE fragment built from the trimmed name with single quotes
            ' doubled, e.g. "O'Neil Co " becomes "CompanyName Like '%O''Neil Co%'".
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Trim(CompanyDropDown.SelectedItem.Text), "'", "''") & "%'")
            CompanyName = CompanyDropDown.SelectedItem.Text

            EasyAccess = CreateObject("EasyAccess.biz")
            ' Unlike the search criteria, this filter matches the untrimmed name exactly, and it
            ' passes the login type, login ID and session ID along with the query.
            CompanyRecordset = EasyAccess.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(CompanyName, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' When no row matches, RecordLockCompanyID and CompanyRedirect are left untouched, so
            ' values from an earlier lookup stay in session.
            If CompanyRecordset.EOF = False Then
                CompanyRecordset.MoveFirst()
                ' Only the first row's ID is used; if several companies share the name, the
                ' "CompanyName Asc" ordering decides which one that is.
                CompanyID = CompanyRecordset.Fields("CompanyID").Value
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", CompanyID)
                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")
            End If
            ' The recordset is closed whether or not a row was found.
            CompanyRecordset.Close()
            EasyAccess = Nothing
        End If

        ' Reset on every path, including when no company was selected.
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)
        Response.Redirect("Company.aspx")

' With tracing off, any error from the COM call or recordset ends the handler here without
' redirecting.
ProcedureError:

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'Redirect to Company Search Page

        SaveDirtyData()
        Response.Redirect("CompanySearch.aspx")
    End Sub

    Private Sub BusinessUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnit.Click
        'Go to BusinessUnit Page       
        SaveDirtyData()
        Response.Redirect("BusinessUnit.aspx")
    End Sub

    Private Sub Sites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sites.Click

        'Goto Sites Page        
        SaveDirtyData()
        Response.Redirect("Site.aspx")

    End Sub

    Private Sub Organization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.Click

        'Goto Organization Page
        SaveDirtyData()
        Response.Redirect("Organization.aspx")
    End Sub

    Private Sub Department_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Department.Click

        'Goto Department Page
        SaveDirtyData()
        Response.Redirect("Department.aspx")

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        'Goto Contact Page
        SaveDirtyData()
        Response.Redirect("Contact.aspx")


    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'Goto Commpany Associations Page
        SaveDirtyData()
        Response.Redirect("CompanyAssociations.aspx")
    End Sub

    ''' <summary>
    ''' Unlike CompanyLookup_Click, this leaves CompanyInitialLoad, RecordLockCompanyID and
    ''' CompanyRedirect as they are.
    ''' </summary>
    Private Sub CompanyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyButton.Click

        'Goto Company Page   
        SaveDirtyData()
        Response.Redirect("Company.aspx")

    End Sub

    ''' <summary>
    ''' Copies each form control into its own Contact session key so the values go along with every
    ''' redirect; On Error Resume Next means a control that fails to read skips only that one
    ''' assignment and the method never raises.
    ''' </summary>
    Public Sub SaveDirtyData()
        'This procedure saves unsaved contact data into session variables
        On Error Resume Next
        'Basic Tab
        If Not IsNothing(DBID.Text) Then
            Session.Remove("ContactDBID")
            Session.Add("ContactDBID", DBID.Text)
        End If
        If Not IsNothing(ContactID.Text) Then
            Session.Remove("ContactContactID")
            Session.Add("ContactContactID", ContactID.Text)
        End If
        If Not IsNothing(FirstName.Text) Then
            Session.Remove("ContactFirstName")
            Session.Add("ContactFirstName", FirstName.Text)
        End If
        If Not IsNothing(LastName.Text) Then
            Session.Remove("ContactLastName")
            Session.Add("ContactLastName", LastName.Text)
        End If

        'Details Tab
        If Not IsNothing(CompanyDropDown.SelectedItem) Then
            ' For each dropdown, both the display text and the value are saved under separate Name
            ' and ID keys; when nothing is selected, SelectedItem is Nothing and the previous
            ' session values are kept.
            Session.Remove("ContactCompanyDropDownName")
            Session.Add("ContactCompanyDropDownName", CompanyDropDown.SelectedItem.Text)
        End If
        If Not IsNothing(CompanyDropDown.SelectedItem) Then
            Session.Remove("ContactCompanyDropDownID")
            Session.Add("ContactCompanyDropDownID", CompanyDropDown.SelectedItem.Value)
        End If
        If Not IsNothing(SiteDropDown.SelectedItem) Then
            Session.Remove("ContactSiteDropDownName")
            Session.Add("ContactSiteDropDownName", SiteDropDown.SelectedItem.Text)
        End If
        If Not IsNothing(SiteDropDown.SelectedItem) Then
            Session.Remove("ContactSiteDropDownID")
            Session.Add("ContactSiteDropDownID", SiteDropDown.SelectedItem.Value)
        End If
        If Not IsNothing(BusinessUnitDropdown.SelectedItem) Then
            Session.Remove("ContactBusinessUnitDropDownName")
            Session.Add("ContactBusinessUnitDropDownName", BusinessUnitDropdown.SelectedItem.Text)
        End If
        If Not IsNothing(BusinessUnitDropdown.SelectedItem) Then
            Session.Remove("ContactBusinessUnitDropDownID")
            Session.Add("ContactBusinessUnitDropDownID", BusinessUnitDropdown.SelectedItem.Value)
        End If
        If Not IsNothing(OrganizationDropDown.SelectedItem) Then
            Session.Remove("ContactOrganizationDropDownName")
            Session.Add("ContactOrganizationDropDownName", OrganizationDropDown.SelectedItem.Text)
        End If
        If Not IsNothing(OrganizationDropDown.SelectedItem) Then
            Session.Remove("ContactOrganizationDropDownID")
            Session.Add("ContactOrganizationDropDownID", OrganizationDropDown.SelectedItem.Value)
        End If
        If Not IsNothing(DepartmentDropDown.SelectedItem) Then
            Session.Remove("ContactDepartmentDropDownName")
            Session.Add("ContactDepartmentDropDownName", DepartmentDropDown.SelectedItem.Text)
        End If
        If Not IsNothing(DepartmentDropDown.SelectedItem) Then
            Session.Remove("ContactDepartmentDropDownID")
            Session.Add("ContactDepartmentDropDownID", DepartmentDropDown.SelectedItem.Value)
        End If
        If Not IsNothing(Address.Text) Then
            Session.Remove("ContactAddress")
            Session.Add("ContactAddress", Address.Text)
        End If
        If Not IsNothing(City.Text) Then
            Session.Remove("ContactCity")
            Session.Add("ContactCity", City.Text)
        End If
        ' Only the state's display text is saved, not its value.
        If Not IsNothing(State.SelectedItem) Then
            Session.Remove("ContactState")
            Session.Add("ContactState", State.SelectedItem.Text)
        End If
        If Not IsNothing(Country.Text) Then
            Session.Remove("ContactCountry")
            Session.Add("ContactCountry", Country.Text)
        End If
        If Not IsNothing(ZIP.Text) Then
            Session.Remove("ContactZip")
            Session.Add("ContactZip", ZIP.Text)
        End If
        If Not IsNothing(Phone.Text) Then
            Session.Remove("ContactPhone")
            Session.Add("ContactPhone", Phone.Text)
        End If
        If Not IsNothing(Fax.Text) Then
            Session.Remove("ContactFax")
            Session.Add("ContactFax", Fax.Text)
        End If
        If Not IsNothing(Pager.Text) Then
            Session.Remove("ContactPager")
            Session.Add("ContactPager", Pager.Text)
        End If
        If Not IsNothing(Pager.Text) Then
            Session.Remove("ContactWebsite")
            Session.Add("ContactWebsite", Pager.Text)
        End If
        If Not IsNothing(Workstation.Text) Then
            Session.Remove("ContactWorkstation")
            Session.Add("ContactWorkstation", Workstation.Text)
        End If
        If Not IsNothing(Title.Text) Then
            Session.Remove("ContactTitle")
            Session.Add("ContactTitle", Title.Text)
        End If
        If Not IsNothing(Role.Text) Then
            Session.Remove("ContactRole")
            Session.Add("ContactRole", Role.Text)
        End If
        If Not IsNothing(Email.Text) Then
            Session.Remove("ContactEmail")
            Session.Add("ContactEmail", Email.Text)
        End If
        If Not IsNothing(Password.Text) Then
            Session.Remove("ContactPassword")
            Session.Add("ContactPassword", Password.Text)
        End If
        ' The DefaultLanguage selection's text is stored under the ContactSLA key, which
        ' ClearDirtyData also removes.
        If Not IsNothing(DefaultLanguage.SelectedItem) Then
            Session.Remove("ContactSLA")
            Session.Add("ContactSLA", DefaultLanguage.SelectedItem.Text)
        End If

        'Notes tab
        If Not IsNothing(Notes.Text) Then
            Session.Remove("ContactComment")
            Session.Add("ContactComment", Notes.Text)
        End If

        'Contract tab
        If Not IsNothing(StartDate.Text) Then
            ' The contract dates are saved as the raw text typed in, with no date parsing.
            Session.Remove("ContactStartDate")
            Session.Add("ContactStartDate", StartDate.Text)
        End If
        If Not IsNothing(EndDate.Text) Then
            Session.Remove("ContactEndDate")
            Session.Add("ContactEndDate", EndDate.Text)
        End If
        If Not IsNothing(ExpiryDate.Text) Then
            Session.Remove("ContactExpiryDate")
            Session.Add("ContactExpiryDate", ExpiryDate.Text)
        End If
        If Not IsNothing(RenewalDate.Text) Then
            Session.Remove("ContactRenewalDate")
            Session.Add("ContactRenewalDate", RenewalDate.Text)
        End If

    End Sub

    ''' <summary>
    ''' Removes the session keys kept by SaveDirtyData; removing a key that is not present does
    ''' nothing, so it can be called at any time.
    ''' </summary>
    Public Sub ClearDirtyData()
        'This procedure clears data when contacts are saved
        On Error Resume Next
        'Basic Tab
        Session.Remove("ContactDBID")
        Session.Remove("ContactContactID")
        Session.Remove("ContactFirstName")
        Session.Remove("ContactLastName")

        'Details Tab
        Session.Remove("ContactCompanyDropDownName")
        Session.Remove("ContactCompanyDropDownID")
        Session.Remove("ContactBusinessUnitDropDownName")
        Session.Remove("ContactBusinessUnitDropDownID")
        Session.Remove("ContactOrganizationDropDownName")
        Session.Remove("ContactOrganizationDropDownID")
        Session.Remove("ContactSiteDropDownName")
        Session.Remove("ContactSiteDropDownID")
        Session.Remove("ContactDepartmentDropDownName")
        Session.Remove("ContactDepartmentDropDownID")
        Session.Remove("ContactAddress")
        Session.Remove("ContactCity")
        Session.Remove("ContactState")
        Session.Remove("ContactCountry")
        Session.Remove("ContactZip")
        Session.Remove("ContactPhone")
        Session.Remove("ContactFax")
        Session.Remove("ContactPager")
        Session.Remove("ContactPassword")
        Session.Remove("ContactWebsite")
        ' ContactVendor, ContactStatus, ContactCategory and ContactConnectivity are cleared here
        ' although SaveDirtyData never writes them.
        Session.Remove("ContactVendor")
        Session.Remove("ContactStatus")
        Session.Remove("ContactCategory")
        Session.Remove("ContactConnectivity")
        Session.Remove("ContactSLA")
        'Notes tab
        Session.Remove("ContactComment")

        'Generic Questions
        Session.Remove("ContactTitle")
        Session.Remove("ContactRole")
        Session.Remove("ContactWorkstation")
        Session.Remove("ContactEmail")
        'Contract tab
        Session.Remove("ContactStartDate")
        Session.Remove("ContactEndDate")
        Session.Remove("ContactExpiryDate")
        ' The SelectedContact keys, AddContactToIncident and the company lookup keys are not
        ' cleared here, so they outlive a save.
        Session.Remove("ContactRenewalDate")
    End Sub

End Class
