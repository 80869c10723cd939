' Handles the lookup buttons that take a value chosen in one of the page's drop-down lists and
' jump to the matching maintenance page. The business unit, site, organization and department
' handlers follow the same steps. Each stores a contains-match filter in session and resolves the
' exact name to its record ID through the EasyAccess.biz component's EAGet call. It then stores
' that ID under a RecordLock session key, sets an InitialLoad flag to False and redirects. Because
' every handler ends in Response.Redirect, session keys are the only way these values reach the
' target page. The contact handler filters by the item's value rather than its text, and it picks
' between an LDAP and a plain contact page.
Imports System
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports ADODB
Partial Class sla
    Inherits System.Web.UI.Page

    Private Sub BusinessUnitLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnitLookup.Click
        
		' Errors are trapped only when Session("Tracing") is "False". A trapped error jumps to
		' PROC_ERR, which ends the handler with no redirect and no message. Any other value lets
		' the error propagate.
		If session("Tracing")= "False" Then
        On Error GoTo PROC_ERR
        End If
		Dim BusinessUnitID As Long
        Dim BusinessUnitName As [String]
		dim objBU as object
        
        Dim myReceiver As Recordset = New RecordsetClass
        
        ' A single-space item counts as no choice. In that case the filter and the RecordLock ID
        ' keep whatever an earlier lookup stored, but the flag is still reset and the redirect
        ' still happens.
        If ReceiverBusinessUnit.SelectedItem.Text <> " " Then
            Session.Remove("BusinessUnitSearchCriteria")
            ' Doubling single quotes keeps the name valid inside the SQL literal, so O'Neil
            ' becomes 'O''Neil'. The result is the filter "BusinessUnitName Like '%O''Neil%'".
            Session.Add("BusinessUnitSearchCriteria", "BusinessUnitName Like '%" & Replace(ReceiverBusinessUnit.SelectedItem.Text, "'", "''") & "%'")
            
            BusinessUnitName = ReceiverBusinessUnit.SelectedItem.Text
            objBU = CreateObject("EasyAccess.biz")
            ' The exact-name filter is built with the same quote escaping. Only the first returned
            ' row is read, so if several units share a name, the first one in the recordset
            ' decides the ID.
            myReceiver = objBU.EAGet("BusinessUnit", "BusinessUnitID", "BusinessUnitName = '" & Replace(BusinessUnitName, "'", "''") & "'", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), False, False, False, 1, Session.SessionID)
            If Not myReceiver.EOF Then
                myReceiver.MoveFirst()
                BusinessUnitID = myReceiver.Fields("BusinessUnitID").Value
                ' Remove followed by Add replaces any ID left by an earlier lookup. When no row
                ' matches, the old ID stays in session.
                Session.Remove("RecordLockBusinessUnitID")
                Session.Add("RecordLockBusinessUnitID", BusinessUnitID)
            End If
            
            myReceiver.Close()
            objBU = Nothing
        End If
        ' This flag is written even when the selection was blank, so the business unit page is
        ' always told it is not an initial load.
        Session.Remove("BusinessUnitInitialLoad")
        Session.Add("BusinessUnitInitialLoad", False)
        ' PROC_ERR sits after the redirect, so the handler only reaches that label through the
        ' error jump set above.
        Response.Redirect("BusinessUnit.aspx")
PROC_ERR: 
	
    End Sub
    ''' <summary>
    ''' Same steps as the business unit lookup, using the site list and the Site session keys before
    ''' moving to Site.aspx.
    ''' </summary>
    Private Sub SiteLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteLookUp.Click
        
		If session("Tracing")= "False" Then
        On Error GoTo PROC_ERR
        End If
		Dim SiteID As Long
        Dim SiteName As [String]
		dim objSite as object
        
        Dim mySender As Recordset = New RecordsetClass
        
        If ReceiverSite.SelectedItem.Text <> " " Then
            Session.Remove("SiteSearchCriteria")
            Session.Add("SiteSearchCriteria", "SiteName Like '%" & Replace(ReceiverSite.SelectedItem.Text, "'", "''") & "%'")
            
            SiteName = ReceiverSite.SelectedItem.Text
            objSite = CreateObject("EasyAccess.biz")
            ' Only the SiteID of the first row matching the exact site name is kept.
            mySender = objSite.EAGet("Site", "SiteID", "SiteName = '" & Replace(SiteName, "'", "''") & "'", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), False, False, False, 1, Session.SessionID)
            If Not mySender.EOF Then
                mySender.MoveFirst()
                SiteID = mySender.Fields("SiteID").Value
                Session.Remove("RecordLockSiteID")
                Session.Add("RecordLockSiteID", SiteID)
            End If
            
            mySender.Close()
            objSite = Nothing
        End If
		Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", false)
        Response.Redirect("Site.aspx")
