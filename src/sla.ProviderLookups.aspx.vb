' Handles the lookup buttons and the receiver department list on the sla page. The department
' handler refills the receiver contact list from the Contact table through the EasyAccess.biz COM
' object, filtering by the receiver hierarchy selected above it. Each lookup handler writes search
' criteria, a record-lock ID and grid flags into Session, then redirects to the matching
' maintenance page, so its state reaches that page only through those Session keys. Errors jump to
' PROC_ERR, which just ends the handler, only when the Tracing session value is "False"; otherwise
' errors are left to surface.
Imports System.Data.OleDb
Partial Public Class sla
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds the ReceiverContact list whenever the receiver department changes, listing the
    ''' ContactID of every contact that fits the selected company and hierarchy, then moves focus to
    ''' that list.
    ''' </summary>
    Private Sub ReceiverDepartment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReceiverDepartment.SelectedIndexChanged
        ' With tracing off, any runtime error jumps to PROC_ERR, which exits silently and skips
        ' every remaining step including the focus call; with tracing on no handler is set and the
        ' error surfaces.
        If Session.Item("Tracing") = "False" Then On Error GoTo PROC_ERR
        ' A missing LoggedIn key is treated as an expired session, so the user is sent back to the
        ' login page with a timeout flag.
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim ContactCounter As Object
        Dim objBiz As Object
        Dim rstContacts As New ADODB.Recordset
        ContactCounter = 0
        Dim strReceiverBusinessUnit As String
        Dim strReceiverSite As String
        Dim strReceiverOrganization As String
        Dim strReceiverDepartment As String
        ' All five receiver lists are read through SelectedItem.Text, so each of them needs a
        ' selected item at this point or the read fails.
        strReceiverBusinessUnit = Me.ReceiverBusinessUnit.SelectedItem.Text
        Dim strReceiverCompany As String = Me.ReceiverCompany.SelectedItem.Text
        strReceiverSite = Me.ReceiverSite.SelectedItem.Text
        strReceiverOrganization = Me.ReceiverOrganization.SelectedItem.Text
        strReceiverDepartment = Me.ReceiverDepartment.SelectedItem.Text

        ' The list always restarts with a single blank entry at index 0, so contact IDs land from
        ' index 1 onward and the user can leave the contact unchosen.
        Me.ReceiverContact.Items.Clear()
        Me.ReceiverContact.Items.Add(" ")
        Me.ReceiverContact.Items(0).Text = " "
        ' Contacts are looked up only for a non-blank department; a department made of spaces
        ' leaves just the blank entry.
        If (Not IsNothing(Me.ReceiverDepartment.SelectedItem)) And Trim(strReceiverDepartment) <> "" Then
            ContactCounter = 0
            objBiz = CreateObject("EasyAccess.biz")
            ' The filter demands an exact company match, while business unit, site, organization
            ' and department each match either the selected name or NULL, so a contact attached
            ' only at a higher level still appears. Single quotes are doubled before splicing, so
            ' a name like A'B becomes 'A''B' in the clause.
            rstContacts = objBiz.EAGet("Contact" _
                    , "ContactID" _
                    , "CompanyName = '" & Replace(strReceiverCompany, "'", "''") & "'" _
                    & " and (BusinessUnitName = '" _
                    & Replace(strReceiverBusinessUnit, "'", "''") & "' OR BusinessUnitName IS NULL )" _
                    & "and (SiteName = '" & Replace(strReceiverSite, "'", "''") & "'OR SiteName IS NULL)" _
                    & " and (OrganizationName = '" & Replace(strReceiverOrganization, "'", "''") & "' OR OrganizationName IS NULL)" _
                    & " and (DepartmentName = '" & Replace(strReceiverDepartment, "'", "''") & "' OR DepartmentName IS NULL)" _
                    , 9999 _
                    , "ContactID Asc" _
                    , Session.Item("LoginType") _
                    , Session.Item("LoginID") _
                    , Session.SessionID)
            ' An empty recordset skips the loop entirely; rows whose ContactID is NULL are passed
            ' over without advancing the counter.
            If Not rstContacts.EOF Then
                rstContacts.MoveFirst()
                Do While Not rstContacts.EOF
                    If Not IsDBNull(rstContacts.Fields("ContactID").Value) Then
                        ' ContactCounter mirrors the index of the item just added: after the blank
                        ' entry at 0, the first two non-null IDs go to indexes 1 and 2, and
                        ' setting Text on that index keeps the text equal to the value.
                        ContactCounter = ContactCounter + 1
                        Me.ReceiverContact.Items.Add(rstContacts.Fields("ContactID").Value)
                        Me.ReceiverContact.Items(ContactCounter).Text = rstContacts.Fields("ContactID").Value
                    End If
                    rstContacts.MoveNext()
                Loop
            End If
            ' The recordset is closed and the COM reference dropped only on the normal path; an
            ' error jumps past these lines.
            rstContacts.Close()
            objBiz = Nothing
        End If

        ' This section sets the focus
        Call SetFocus(Me.ReceiverContact)

PROC_ERR:
    End Sub

    ''' <summary>
    ''' Sends the user to Company.aspx to maintain the provider company. A non-blank name becomes a
    ''' partial-match search, and the exact name is also resolved to its CompanyID for the record
    ''' lock.
    ''' </summary>
    Private Sub ProviderCompanyLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProviderCompanyLookup.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PROC_ERR

        If Trim(Me.ProviderCompany.SelectedItem.Text) <> "" Then
            Session.Remove("CompanySearchCriteria")
            ' The criteria uses LIKE with wildcards on both sides, so North would also list North
            ' Region; the exact-name lookup below is a separate query.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Me.ProviderCompany.SelectedItem.Text, "'", "''") & "%'")


            Dim rstCompanyFields As New ADODB.Recordset
            Dim objBiz As Object
            Dim strCompanyName As String
            Dim lngCompanyID As Long

            strCompanyName = Me.ProviderCompany.SelectedItem.Text
            objBiz = CreateObject("EasyAccess.biz")
            rstCompanyFields = objBiz.EAGet("Company" _
                    , "CompanyID" _
                    , "CompanyName = '" & Replace(strCompanyName, "'", "''") & "'" _
                    , 9999 _
                    , "CompanyName Asc" _
                    , Session.Item("LoginType") _
                    , Session.Item("LoginID") _
                    , Session.SessionID)

            ' Only the first matching row is used; when the name matches no company,
            ' RecordLockCompanyID and CompanyRedirect keep whatever values they already held in
            ' the session.
            If Not rstCompanyFields.EOF Then
                rstCompanyFields.MoveFirst()
                lngCompanyID = rstCompanyFields.Fields("CompanyID").Value
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", lngCompanyID)
                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")
            End If
            rstCompanyFields.Close()
            objBiz = Nothing
        Else
            ' A blank selection sets the criteria to 1=1, a condition true for every row, so the
            ' company grid is unfiltered.
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "1=1")
        End If
        ' These keys are reset on every path, so the company grid opens in Company mode with no
        ' highlighted row, no saved page index and CompanyInitialLoad set to False.
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)
        Response.Redirect("Company.aspx")

