' Resets the service request page to a blank incident form and prefills it with whatever the
' current login is allowed to see. The only method first deletes the session's record lock row and
' clears lock-related session keys. It then blanks or refills every control, rebuilding the
' status, company, product and asset lists from queries made through a late-bound business object.
' For contact logins it fills the contact fields either from the contact table or from a directory
' query. Finally it locks the save button and request type when a forced common request permission
' applies.
Imports System
Imports System.ComponentModel
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports VB = Microsoft.VisualBasic
Imports FreeTextBoxControls
Imports ADODB

Partial Class ServiceRequest
    Inherits System.Web.UI.Page

    
    ''' <summary>
    ''' Declared without a return type, so it returns Object, and because no value is ever assigned
    ''' the caller always gets Nothing; the work is all side effects on controls and Session.
    ''' </summary>
    Function ClearIncident() 
        ' Error trapping is switched on only when Session("Tracing") is exactly "False"; any
        ' failure then jumps to ErrorHandler at the end, leaving the rest of the form unreset,
        ' while any other value lets errors propagate to the caller.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        
        '############### Unlock ServiceRequest ##################################
        Dim oRs As Recordset
        Dim oRs1 As Recordset
        Dim strSecond As String
        Dim oDbClass2 As Object 
        Dim bizObject as Object
        
        'if exist then we are deleting record
        If Not IsNothing(Session("RecordLockServiceRequestID")) Then
            Dim strSql As String = ""
            'only unlock or delete information when module is for the one calling. Also, 
            'we need to check for empty. (The example being the problem with clicked each tab
            'in service desk)
            Dim vTemp1 As VariantType = CType(Session("RecordLockServiceRequestID"), Integer) '<--Variant       
       
            ' Builds the delete filter for the lock owned by this login on an Incident or Change
            ' record; single quotes in the login are doubled and the lock ID goes through Integer
            ' back to String, so login O'Neil with lock 42 gives LockOwner = 'O''Neil' and ...
            ' EAModuleID = 42.
            strSql = "LockOwner = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "' and (EAModule = 'Incident' or EAModule = 'Change') and EAModuleID = " & CType(CType(vTemp1, Integer), String)
            
            bizObject = CreateObject("EasyAccess.biz")
            ' Table name, filter and the session's login type, login ID and session ID are passed;
            ' the same three trailing session arguments are passed on every business object call
            ' in this method.
            bizObject.EADelete("RecordLock", strSql, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
            ' Removing the key after the delete means a second call finds no lock ID and skips
            ' this block.
            Session.Remove("RecordLockServiceRequestID")

        End If
        
        ' Runs after the lock row is deleted and before any control is reset.
        Call UnLockIncident

        RequestType.SelectedIndex = 0
        RequestType.Enabled = True

        'clear contact
        FirstName.Text = ""
        LastName.Text = ""
        ' Indexes Items(0) directly, so ContactID must already hold at least one item; an empty
        ' list raises an error here.
        ContactID.Items(0).Text = ""
        ContactID.Items(0).Value = ""
        ContactID.SelectedItem.Selected = False
        Address.Text = ""
        City.Text = ""
        LDAPDepartment.Text = ""
        LDAPSite.Text = ""
        Organization.Text = ""
        BusinessUnit.Text = ""

        Phone.Text = ""
        StatusReason.Text = ""
        EMail.Text = ""
        Zip.Text = ""
        State.Items(0).Text = ""

        RequestField.Text = ""
        ' Captions come from Application state keyed by language plus label name, so with
        ' Session("Language") set to "English" this reads the entry "English Request Field".
        RequestFieldDescriptionLabel.Text = Application.Item(Session("Language") & " Request Field")
        RequestFieldDescriptionLabel.Font.Size = 12
        RequestFieldValue.Text = ""

        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        Attach.Text = Application.Item(Session("Language") & " Attachments")

        CopyToNew.Enabled = False

        RequestType.Enabled = true 'incidentrequest
        Session.Remove("RecordLockServiceRequestID")
        Session.Remove("RecordLockIncidentAttributeID")
        Session.Remove("HighlightedServiceRequestAttributeID")
        Session.Remove("ServiceRequestAttributesPageIndex")
        Session.Remove("PreDefinedServiceRequestID")
        Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
        Session.Remove("RecordLockPreDefinedServiceRequestType")
        ' The key is removed and re-added so the predefined request type always starts as
        ' "Incident Request" after a clear.
        Session.add("RecordLockPreDefinedServiceRequestType", "Incident Request")
        Session.Remove("HighlightedContactWorklog")
        Session.Remove("ContactWorklogSelectionPageIndex")

        CompanyDropDownList.Items(0).Text = ""
        Summary.Text = ""
        Priority.Items(0).Text = " "
        ' Needs at least four Priority items, otherwise setting index 3 raises an error.
        Priority.SelectedIndex = 3


        Status.Items.Clear()
        ' A single blank entry goes first so no status is preselected; the statuses for the
        ' Incident module follow it in the order the business object returns them.
        Status.Items.Add(" ")


        oRs1 = New Recordset
        bizObject = CreateObject("EasyAccess.biz")

        oRs1 = bizObject.getStatusList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' MoveFirst is called only when rows exist, because moving on an empty recordset fails;
        ' the loop then stops at EOF.
        If Not oRs1.EOF Then oRs1.MoveFirst()
        While Not oRs1.EOF
            Status.Items.Add(oRs1("Status").Value)
            oRs1.MoveNext()
        End While

        oRs1.Close()
        bizObject = Nothing
        ' Guarded because SLA may be empty at this point; the list is rebuilt to a single blank
        ' entry further down anyway.
        If SLA.Items.Count > 0 Then
            SLA.Items(0).Text = " "
            SLA.SelectedIndex = 0

        End If

        Product.Items.add(" ")
        Product.Items(0).Text = " "
        Version.Items.Clear()
        Platform.Items.Clear()
        Database.Items.Clear()
        StartDate.Text = ""

        CauseType.Items(0).Text = " "
        CauseType.SelectedIndex = 0

        Resolution.Text = ""
        ResolutionDate.Text = ""
        Duration.Text = ""

        ' A blank item is added first when the list is empty so that Items(0) and SelectedIndex =
        ' 0 cannot fail.
        If AssignedTo.Items.Count < 1 Then AssignedTo.Items.Add("")
        AssignedTo.Items(0).Text = " "
        AssignedTo.SelectedIndex = 0
        If AssignedToGroup.Items.Count < 1 Then AssignedToGroup.Items.Add("")
        AssignedToGroup.Items(0).Text = " "
        AssignedToGroup.SelectedIndex = 0

        IncidentID.Text = ""
        IncidentLabel.Text = ""

        RequestFieldLabel.Enabled = False
        RequestFieldValueLabel.Enabled = False
        RequestField.Enabled = False
        RequestFieldValue.Enabled = False
        RequestFieldDescriptionLabel.Enabled = False
        PreviousButton.Enabled = False
        NextButton.Enabled = False
        RequestFieldHeaderLabel.Enabled = False
        AddNewSetOfRequestFields.Enabled = False
        SaveAttributeButton.Enabled = False
        FinishRequest.Enabled = False
        ' The save button keeps its localized "Save" caption but stays enabled here; only the
        ' permission check at the end can disable it.
        SaveIncident.Text = Application.Item(Session("Language") & " Save")
        PrintIncident.Enabled = False


        CompanyDropDownList.Items.Clear()
        ' Only agent logins, plain or LDAP, get the full company list; every other login type gets
        ' just the blank entry.
        If (Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent") Then
            Dim intNoOfCompanies As Integer
            ' Starts at 1 because index 0 is the blank entry added next, so the first company row
            ' lands at index 1, the second at index 2, and so on.
            intNoOfCompanies = 1

            CompanyDropDownList.Items.Add(" ")
            bizObject = CreateObject("EasyAccess.biz")
            ' The "1=1" filter selects every company, capped at 99999 rows and ordered by
            ' CompanyID.
            oRs = bizObject.EAget("Company", "CompanyName, CompanyID", "1=1", 99999, "CompanyID", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not oRs.EOF Then oRs.MoveFirst()
            While Not oRs.EOF
                CompanyDropDownList.Items.Add(oRs("CompanyName").Value)
                CompanyDropDownList.Items(intNoOfCompanies).Text = CType(oRs.Fields("CompanyName").Value, String)
                ' Display text is the company name while the item value carries the CompanyID, so
                ' code reading SelectedValue gets the ID rather than the name.
                CompanyDropDownList.Items(intNoOfCompanies).Value = CType(oRs.Fields("CompanyID").Value, String)
                oRs.MoveNext()
                intNoOfCompanies = intNoOfCompanies + 1
            End While

            oRs.Close()
            bizObject = Nothing
        Else
            CompanyDropDownList.Items.Add(" ")
        End If


        ' The dependent lists are each left with one blank entry; this also discards the SLA,
        ' AssignedTo and AssignedToGroup text set earlier in this method.
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        SLA.Items.Clear()
        SLA.Items.Add(" ")
        AssignedToGroup.Items.Clear()
        AssignedToGroup.Items.Add(" ")
        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")
        Worklogs.Enabled = False
        Attach.Enabled = False

        ' Called after all lists are reset and before contact data is filled in, so anything it
        ' binds sees the blank form.
        BindData()

        'populate contact information
        If (Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact") Then
            Dim seconds As Object
            ContactID.SelectedIndex = 0 
            seconds = Replace(CType(Session("LoginID"), String), "'", "''")

            ' Server names are compared trimmed and upper-cased. The contact table path is taken
            ' when the directory server differs from the authentication server, when the login is
            ' a plain Contact, or when ContactViaLDAP is "Disabled".
            If CType(VB.UCase(VB.Trim(Session("LDAPServer"))), String) <> VB.UCase(VB.Trim(Session("LDAPAuthenticationServer"))) _
            OR Session("LoginType") = "Contact" OR Session("ContactViaLDAP") = "Disabled" Then
                bizObject = CreateObject("EasyAccess.biz")
                ' Only the first returned row is read; the 99 is the row cap passed to the query.
                oRs = bizObject.EAget("Contact", "*", "ContactID = '" & CType(seconds, String) & "'", 99, "ContactID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ContactID.Items.Clear()
                ' The contact list is replaced by a single entry holding the login ID, so the
                ' contact can only file for themselves.
                ContactID.Items.Add(Session("LoginID"))
                If Not oRs.EOF Then
                    oRs.MoveFirst()
                    If Not ((IsDBNull(oRs.Fields("FirstName").Value))) Then
                        FirstName.Text = CType(oRs.Fields("FirstName").Value, String)
                    End If

                    If Not ((IsDBNull(oRs.Fields("LastName").Value))) Then
                        LastName.Text = CType(oRs.Fields("LastName").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("CompanyName").Value))) Then
                        ' For contacts, CompanyDropDownList holds only the blank entry added
                        ' earlier, so the company name overwrites that entry's text instead of
                        ' selecting an item.
                        CompanyDropDownList.Items(0).Text = CType(oRs.Fields("CompanyName").Value, String)
                    End If

                    If Not ((IsDBNull(oRs.Fields("Phone").Value))) Then
                        Phone.Text = CType(oRs.Fields("Phone").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("EMail").Value))) Then
                        EMail.Text = CType(oRs.Fields("EMail").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("SLAName").Value))) Then
                        ' SLA.Items(0) exists because the SLA list was rebuilt with one blank
                        ' entry above.
                        SLA.Items(0).Text = CType(oRs.Fields("SLAName").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("StreetAddress").Value))) Then
                        Address.Text = CType(oRs.Fields("StreetAddress").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("City").Value))) Then
                        City.Text = CType(oRs.Fields("City").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("StateProv").Value))) Then
                        State.Items(0).Text = CType(oRs.Fields("StateProv").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("PCode").Value))) Then
                        Zip.Text = CType(oRs.Fields("PCode").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("DepartmentName").Value))) Then
                        LDAPDepartment.Text = CType(oRs.Fields("DepartmentName").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("SiteName").Value))) Then
                        LDAPSite.Text = CType(oRs.Fields("SiteName").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("BusinessUnitName").Value))) Then
                        BusinessUnit.Text = CType(oRs.Fields("BusinessUnitName").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("OrganizationName").Value))) Then
                        Organization.Text = CType(oRs.Fields("OrganizationName").Value, String)
                    End If

                End If
                oRs.Close()
                bizObject = Nothing
            ElseIf Session("LoginType") = "LDAP-Contact" AND CType(VB.UCase(VB.Trim(Session("LDAPServer"))), String) = VB.UCase(VB.Trim(Session("LDAPAuthenticationServer"))) _
            AND Session("ContactViaLDAP") = "Enabled" Then
                ContactID.Items.Clear()
                ContactID.Items.Add(Session("LoginID"))
                ' A late-bound ADO connection using the ADSI OLE DB provider, authenticating with
                ' the directory account stored in Session.
                oDbClass2 = CreateObject("AdoDb.Connection")
                oDbClass2.Provider = "ADsDSOObject"
                oDbClass2.Properties("User ID") = Session("LDAPUser")
                oDbClass2.Properties("Password") = Session("LDAPPassword")
                oDbClass2.Properties("Encrypt Password") = True
                oDbClass2.Open("ADs Provider")
                If InStr(CType(Session("LDAPServer"), String), "GC://") > 0 Then
                    strSecond = "<" & Session("LDAPServer") & ">;(sAMAccountName=" & Replace(CType(Session("LoginID"), String), "'", "''") & ");sAMAccountName,cn,st,sn,l,postalCode,streetAddress,givenname,telephoneNumber,mail,company,co,title,st,department,facsimileTelephoneNumber,info,physicalDeliveryOfficeName;subtree"
                Else
                    ' The command follows the ADSI dialect: base in angle brackets, then filter,
                    ' attribute list and scope, separated by semicolons; subtree searches below
                    ' the base.
                    strSecond = "<LDAP://" & Session("LDAPServer") & ">;(sAMAccountName=" & Replace(CType(Session("LoginID"), String), "'", "''") & ");sAMAccountName,cn,st,sn,l,postalCode,streetAddress,givenname,telephoneNumber,mail,company,co,title,st,department,facsimileTelephoneNumber,info,physicalDeliveryOfficeName;subtree"
                End If
                oRs = oDbClass2.Execute(strSecond)
                If Not oRs.EOF Then
                    oRs.MoveFirst()
                    ' First Name, Last Name and email are OK
                    If Not ((IsDBNull(oRs.Fields("sn").Value))) Then
                        LastName.Text = CType(oRs.Fields("sn").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("givenname").Value))) Then
                        FirstName.Text = CType(oRs.Fields("givenname").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("telephoneNumber").Value))) Then
                        Phone.Text = CType(oRs.Fields("telephoneNumber").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("streetAddress").Value))) Then
                        Address.Text = CType(oRs.Fields("streetAddress").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("l").Value))) Then
                        City.Text = CType(oRs.Fields("l").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("postalCode").Value))) Then
                        Zip.Text = CType(oRs.Fields("postalCode").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("mail").Value))) Then
                        EMail.Text = CType(oRs.Fields("mail").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("company").Value))) Then
                        ' Guards against an empty company list, then writes the directory's
                        ' company into the first item's text rather than matching an existing
                        ' company.
                        If CompanyDropDownList.Items.Count < 1 Then CompanyDropDownList.Items.Add("")
                        CompanyDropDownList.SelectedIndex = 0
                        CompanyDropDownList.SelectedItem.Text = CType(oRs.Fields("company").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("st").Value))) Then
                        State.Items(0).Text = CType(oRs.Fields("st").Value, String)
                        State.SelectedIndex = 0
                    End If
                    If Not ((IsDBNull(oRs.Fields("department").Value))) Then
                        LDAPDepartment.Text = CType(oRs.Fields("department").Value, String)
                    End If
                    If Not ((IsDBNull(oRs.Fields("physicalDeliveryOfficeName").Value))) Then
                        LDAPSite.Text = CType(oRs.Fields("physicalDeliveryOfficeName").Value, String)
                    End If
                End If
                oRs.Close()
                ' The directory connection is closed here because it is opened fresh on each call.
                oDbClass2.Close()
                
            End if
            
            ' If contact, then populate the drop down list
            ' Added values to the sql statement.
            AssetDropDownList.Items.Clear()
            ' The asset list always starts with a blank entry and then lists assets whose Owner
            ' equals this login, skipping rows with a null Asset.
            AssetDropDownList.Items.Add(" ")
            bizObject = CreateObject("EasyAccess.biz")
            
            ' 2.0.1 - recreating relationships to category and contact
            oRs = bizObject.getContactAssetList("Owner = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            
            If Not oRs.EOF Then oRs.MoveFirst()
            While Not oRs.EOF
                If Not ((IsDBNull(oRs.Fields("Asset").Value))) Then
                    AssetDropDownList.Items.Add(oRs("Asset").Value)
                End If
                oRs.MoveNext()
            End While

            oRs.Close()
            bizObject = Nothing
            
        End If


        Product.Items.Clear()
        Product.Items.Add(" ")
        bizObject = CreateObject("EasyAccess.biz")
        ' With a selected company, products for that company name are allowed too; in both
        ' branches products with no company, or whose company matches a group this login belongs
        ' to, are included.
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            ' The trailing "Group by Product" sits inside the filter string, so each product
            ' appears once; results are capped at 9999 and sorted ascending.
            oRs = bizObject.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) And ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "'))))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            oRs = bizObject.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        If Not oRs.EOF Then oRs.MoveFirst()
        While Not oRs.EOF
            Product.Items.Add(oRs("Product").Value)
            oRs.MoveNext()
        End While

        oRs.Close()
        bizObject = Nothing
        'remove session might have been created.
        Session.Remove("CommonRequest")

        'Action Item History 100344  
        If CheckPermissions( Replace(CType(Session("LoginID"), String), "'", "''"), "Force Common Request", "Incident") _
            Or CheckPermissions( Replace(CType(Session("LoginID"), String), "'", "''"), "Force Common Request", "Change") _
            Or CheckPermissions( Replace(CType(Session("LoginID"), String), "'", "''"), "Force Common Request", "Requisition") Then
            ' Runs when CheckPermissions returns true for "Force Common Request" in any of the
            ' Incident, Change or Requisition modules, and it overrides the earlier
            ' RequestType.Enabled = True.
            SaveIncident.Enabled = False
            RequestType.Enabled = False
        End If

        ' Target of the On Error jump; nothing runs after it, so on an error the method simply
        ' ends.
        ErrorHandler:
    End Function

End Class