PROC_ERR: 
    End Sub
    
    ''' <summary>
    ''' Same steps as the business unit lookup, using the organization list and the Organization
    ''' session keys before moving to Organization.aspx.
    ''' </summary>
    Private Sub OrganizationLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrganizationLookUp.Click
        
		If session("Tracing")= "False" Then
        On Error GoTo PROC_ERR
        End If
		Dim objOrg As Object
        Dim OrganizationID As Long
        Dim OrganizationName As [String]
        
        Dim myOrg As Recordset = New RecordsetClass
        
        If ReceiverOrganization.SelectedItem.Text <> " " Then
            Session.Remove("OrganizationSearchCriteria")
            Session.Add("OrganizationSearchCriteria", "OrganizationName Like '%" & Replace(ReceiverOrganization.SelectedItem.Text, "'", "''") & "%'")
            
            OrganizationName = ReceiverOrganization.SelectedItem.Text
            objOrg = CreateObject("EasyAccess.biz")
            myOrg = objOrg.EAGet("Organization", "OrganizationID", "OrganizationName = '" & Replace(OrganizationName, "'", "''") & "'", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), False, False, False, 1, Session.SessionID)
            If Not myOrg.EOF Then
                myOrg.MoveFirst()
                OrganizationID = myOrg.Fields("OrganizationID").Value
                Session.Remove("RecordLockOrganizationID")
                Session.Add("RecordLockOrganizationID", OrganizationID)
            End If
            
            myOrg.Close()
            objOrg = Nothing
        End If
		Session.Remove("OrganizationInitialLoad")
        Session.Add("OrganizationInitialLoad", False)
        Response.Redirect("Organization.aspx")
PROC_ERR: 
        
    End Sub
    
    ''' <summary>
    ''' Same steps as the business unit lookup, using the department list and the Department session
    ''' keys before moving to Department.aspx.
    ''' </summary>
    Private Sub DepartmentLookUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DepartmentLookUp.Click
        
		If session("Tracing")= "False" Then
        On Error GoTo PROC_ERR
        End If
       
		Dim DepartmentID As Long
        Dim DepartmentName As [String]
        
        Dim myProvider As Recordset = New RecordsetClass
		dim objDepartment as object
        
        If ReceiverDepartment.SelectedItem.Text <> " " Then
            Session.Remove("DepartmentSearchCriteria")
            Session.Add("DepartmentSearchCriteria", "DepartmentName Like '%" & Replace(ReceiverDepartment.SelectedItem.Text, "'", "''") & "%'")
            
            DepartmentName = ReceiverDepartment.SelectedItem.Text
            objDepartment = CreateObject("EasyAccess.biz")
            myProvider = objDepartment.EAGet("Department", "DepartmentID", "DepartmentName = '" & Replace(DepartmentName, "'", "''") & "'", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), False, False, False, 1, Session.SessionID)
            If Not myProvider.EOF Then
                myProvider.MoveFirst()
                DepartmentID = myProvider.Fields("DepartmentID").Value
                Session.Remove("RecordLockDepartmentID")
                Session.Add("RecordLockDepartmentID", DepartmentID)
            End If
            
            myProvider.Close()
            objDepartment = Nothing
        End If
		Session.Remove("DepartmentInitialLoad")
        Session.Add("DepartmentInitialLoad", False)
        Response.Redirect("Department.aspx")
		
PROC_ERR: 
         
    End Sub

     
    Private Sub ProviderContactLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProviderContactLookup.Click
        
        If session("Tracing")= "False" then
                On Error GoTo PROC_ERR
        End If
        
        ' SelectedItem is Nothing when the list has no selection, so it is tested before Value is
        ' read. Trim makes a whitespace-only value count as no choice.
        If Not IsNothing(ProviderContact.SelectedItem) Then
            If Trim(ProviderContact.SelectedItem.Value) <> "" Then
                ' This clears the highlighted row and page index saved from an earlier contact
                ' visit. It then sets the grid type to Contact, and the filter becomes an exact
                ' ContactID match instead of the Like match used by the other lookups.
                Session.Remove("HighlightedContactDatagridID")
                Session.Remove("ContactPageIndex")
                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "Contact")
                Session.Remove("ContactSearchCriteria")
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(ProviderContact.SelectedItem.Value, "'", "''") & "'")
                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")
                Dim objContact As Object
                Dim recContact As Recordset = New RecordsetClass
                objContact = CreateObject("EasyAccess.biz")
                ' The query matches on the ContactID column but reads back Contact_ID. That second
                ' value is what becomes the RecordLock key.
                recContact = objContact.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(ProviderContact.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), False, False, False, 1, Session.SessionID)
                If Not recContact.EOF Then
                    recContact.MoveFirst()
                    Session.Remove("RecordLockContactID")
                    Session.Add("RecordLockContactID", recContact.Fields("Contact_ID").Value)
                End If
                recContact.Close()
                objContact = Nothing
            End If
        End If
        ' The LDAP page is chosen only when the session value is exactly "Enabled". The redirect
        ' happens whether or not a contact was selected.
        If session("ContactViaLDAP") = "Enabled" Then
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If
PROC_ERR: 
    End Sub

     
    ''' <summary>
    ''' Plain navigation to the console page, with no error trapping or session changes.
    ''' </summary>
    Private Sub SLAConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SLAConsole.Click
        
        Response.Redirect("SLAConsole.aspx")
   End Sub
    
    ''' <summary>
    ''' The script is registered under the fixed key "FocusScript", so if it is called more than
    ''' once per request only the first registration is kept. ClientID is used because the rendered
    ''' element id can differ from the server control ID.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As System.Web.UI.Control)
        Dim focusScript As String = "<script language='javascript'>" & "document.getElementById('" & ctrl.ClientID & "').focus();</script>"
        Page.RegisterStartupScript("FocusScript", focusScript)
    End Sub

    ''' <summary>
    ''' Plain navigation to the help console, with no session changes.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
    
End Class