PROC_ERR:

    End Sub

    ''' <summary>
    ''' Same flow as the company lookup for the provider business unit, but the blank test compares
    ''' with a single space, the placeholder entry, and a blank selection leaves
    ''' BusinessUnitSearchCriteria as it was instead of setting 1=1.
    ''' </summary>
    Private Sub ProviderBusinessUnitLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProviderBusinessUnitLookup.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim rstBusinessUnitFields As New ADODB.Recordset
        Dim objBiz As Object
        Dim strBusinessUnitName As String
        Dim lngBusinessUnitID As Long

        If Me.ProviderBusinessUnit.SelectedItem.Text <> " " Then
            Session.Remove("BusinessUnitSearchCriteria")
            Session.Add("BusinessUnitSearchCriteria", "BusinessUnitName Like '%" & Replace(Me.ProviderBusinessUnit.SelectedItem.Text, "'", "''") & "%'")
            strBusinessUnitName = Me.ProviderBusinessUnit.SelectedItem.Text
            objBiz = CreateObject("EasyAccess.biz")
            rstBusinessUnitFields = objBiz.EAGet("BusinessUnit" _
                    , "BusinessUnitID" _
                    , "BusinessUnitName = '" & Replace(strBusinessUnitName, "'", "''") & "'" _
                    , 9999 _
                    , "BusinessUnitName Asc" _
                    , Session.Item("LoginType") _
                    , Session.Item("LoginID") _
                    , Session.SessionID)

            ' The business unit ID is stored for the record lock only when a row matches; no
            ' redirect flag is set on this path.
            If Not rstBusinessUnitFields.EOF Then
                rstBusinessUnitFields.MoveFirst()
                lngBusinessUnitID = rstBusinessUnitFields.Fields("BusinessUnitID").Value
                Session.Remove("RecordLockBusinessUnitID")
                Session.Add("RecordLockBusinessUnitID", lngBusinessUnitID)
            End If
            rstBusinessUnitFields.Close()
            objBiz = Nothing
        End If
        ' Runs whether or not a unit was selected, so the button ends on BusinessUnit.aspx unless
        ' an earlier error exits through PROC_ERR.
        Session.Remove("BusinessUnitInitialLoad")
        Session.Add("BusinessUnitInitialLoad", False)
        Response.Redirect("BusinessUnit.aspx")

PROC_ERR:

    End Sub

    ''' <summary>
    ''' Site version of the lookup: a partial-match SiteSearchCriteria and an exact-name lookup of
    ''' SiteID into RecordLockSiteID, both only when the selection is not the single-space
    ''' placeholder.
    ''' </summary>
    Private Sub ProviderSiteLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProviderSiteLookup.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim rstSiteFields As New ADODB.Recordset
        Dim objBiz As Object
        Dim strSiteName As String
        Dim lngSiteID As Long

        If Me.ProviderSite.SelectedItem.Text <> " " Then
            Session.Remove("SiteSearchCriteria")
            Session.Add("SiteSearchCriteria", "SiteName Like '%" & Replace(Me.ProviderSite.SelectedItem.Text, "'", "''") & "%'")
            strSiteName = Me.ProviderSite.SelectedItem.Text
            objBiz = CreateObject("EasyAccess.biz")
            rstSiteFields = objBiz.EAGet("Site" _
                    , "SiteID" _
                    , "SiteName = '" & Replace(strSiteName, "'", "''") & "'" _
                    , 9999 _
                    , "SiteName Asc" _
                    , Session.Item("LoginType") _
                    , Session.Item("LoginID") _
                    , Session.SessionID)

            ' When several sites share the name, the first row in SiteName order supplies the ID.
            If Not rstSiteFields.EOF Then
                rstSiteFields.MoveFirst()
                lngSiteID = rstSiteFields.Fields("SiteID").Value
                Session.Remove("RecordLockSiteID")
                Session.Add("RecordLockSiteID", lngSiteID)
            End If
            rstSiteFields.Close()
            objBiz = Nothing
        End If
        Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", False)
        Response.Redirect("Site.aspx")

