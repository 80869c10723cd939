' Extends the Incident page with tooltip text and with event handlers that look up vendor
' contacts, fill the Manager field for an assigned agent, and send the user to the Company,
' Contact, Knowledgebase or Problem search pages. Lookups go through a late-bound business object
' created with CreateObject. Its EAGet call takes a table, a column list, a criteria string, a row
' limit, a sort order and the caller's login details, and returns a DataSet that is read from its
' first table. Handlers that leave the page call SaveDirtyData first. They then write search
' criteria and paging flags into Session keys for the target page to read after Response.Redirect.
' Error trapping is switched on only when Session("Tracing") is "False"; otherwise runtime errors
' propagate to ASP.NET.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Text.RegularExpressions
Imports AdminUtilities
Imports SearchUtilities
Imports Microsoft.Web.UI.WebControls
Imports FreeTextBoxControls

Partial Public Class Incident
    Inherits System.Web.UI.Page
    'Tooltip code starts here

    Public Sub LoadToolTip()
        ' Sets hover text on labels, fields and buttons only when the session language is exactly
        ' "English"; for any other value, including a missing one, controls keep whatever tooltip
        ' they already had.
        If Session("Language") = "English" Then
            IncidentID.ToolTip = "Current Incident ID"
            IncidentIDLabel.ToolTip = "Current IncidentID"
            PriorityLabel.ToolTip = "Please select a Priority"
            StatusLabel.ToolTip = "Please select a Status"
            CreateDate.ToolTip = "Please enter the Start Date for the Incident"
            SLA.ToolTip = "Please select an SLA for the Incident"
            ProductLabel.ToolTip = "Please select the Tier 1"
            VersionLabel.ToolTip = "Please select the Tier 2"
            Platformlabel.ToolTip = "Please select the Tier 3"
            DatabaseLabel.ToolTip = "Please select the Tier 4"
            AssignedDate.ToolTip = "Please enter the Assigned Date for the Incident to this Vendor"
            ServiceType.ToolTip = "Please select the Service Type for the Incident"
            Duration.ToolTip = "Duration is the difference between Start Date and Resolution Date according to Business Hours"
            Sequence.ToolTip = "Please enter the Sequence as a whole Number. Used for relating this Incident to a Project."
            ContactInformation.ToolTip = "Please enter information about the person requesting service"
            Summary.ToolTip = "Please enter the Summary of this Incident. Be brief and to the point, more information can be added in the Worklog."
            Resolution.ToolTip = "Please enter the Resolution of this Incident"
            AssignedToLabel.ToolTip = "Please select an Agent to assign to this Incident"
            AssignedToGroup.ToolTip = "Please select a Group to assign to this Incident"
            Submitter.ToolTip = "The person whom originally created the Incident"
            DeleteIncident.ToolTip = "Click here to delete the current Incident"
            StartNewIncident.ToolTip = "Click here to start a new Incident"
            SaveIncident.ToolTip = "Click here to save the Incident"
            Assign.ToolTip = "Please select the Group to Assign to this Incident"
            ContactID.ToolTip = "Please select a Contact"
            FirstName.ToolTip = "Please enter the First Name of the Contact"
            CompanyLabel.ToolTip = "Please select the Company for the Contact"
            LastName.ToolTip = "Please enter the Last Name of the Contact"
            Address.ToolTip = "Please enter the Address of the Contact"
            Phone.ToolTip = "Please enter the Phone Number of the Contact"
            City.ToolTip = "Please enter the City of the Contact"
            EMail.ToolTip = "Please enter the E-Mail of the Contact"
            State.ToolTip = "Please enter the State or Province of the Contact"
            Zip.ToolTip = "Please enter the Zip Code or Postal Code of the Contact"
            YesButton.ToolTip = "Click here to confirm you want to delete the current Incident"
            NoButton.ToolTip = "Click here to not delete the current Incident"
            IncidentButton.ToolTip = "Current page - Incident"
            SearchButton.ToolTip = "Click here to Search for Incidents"
            SummaryLabel.ToolTip = "Please enter an Incident Summary"
            ContactInformation.ToolTip = "Please enter the information about the person requesting this Incident"
            Resolution.ToolTip = "Information about what resolved the Incident"
            Assignmentlabel.ToolTip = "Information about whom is Assigned to the Incident"
            Categorizationlabel.ToolTip = "Information about how the Incident has been Categorized"
            IncidentDescriptionLabel.ToolTip = "Information describing this Incident"
            Priority.ToolTip = "Please select a Priority"
            CompanyDropDownList.ToolTip = "Please select a Company for this Incident"
            AssetsDropDownListLabel.ToolTip = "List of Assets owned by this Contact"
            CreateProblem.ToolTip = "Click here to create a Problem based on this Incident "
            RelateToProblem.ToolTip = "Click here to Relate this Incident to an existing Problem. Initial Problem Search is based on the Categorization."
            Vendor.ToolTip = "Please enter the name of the Vendor working on this problem."
            ManagerLabel.ToolTip = "The Manager of the Assigned To Agent."
            Manager.ToolTip = "The Manager of the Assigned To Agent."
            Button1.ToolTip = "Click here to search for Contacts with this ContactID"
            ContactIDLookup.ToolTip = "Click here to populate the ContactID drop down list with the Search results based on entered field values."
            FirstNameLookup.ToolTip = "Click here to search for Contacts with this First Name"
            LastNameLookup.ToolTip = "Click here to search for Contacts with this Last Name"
            PhoneLookup.ToolTip = "Click here to search for Contacts with this Phone Number"
            AddressLookup.ToolTip = "Click here to search for Contacts with this Address"
            CityLookup.ToolTip = "Click here to search for Contacts with this City"
            StateZipLookup.ToolTip = "Click here to search for Contacts with this Zip / Postal Code"
            CompanyLookup.ToolTip = "Click here to search for Contacts with this Company"
            BusinessUnitLookup.ToolTip = "Click here to search for Contacts with this Business Unit"
            OrganizationLookup.ToolTip = "Click here to search for Contacts with this Organization"
            SiteLookup.ToolTip = "Click here to search for Contacts with this Site"
            Department.ToolTip = "Click here to search for Contacts with this Department"
            AssetLookup.ToolTip = "Click here to search for Contacts with this Asset"
            EMailLookup.ToolTip = "Click here to search for Contacts with this E-Mail Address"
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the vendor contact list from the Contact rows whose CompanyName exactly matches the
    ''' chosen vendor's text; VendorContact_SelectedIndexChanged later fills email and phone from
    ''' the contact picked in that list.
    ''' </summary>
    Private Sub Vendor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Vendor.SelectedIndexChanged
        ' With Tracing set to "False", any runtime error jumps to ErrorHandler and the handler
        ' quietly exits; with any other Tracing value the error surfaces to the caller.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'if there is a vendor selected, populate the VendorID with the ID from the Company table that has the same Company Name
        If Not IsNothing(Vendor.SelectedItem) Then

            ' Contact list, email and phone are cleared together so details from the previously
            ' chosen vendor do not remain beside the new vendor's contacts; when no vendor item is
            ' selected, nothing here is cleared.
            VendorContact.Items.Clear()
            VendorEmail.Text = ""
            VendorPhone.Text = ""
            'add a blank line to the drop down list
            VendorContact.Items.Add("")

            'Declare Dataset to get the records in the Contact table based on the selected name of the vendor
            Dim Results As DataSet
            Dim CompanySearch As Object
            Dim Row As DataRow
            CompanySearch = CreateObject("BizClass.NET")
            ' Single quotes in the vendor name are doubled so the name stays inside the quoted
            ' criteria, for example Smith's Supply becomes CompanyName = 'Smith''s Supply'. Up to
            ' 9999 ContactIDs come back in ascending order and are listed after the blank entry
            ' added above.
            Results = CompanySearch.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Vendor.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            'now it contains rows from vendor
            For Each Row In Results.Tables(0).Rows
                'And contains the contactID for the vendor in row("ContactID")
                'make sure that ContactID contains data
                If Not (IsDBNull(Row("ContactID"))) Then
                    'Add Contact from Contact Table to VendorContact drop down list
                    VendorContact.Items.Add(Row("ContactID").ToString)
                End If
            Next
            Results.Dispose()
            CompanySearch = Nothing
        End If

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Fills VendorEmail and VendorPhone from the single Contact row whose ContactID matches the
    ''' chosen entry in VendorContact.
    ''' </summary>
    Private Sub VendorContact_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VendorContact.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'if there is a vendorcontact selected, populate the email and phone with what ever info is associated with that vendorcontact
        If Not IsNothing(VendorContact.SelectedItem) Then
            ' The blank first entry added by Vendor_SelectedIndexChanged is skipped here, so
            ' choosing it leaves the email and phone boxes as they were.
            If Not Trim(VendorContact.SelectedItem.Text) = "" Then

                'Declare Dataset to get the phone, email from the contact table based on which contact is selected in the dropdown
                Dim Results As DataSet
                Dim VendorContactSearch As Object
                VendorContactSearch = CreateObject("BizClass.NET")
                ' At most one row is requested; if no Contact row matches, both boxes keep their
                ' current text.
                Results = VendorContactSearch.EAGet("Contact", "EMail, Phone", "ContactID = '" & Replace(VendorContact.SelectedItem.Text, "'", "''") & "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                'If there are any records
                If Results.Tables(0).Rows.Count > 0 Then
                    'get the first and only row (since only 1 ContactID)
                    Dim Row As DataRow
                    Row = Results.Tables(0).Rows(0)
                    'And contains the ContactID's email
                    If Not (IsDBNull(Row("EMail").ToString)) Then
                        ' ToString turns a database null into an empty string, so a contact
                        ' without an email or phone clears the matching box.
                        VendorEmail.Text = Row("EMail").ToString
                    End If
                    'And contains the ContactID's phone
                    If Not (IsDBNull(Row("Phone").ToString)) Then
                        VendorPhone.Text = Row("Phone").ToString
                    End If
                End If
                Results.Dispose()
                VendorContactSearch = Nothing
            End If
        End If

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sends the user to the Company page with a search prepared for the selected company, after
    ''' checking read permission on Contact and saving pending edits.
    ''' </summary>
    Private Sub VendorLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VendorLookup.Click
        'Check to see if the user has permissions to read the contact table.  If not, display error message
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The login ID has its quotes doubled before the permission check. When the check fails, a
        ' client-side VBScript MsgBox script is placed in ErrorMessage. Its text is looked up in
        ' Application state under the session language joined to the English sentence, and the
        ' handler stops before saving or redirecting.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'if there are changes to allow, save them to the database
        SaveDirtyData()

        'if there is a company selected, redirect to Company page with resulting auto search
        If CompanyDropDownList.SelectedItem.Text <> " " Then
            Session.Remove("CompanySearchCriteria")
            ' The Company page search uses a partial match, so Acme becomes CompanyName Like
            ' '%Acme%', while the CompanyID lookup below uses an exact name match.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "%'")
            'get the company name
            Dim Results As DataSet
            Dim CompanySearch As Object
            Dim CoName As String
            CoName = CompanyDropDownList.SelectedItem.Text
            CompanySearch = CreateObject("BizClass.NET")
            Results = CompanySearch.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(CoName, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'if there is a company to works on then lets do something with it
            If Results.Tables(0).Rows.Count > 0 Then
                Dim Row As DataRow
                Dim CoID As Long
                Row = Results.Tables(0).Rows(0)
                ' The first matching row's CompanyID is converted to Long and stored as
                ' RecordLockCompanyID; with no exact match, that key keeps any value it held
                ' before.
                CoID = Row("CompanyID").ToString
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", CoID)
            End If
            Results.Dispose()
            CompanySearch = Nothing
        End If
        ' These keys are set whether or not a company was chosen: initial load is turned off, the
        ' grid type is Company, and any stored highlighted row and page index are removed.
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)

        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")

        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")

        'redirect to company page
        Response.Redirect("Company.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Opens the Contact page, or LDAPContact.aspx when Session("ContactViaLDAP") is "Enabled",
    ''' with a search for the selected vendor contact.
    ''' </summary>
    Private Sub VendorContactLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VendorContactLookup.Click
        'Check to see if the user has permissions to read the contact table.  If not, display error message
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        'if there are changes to allow, save them to the database
        SaveDirtyData()

        'if there is a vendorcontact selected, look up to the ContactMangr page with the selected vendorcontact
        If Not IsNothing(VendorContact.SelectedItem) Then
            ' Criteria, grid type, highlight and page index are reset only when a non-blank
            ' contact is chosen; otherwise the redirect still happens and the target page receives
            ' whatever ContactSearchCriteria an earlier visit left in session.
            If Not Trim(VendorContact.SelectedItem.Text) = "" Then

                Session.Remove("HighlightedContactDatagridID")
                Session.Remove("ContactPageIndex")

                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "Contact")

                Session.Remove("ContactSearchCriteria")
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(VendorContact.SelectedItem.Text, "'", "''") & "'")
            End If
        End If

        'redirect to contactmgr page
        If Session("ContactViaLDAP") = "Enabled" Then
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub AssignedTo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignedTo.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' A missing LoggedIn key is treated as a timed-out session, and the user is sent to the
        ' login page with SessionTimeout=True.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        'Read the record from the Agent Table whose Agent ID is equal to the Assigned To field.
        If Not Trim(AssignedTo.SelectedItem.Text) = "" Then
            Dim Results As DataSet
            Dim ProductSearch As Object
            ProductSearch = CreateObject("BizClass.NET")
            ' Up to 200 Agents rows sorted by Manager are read for the chosen AgentID, and only
            ' the first is used, so with several rows the manager that sorts first is shown.
            Results = ProductSearch.EAGet("Agents", "Manager", "AgentID = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "' ", 200, "Manager", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'if there is a record for this agent then lets get some
            If Results.Tables(0).Rows.Count > 0 Then
                'And contains the first Manager(The logic shuld eliminate mulitiple Manager)
                Dim Row As DataRow
                Row = Results.Tables(0).Rows(0)
                ' Manager is used as a one-entry display. An empty item is added only if the list
                ' has no items, then item 0 is selected and its text is overwritten with the
                ' manager name rather than a matching existing item being chosen.
                If Manager.Items.Count < 1 Then
                    Manager.Items.Add("")
                End If
                Manager.SelectedIndex = 0
                Manager.SelectedItem.Text = Row("Manager").ToString
            End If
            Results.Dispose()
            ProductSearch = Nothing
        Else
            ' Choosing the blank agent clears the text of item 0 in Manager.
            Manager.SelectedIndex = 0
            Manager.SelectedItem.Text = ""

        End If
        ' Focus moves to Manager on both paths, but not when an error has jumped to ErrorHandler.
        SetFocus(Manager)
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Copies the four tier selections into KBSearchTier1 to KBSearchTier4 and opens the
    ''' knowledgebase search with KBIncidentSearch set to "True".
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()

        ' Each tier key is removed before the optional Add, so a tier left blank now carries no
        ' value from an earlier search; values are trimmed, so " Server " is stored as "Server".
        Session.Remove("KBSearchTier1")
        If Not IsNothing(Product.SelectedItem) Then
            If Not Trim(Product.SelectedItem.Text) = "" Then
                Session.Add("KBSearchTier1", Trim(Product.SelectedItem.Text))
            End If
        End If

        Session.Remove("KBSearchTier2")
        If Not IsNothing(Version.SelectedItem) Then
            If Not Trim(Version.SelectedItem.Text) = "" Then
                Session.Add("KBSearchTier2", Trim(Version.SelectedItem.Text))
            End If
        End If

        Session.Remove("KBSearchTier3")
        If Not IsNothing(Platform.SelectedItem) Then
            If Not Trim(Platform.SelectedItem.Text) = "" Then
                Session.Add("KBSearchTier3", Trim(Platform.SelectedItem.Text))
            End If
        End If

        Session.Remove("KBSearchTier4")
        If Not IsNothing(Database.SelectedItem) Then
            If Not Trim(Database.SelectedItem.Text) = "" Then
                Session.Add("KBSearchTier4", Trim(Database.SelectedItem.Text))
            End If
        End If

        Session.Remove("KBIncidentSearch")
        Session.Add("KBIncidentSearch", "True")

        ' SaveDirtyData and all session keys are written before Redirect because Response.Redirect
        ' ends the response and no later code in the handler runs.
        Response.Redirect("KnowledgebaseSearch.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Does the same work as Button2_Click for an image click: it saves, records the trimmed tiers,
    ''' flags an incident search and redirects to KnowledgebaseSearch.aspx. A change to the steps in
    ''' one of these two handlers is not picked up by the other.
    ''' </summary>
    Private Sub KnowledgeImage_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()

        Session.Remove("KBSearchTier1")
        If Not IsNothing(Product.SelectedItem) Then
            If Not Trim(Product.SelectedItem.Text) = "" Then
                Session.Add("KBSearchTier1", Trim(Product.SelectedItem.Text))
            End If
        End If

        Session.Remove("KBSearchTier2")
        If Not IsNothing(Version.SelectedItem) Then
            If Not Trim(Version.SelectedItem.Text) = "" Then
                Session.Add("KBSearchTier2", Trim(Version.SelectedItem.Text))
            End If
        End If

        Session.Remove("KBSearchTier3")
        If Not IsNothing(Platform.SelectedItem) Then
            If Not Trim(Platform.SelectedItem.Text) = "" Then
                Session.Add("KBSearchTier3", Trim(Platform.SelectedItem.Text))
            End If
        End If

        Session.Remove("KBSearchTier4")
        If Not IsNothing(Database.SelectedItem) Then
            If Not Trim(Database.SelectedItem.Text) = "" Then
                Session.Add("KBSearchTier4", Trim(Database.SelectedItem.Text))
            End If
        End If

        Session.Remove("KBIncidentSearch")
        Session.Add("KBIncidentSearch", "True")

        Response.Redirect("KnowledgebaseSearch.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Builds a Problem search filter from the non-blank tier selections and passes it to
    ''' ProblemSearch.aspx through gbl_ProblemSearchCriteriaString.
    ''' </summary>
    Private Sub SearchSimilarProblems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchSimilarProblems.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Dim strFilter As String
        'If the Tier 1 is not blank then putit in the string
        If Not IsNothing(Product.SelectedItem) AndAlso Not Trim(Product.SelectedItem.Text) = "" Then
            strFilter = "Tier1 = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
        End If
        'if the Tier2 is not blank then put it in the string
        If Not IsNothing(Version.SelectedItem) AndAlso Not Trim(Version.SelectedItem.Text) = "" Then
            ' Length of the filter decides whether this clause is the first one or needs an And
            ' prefix; with Tier1 "Server", Tier2 blank and Tier3 "Linux", the result is Tier1 =
            ' 'Server' And Tier3 = 'Linux'.
            If Len(strFilter) < 1 Then
                strFilter = "Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            Else
                strFilter = strFilter & " And Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        'if the Tier3 is not blank then put it in the string
        If Not IsNothing(Platform.SelectedItem) AndAlso Not Trim(Platform.SelectedItem.Text) = "" Then
            If Len(strFilter) < 1 Then
                strFilter = "Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            Else
                strFilter = strFilter & " And Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        'if the Tier4 is not blank then put it in the string
        If Not IsNothing(Database.SelectedItem) AndAlso Not Trim(Database.SelectedItem.Text) = "" Then
            If Len(strFilter) < 1 Then
                strFilter = "Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            Else
                strFilter = strFilter & " And Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        Session.Remove("gbl_ProblemSearchCriteriaString")
        ' When every tier is blank, strFilter is still Nothing, and that is the value stored for
        ' the Problem search page.
        Session.Add("gbl_ProblemSearchCriteriaString", strFilter)
        Response.Redirect("ProblemSearch.aspx")

ErrorHandler:
        Exit Sub
    End Sub

End Class