PROC_ERR:
    End Sub

    ''' <summary>
    ''' Organization version of the same flow, ending on Organization.aspx with
    ''' OrganizationInitialLoad set to False.
    ''' </summary>
    Private Sub ProviderOrganizationLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProviderOrganizationLookup.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim rstOrganizationFields As New ADODB.Recordset
        Dim objBiz As Object
        Dim strOrganizationName As String
        Dim lngOrganizationID As Long

        If Me.ProviderOrganization.SelectedItem.Text <> " " Then
            Session.Remove("OrganizationSearchCriteria")
            Session.Add("OrganizationSearchCriteria", "OrganizationName Like '%" & Replace(Me.ProviderOrganization.SelectedItem.Text, "'", "''") & "%'")
            strOrganizationName = Me.ProviderOrganization.SelectedItem.Text
            objBiz = CreateObject("EasyAccess.biz")
            rstOrganizationFields = objBiz.EAGet("Organization" _
                    , "OrganizationID" _
                    , "OrganizationName = '" & Replace(strOrganizationName, "'", "''") & "'" _
                    , 9999 _
                    , "OrganizationName Asc" _
                    , Session.Item("LoginType") _
                    , Session.Item("LoginID") _
                    , Session.SessionID)

            ' No match leaves any earlier RecordLockOrganizationID in the session untouched.
            If Not rstOrganizationFields.EOF Then
                rstOrganizationFields.MoveFirst()
                lngOrganizationID = rstOrganizationFields.Fields("OrganizationID").Value
                Session.Remove("RecordLockOrganizationID")
                Session.Add("RecordLockOrganizationID", lngOrganizationID)
            End If
            rstOrganizationFields.Close()
            objBiz = Nothing
        End If
        Session.Remove("OrganizationInitialLoad")
        Session.Add("OrganizationInitialLoad", False)
        Response.Redirect("Organization.aspx")

PROC_ERR:
    End Sub

    ''' <summary>
    ''' Department version of the same flow, ending on Department.aspx; the placeholder entry is
    ''' again compared as a single space.
    ''' </summary>
    Private Sub ProviderDepartmentLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProviderDepartmentLookup.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim rstDepartmentFields As New ADODB.Recordset
        Dim objBiz As Object
        Dim strDepartmentName As String
        Dim lngDepartmentID As Long

        If Me.ProviderDepartment.SelectedItem.Text <> " " Then
            Session.Remove("DepartmentSearchCriteria")
            Session.Add("DepartmentSearchCriteria", "DepartmentName Like '%" & Replace(Me.ProviderDepartment.SelectedItem.Text, "'", "''") & "%'")
            strDepartmentName = Me.ProviderDepartment.SelectedItem.Text
            objBiz = CreateObject("EasyAccess.biz")
            rstDepartmentFields = objBiz.EAGet("Department" _
                    , "DepartmentID" _
                    , "DepartmentName = '" & Replace(strDepartmentName, "'", "''") & "'" _
                    , 9999 _
                    , "DepartmentName Asc" _
                    , Session.Item("LoginType") _
                    , Session.Item("LoginID") _
                    , Session.SessionID)

            ' Only the first row in DepartmentName order is read for the lock ID.
            If Not rstDepartmentFields.EOF Then
                rstDepartmentFields.MoveFirst()
                lngDepartmentID = rstDepartmentFields.Fields("DepartmentID").Value
                Session.Remove("RecordLockDepartmentID")
                Session.Add("RecordLockDepartmentID", lngDepartmentID)
            End If
            rstDepartmentFields.Close()
            objBiz = Nothing
        End If
        Session.Remove("DepartmentInitialLoad")
        Session.Add("DepartmentInitialLoad", False)
        Response.Redirect("Department.aspx")

PROC_ERR:

    End Sub

    ''' <summary>
    ''' Opens the contact page for the chosen receiver contact, first passing its ContactID as an
    ''' exact-match search and its Contact_ID as the record lock.
    ''' </summary>
    Private Sub ContactLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactLookUp.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PROC_ERR
        ' Both checks are needed: the list may have no selection, and the blank entry at index 0
        ' has a value of a single space, which Trim reduces to empty.
        If Not IsNothing(Me.ReceiverContact.SelectedItem) Then
            If Trim(Me.ReceiverContact.SelectedItem.Value) <> "" Then
                Session.Remove("HighlightedContactDatagridID")
                Session.Remove("ContactPageIndex")
                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "Contact")
                Session.Remove("ContactSearchCriteria")
                ' Unlike the other lookups, the contact search matches ContactID exactly and
                ' quotes it as a string.
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(Me.ReceiverContact.SelectedItem.Value, "'", "''") & "'")
                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")

                Dim rstContactFields As New ADODB.Recordset
                Dim objBiz As Object

                objBiz = CreateObject("EasyAccess.biz")
                ' The lock is read from the Contact_ID column while the row is found by ContactID,
                ' so the session holds that column's value rather than the ID shown in the list.
                rstContactFields = objBiz.EAGet("Contact" _
                    , "Contact_ID" _
                    , "ContactID = '" & Replace(Me.ReceiverContact.SelectedItem.Value, "'", "''") & "'" _
                    , 9999 _
                    , "Contact_ID Asc" _
                    , Session.Item("LoginType") _
                    , Session.Item("LoginID") _
                    , Session.SessionID)


                If Not rstContactFields.EOF Then
                    rstContactFields.MoveFirst()
                    Session.Remove("RecordLockContactID")
                    Session.Add("RecordLockContactID", rstContactFields.Fields("Contact_ID").Value)
                End If
                rstContactFields.Close()
                objBiz = Nothing
            End If
        End If

        ' The ContactViaLDAP setting picks the destination page; this redirect runs even when no
        ' contact was chosen, leaving earlier contact keys as they were.
        If Session.Item("ContactViaLDAP") = "Enabled" Then
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If
PROC_ERR:
    End Sub

    ''' <summary>
    ''' Receiver-side twin of ProviderCompanyLookup_Click that reads ReceiverCompany instead; both
    ''' write the same session keys and go to the same page, so either button replaces the other's
    ''' company lock and criteria.
    ''' </summary>
    Private Sub CompanyLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyLookUp.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo PROC_ERR
        If Trim(Me.ReceiverCompany.SelectedItem.Text) <> "" Then
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(Me.ReceiverCompany.SelectedItem.Text, "'", "''") & "%'")

            Dim rstCompanyFields As New ADODB.Recordset
            Dim objBiz As Object
            Dim strCompanyName As String
            Dim lngCompanyID As Long

            strCompanyName = Me.ReceiverCompany.SelectedItem.Text
            objBiz = CreateObject("EasyAccess.biz")
            rstCompanyFields = objBiz.EAGet("Company" _
                    , "CompanyID" _
                    , "CompanyName = '" & Replace(strCompanyName, "'", "''") & "'" _
                    , 9999 _
                    , "CompanyName Asc" _
                    , Session.Item("LoginType") _
                    , Session.Item("LoginID") _
                    , Session.SessionID)

            If Not rstCompanyFields.EOF Then
                rstCompanyFields.MoveFirst()
                lngCompanyID = rstCompanyFields.Fields("CompanyID").Value
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", lngCompanyID)
                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")
            End If
            rstCompanyFields.Close()
            objBiz = Nothing
        Else
            Session.Remove("CompanySearchCriteria")
            ' As on the provider side, 1=1 means the company grid is shown without a filter.
            Session.Add("CompanySearchCriteria", "1=1")
        End If
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)
        Response.Redirect("Company.aspx")

PROC_ERR:

    End Sub

End Class
