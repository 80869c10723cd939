Option Strict Off

Imports System.data
Imports System.data.sqlclient
Imports System.Web.UI

Partial Public Class ServiceRequest
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Copies the request on the page into a new Incident or Change record. It builds "Column =
    ''' value" fragments from the contact record or the form, saves them through the business object
    ''' and runs the notification, SLA, approval and assignment checks against the new ID. It then
    ''' copies the source request's attributes and redirects back to ServiceRequest.aspx.
    ''' </summary>
    Private Sub CopyToNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToNew.Click
        ' Errors jump to errorhandler only when Tracing is "False". Otherwise they propagate to
        ' ASP.NET.
        If Session("Tracing") = "False" Then 'check Tracing
            On Error GoTo errorhandler
        End If
        Dim CreatedBy As String
        Dim wkContactID As String
        Dim strSearchString As String
        Dim wkDate As DateTime
        Dim numIncidents As Long
        Dim rstUser As New ADODB.Recordset
        Dim wkAttributeID As Long
        Dim rstAttribs As New ADODB.Recordset

        Dim wkCustFields() As Object

        ' The request currently locked becomes the copy source, and the lock keys are cleared
        ' before the new record exists. The source ID is later written as Outbound and used to
        ' read its attributes.
        Session.Remove("PreDefinedServiceRequestID")
        Session.Add("PreDefinedServiceRequestID", Session("RecordLockServiceRequestID"))
        Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
        Session.Remove("RecordLockServiceRequestID")
        Session.Remove("QuickTicket")

        Dim StartTime, ResolutionTime As DateTime
        Dim sSLA As String
        Dim objADOSLA As Object
        Dim CallResInMinutes As Double
        Dim objADO As Object
        Dim EnableNotification As Boolean
        Dim EscalationActionSuspended As Object
        Dim AssignmentCountChecked As Boolean
        Dim strAssignedTo As String
        Dim sFieldValue As String
        ' Only the request type "Change Request" saves into the Change module. Every other type,
        ' including an empty one, saves as an Incident.
        Dim wkModule As String = IIf(Session("RecordLockPreDefinedServiceRequestType") = "Change Request", "Change", "Incident") ' a change request is copied as a change

        'check permissions        
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False And Session("LoginType") <> "LDAP-Contact" Then
            ' Reached only when the permission check fails and the login is not LDAP-Contact. The
            ' message is rendered as a client-side VBScript MsgBox, with its text looked up per
            ' language in Application state.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to create an Incident.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script" & ">"
            Exit Sub
        End If

        ' Each slot index is tied to one column, so the Change renaming further down can rewrite
        ' fragments by position. Slots never assigned stay Nothing.
        ReDim wkCustFields(255)
        ' Quotes are doubled because each value is placed inside a quoted SQL literal.
        wkCustFields(0) = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
        wkContactID = Replace(Session("LoginID"), "'", "''")

        ' Contact logins take their details from their own Contact row. Other logins take them
        ' from the fields already on the page.
        If Session("LoginType") = "Contact" Then
            'get contact information
            objADO = CreateObject("EasyAccess.biz")
            rstUser = objADO.EAget("Contact", "*", "ContactID = '" & wkContactID & "'", 99, "ContactID", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ContactID.Items.Clear()
            ContactID.Items.Add(Session("LoginID"))

            ' With no matching Contact row, only slot 0 is filled from this block. The company,
            ' department, site and similar slots then stay unset.
            If rstUser.EOF <> True Then
                rstUser.MoveFirst()
                If IsDBNull(rstUser.Fields("FirstName").Value) <> True Then
                    FirstName.Text = rstUser.Fields("FirstName").Value
                    wkCustFields(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
                End If
                If IsDBNull(rstUser.Fields("LastName").Value) <> True Then
                    LastName.Text = rstUser.Fields("LastName").Value
                    wkCustFields(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
                End If
                If IsDBNull(rstUser.Fields("CompanyName").Value) <> True Then
                    ' The text of item 0 is overwritten rather than a new item added, so the list
                    ' shows the contact's company in its first position.
                    CompanyDropDownList.Items(0).Text = rstUser.Fields("CompanyName").Value
                    wkCustFields(26) = "CompanyName = '" & Replace(rstUser.Fields("CompanyName").Value, "'", "''") & "'"
                Else
                    wkCustFields(26) = "CompanyName = ''"
                End If
                If IsDBNull(rstUser.Fields("Phone").Value) <> True Then
                    Phone.Text = rstUser.Fields("Phone").Value
                    wkCustFields(17) = "ContactPhone = '" & Replace(Phone.Text, "'", "''") & "'"
                End If
                If IsDBNull(rstUser.Fields("EMail").Value) <> True Then
                    EMail.Text = rstUser.Fields("EMail").Value
                    wkCustFields(18) = "ContactEMail = '" & Replace(EMail.Text, "'", "''") & "'"
                End If

                'get default SLA, overwrite select list based on value
                If IsDBNull(rstUser.Fields("SLAName").Value) <> True Then
                    ' The contact's SLA only relabels item 0 here. Slot 9 is filled later from
                    ' whichever SLA item is selected.
                    SLA.Items(0).Text = rstUser.Fields("SLAName").Value
                End If

                If IsDBNull(rstUser.Fields("StreetAddress").Value) <> True Then
                    Address.Text = rstUser.Fields("StreetAddress").Value
                    wkCustFields(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
                End If
                If IsDBNull(rstUser.Fields("City").Value) <> True Then
                    City.Text = rstUser.Fields("City").Value
                    wkCustFields(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
                End If
                If IsDBNull(rstUser.Fields("StateProv").Value) <> True Then
                    State.Items(0).Text = rstUser.Fields("StateProv").Value
                    wkCustFields(5) = "State = '" & Replace(State.SelectedItem.Text, "'", "''") & "'"
                End If
                If IsDBNull(rstUser.Fields("PCode").Value) <> True Then
                    Zip.Text = rstUser.Fields("PCode").Value
                    wkCustFields(6) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"
                End If

                If IsDBNull(rstUser.Fields("DepartmentName").Value) <> True Then
                    LDAPDepartment.Text = rstUser.Fields("DepartmentName").Value
                    ' For department, site, business unit and organization, a null value is
                    ' written as an empty string. For address fields, a null leaves the slot
                    ' unset.
                    wkCustFields(30) = "Department = '" & Replace(rstUser.Fields("DepartmentName").Value, "'", "''") & "'"
                Else
                    wkCustFields(30) = "Department  = ''"
                End If
                If IsDBNull(rstUser.Fields("SiteName").Value) <> True Then
                    LDAPSite.Text = rstUser.Fields("SiteName").Value
                    wkCustFields(31) = "Site = '" & Replace(LDAPSite.Text, "'", "''") & "'"
                Else
                    wkCustFields(31) = "Site  = ''"
                End If
                If IsDBNull(rstUser.Fields("BusinessUnitName").Value) <> True Then
                    BusinessUnit.Text = rstUser.Fields("BusinessUnitName").Value
                    wkCustFields(32) = "BusinessUnit = '" & Replace(BusinessUnit.Text, "'", "''") & "'"
                Else
                    wkCustFields(32) = "BusinessUnit  = ''"
                End If
                If IsDBNull(rstUser.Fields("OrganizationName").Value) <> True Then
                    Organization.Text = rstUser.Fields("OrganizationName").Value
                    wkCustFields(33) = "Organization = '" & Replace(Organization.Text, "'", "''") & "'"
                Else
                    wkCustFields(33) = "Organization  = ''"
                End If

            End If
            rstUser.Close()
            objADO = Nothing
        Else
            'is available from before
            wkCustFields(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'"
            wkCustFields(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
            wkCustFields(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"

            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                wkCustFields(26) = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            Else
                wkCustFields(26) = "CompanyName = ''"
            End If

            wkCustFields(17) = "ContactPhone = '" & Replace(Phone.Text, "'", "''") & "'"
            wkCustFields(18) = "ContactEmail = '" & Replace(EMail.Text, "'", "''") & "'"
            wkCustFields(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
            wkCustFields(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
            If Not IsNothing(State.SelectedItem) Then
                wkCustFields(5) = "State = '" & Replace(State.SelectedItem.Text, "'", "''") & "'"
            Else
                wkCustFields(5) = "State = ''"
            End If
            wkCustFields(6) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"
        End If

        ' Priority stores the item's value, while Status stores its displayed text.
        wkCustFields(7) = "Priority = '" & Replace(Priority.SelectedItem.Value, "'", "''") & "'"
        wkCustFields(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"

        ' With no SLA selected, "Default SLA" is saved and also added to the list, so the page can
        ' show it.
        If Not IsNothing(SLA.SelectedItem) Then
            wkCustFields(9) = "SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
        Else
            wkCustFields(9) = "SLAName = 'Default SLA'"
            SLA.Items.Add("Default SLA")
        End If

        ' A blank product is saved as SQL NULL. Version, platform and database treat only a
        ' single-space item as blank and save an empty string. With no selection at all, the slot
        ' is left unset.
        If Not IsNothing(Product.SelectedItem) Then
            If Trim(Product.SelectedItem.Value) <> "" Then
                wkCustFields(11) = "Product = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
            Else
                wkCustFields(11) = "Product = NULL"
            End If
        End If

        If Not IsNothing(Version.SelectedItem) Then
            If Version.SelectedItem.Value <> " " Then
                wkCustFields(12) = "Version = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
            Else
                wkCustFields(12) = "Version = ''"
            End If
        End If

        If Not IsNothing(Platform.SelectedItem) Then
            If Platform.SelectedItem.Value <> " " Then
                wkCustFields(13) = "Platform = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
            Else
                wkCustFields(13) = "Platform = ''"
            End If
        End If

        If Not IsNothing(Database.SelectedItem) Then
            If Database.SelectedItem.Value <> " " Then
                wkCustFields(14) = "DB = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
            Else
                wkCustFields(14) = "DB = ''"
            End If
        End If


        wkCustFields(15) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"

        wkDate = Now()
        ' The copy's start date is the current time, not the source's start date. The parts are
        ' not zero-padded, so month 3 is written as 3 rather than 03.
        wkCustFields(16) = "StartDate = '" & DatePart("yyyy", wkDate) & "-" & DatePart("m", wkDate) & "-" & DatePart("d", wkDate) & " " & DatePart("h", wkDate) & ":" & DatePart("n", wkDate) & ":" & DatePart("s", wkDate) & "'"

        ' The single-space item stands for "no agent", so it saves an empty assignee.
        If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
            wkCustFields(19) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
        Else
            wkCustFields(19) = "AssignedTo = ''"
        End If

        'reload groups
        If (IsNothing(AssignedToGroup.SelectedItem) OrElse Trim(AssignedToGroup.SelectedItem.Text) = "") AndAlso Session("GroupAssignments") = "Enabled" Then
            ' The four product tiers are collected in order: product, version, platform, database.
            ' A single-space selection becomes an empty string.
            Dim sProduct() As Object
            ReDim sProduct(4)
            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then
                sProduct(0) = Product.SelectedItem.Value
            Else
                sProduct(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then
                sProduct(1) = Version.SelectedItem.Value
            Else
                sProduct(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then
                sProduct(2) = Platform.SelectedItem.Value
            Else
                sProduct(2) = ""
            End If
            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then
                sProduct(3) = Database.SelectedItem.Value
            Else
                sProduct(3) = ""
            End If
            objADO = CreateObject("EasyAccess.biz")
            ' Groups are looked up for "Incident" only when the type is "Incident Request". Every
            ' other type uses "Change".
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
                rstAttribs = objADO.getAssignToGroup("Incident", sProduct, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                rstAttribs = objADO.getAssignToGroup("Change", sProduct, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ' The rebuilt list holds only the looked-up groups, with no blank entry. A
            ' DropDownList with items reports item 0 as selected, so for groups A and B, group A
            ' is what slot 20 saves.
            AssignedToGroup.Items.Clear()
            Do While rstAttribs.EOF <> True
                AssignedToGroup.Items.Add(rstAttribs.Fields("GroupName").Value)
                rstAttribs.MoveNext()
            Loop
            rstAttribs.Close()
            objADO = Nothing
        End If

        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                wkCustFields(20) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
            Else
                wkCustFields(20) = "AssignedToGroup = ''"
            End If
        Else
            wkCustFields(20) = "AssignedToGroup = ''"
        End If

        If Not IsNothing(CauseType.SelectedItem) Then
            If Trim(CauseType.SelectedItem.Text) <> "" Then
                wkCustFields(21) = "CauseType = '" & Replace(CauseType.SelectedItem.Text, "'", "''") & "'"
            Else
                wkCustFields(21) = "CauseType = ''"
            End If
        Else
            wkCustFields(21) = "CauseType = ''"
        End If

        If Resolution.Text <> "" Then
            wkCustFields(23) = "ResolutionSummary = '" & Replace(Resolution.Text, "'", "''") & "'"
        Else
            wkCustFields(23) = "ResolutionSummary  = ''"
        End If

        ' When the page already shows a request ID, the displayed submitter is kept. Otherwise the
        ' login ID is used. Submitter.Text is overwritten with the login only after this slot is
        ' built.
        If IncidentID.Text <> "" And Not IsNothing(IncidentID) Then
            wkCustFields(24) = "Submitter = '" & Replace(Submitter.Text, "'", "''") & "'"
        Else
            wkCustFields(24) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
        End If

        ' With no asset selected, or the single-space item, slot 25 stays unset and no asset link
        ' is written.
        If Not IsNothing(AssetDropDownList.SelectedItem) AndAlso AssetDropDownList.SelectedItem.Value <> " " Then
            wkCustFields(25) = "IncidentAssetID = '" & Replace(AssetDropDownList.SelectedItem.Value, "'", "''") & "'"
        End If

        ' Inbound marks the copy as coming from a service request only when an ID was loaded on
        ' the page.
        If IncidentID.Text <> "" And Not IsNothing(IncidentID.Text) Then
            wkCustFields(27) = "Inbound = 'ServiceRequest'"
        Else
            wkCustFields(27) = ""
        End If

        ' The Outbound link to the source is written only when the source ID is numeric, because
        ' it is placed into the fragment unquoted.
        If Not IsNothing(Session("PreDefinedServiceRequestID")) Then
            If IsNumeric(Session("PreDefinedServiceRequestID")) Then
                wkCustFields(28) = "Outbound = '" & Session("PreDefinedServiceRequestID") & "'"
            Else
                wkCustFields(28) = ""
            End If
        Else
            wkCustFields(28) = ""
        End If

        'handle duration calculation
        If (Status.SelectedItem.Text = Application(Session("Language") & " Closed") Or Status.SelectedItem.Text = Application(Session("Language") & " Resolved")) AndAlso StartDate.Text <> "" And Not IsNothing(StartDate.Text) And ResolutionDate.Text <> "" And Not IsNothing(ResolutionDate.Text) Then

            ' A duration is computed only for Closed or Resolved (in the session language) with
            ' both dates filled in. CDate parses the dates with the current culture.
            StartTime = CDate(StartDate.Text)
            ResolutionTime = CDate(ResolutionDate.Text)
            ' The single-space SLA item means none was chosen, so the outage is measured against
            ' "Default SLA".
            sSLA = SLA.SelectedItem.Value
            If sSLA = " " Then
                sSLA = "Default SLA"
            End If

            objADOSLA = CreateObject("EasyAccess.biz")
            ' CalculateOutage returns minutes, counted against the SLA between start and
            ' resolution time.
            CallResInMinutes = objADOSLA.CalculateOutage(StartTime, ResolutionTime, sSLA)
            objADOSLA = Nothing

            ' Minutes are converted to hours, so 90 minutes becomes 1.5.
            Duration.Text = CallResInMinutes / 60

            ' The text follows the server culture and may use a comma, so "1,5" is turned into
            ' "1.5" to form a valid numeric SQL literal.
            wkCustFields(34) = "CallDuration = " & Replace(Duration.Text, ",", ".")

        End If

        Submitter.Text = Session("LoginID")
        CreatedBy = Session("LoginID")
        sFieldValue = ""
        Dim dtNow As Date = Now
        ' One timestamp feeds CreateDate and LastModifiedDate, so both are equal on the new
        ' record.
        sFieldValue = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        wkCustFields(35) = "CreateDate = '" & Trim(sFieldValue) & "'"
        wkCustFields(36) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        wkCustFields(37) = "LastModifiedDate = '" & Trim(sFieldValue) & "'"

        If wkModule = "Change" Then
            ' The Change table's names for these columns, as the page's change save writes them; it has no
            ' cause type, outbound link or call duration.
            wkCustFields(6) = Replace(wkCustFields(6), "Zip =", "ZipCode =")
            wkCustFields(11) = Replace(wkCustFields(11), "Product =", "Tier1 =")
            wkCustFields(12) = Replace(wkCustFields(12), "Version =", "Tier2 =")
            wkCustFields(13) = Replace(wkCustFields(13), "Platform =", "Tier3 =")
            wkCustFields(14) = Replace(wkCustFields(14), "DB =", "Tier4 =")
            wkCustFields(17) = Replace(wkCustFields(17), "ContactPhone =", "Phone =")
            ' The match is case-insensitive because slot 18 is written as "ContactEMail" for
            ' contacts and "ContactEmail" for other logins.
            wkCustFields(18) = Replace(wkCustFields(18), "ContactEMail =", "EMail =", , , CompareMethod.Text)
            ' Matched without " =" because slot 23 can hold "ResolutionSummary  =" with two
            ' spaces.
            wkCustFields(23) = Replace(wkCustFields(23), "ResolutionSummary", "CompletionType")
            wkCustFields(25) = Replace(wkCustFields(25), "IncidentAssetID =", "ChangeAssetID =")
            wkCustFields(26) = Replace(wkCustFields(26), "CompanyName =", "Company =")
            wkCustFields(21) = "" : wkCustFields(28) = "" : wkCustFields(34) = ""
        End If

        objADO = CreateObject("EasyAccess.biz")
        ' EASave is given the module as table name and "<module>ID" as key column. Its return
        ' value is taken as the new record's ID.
        numIncidents = objADO.EASave(wkModule, wkModule & "ID", wkCustFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objADO = Nothing

        IncidentID.Text = numIncidents
        IncidentLabel.Text = "RequestID " & CStr(numIncidents)

        Dim wkResolutionID As VariantType
        Dim strLoginID As String

        ' The lock keys now point at the new record, so the reload after the redirect opens the
        ' copy.
        Session.Remove("RecordLockServiceRequestID")
        Session.Add("RecordLockServiceRequestID", numIncidents)
        Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
        Session.Add("RecordLockServiceRequestIDTryAndGetLock", numIncidents)

        wkResolutionID = CInt(IncidentID.Text)
        strLoginID = Session("LoginID")

        objADO = CreateObject("EasyAccess.biz")
        ' Notification, SLA and predefined approval checks run only after the save, because each
        ' needs the new ID.
        EnableNotification = objADO.CheckNotificationCriteria(wkResolutionID, strLoginID, wkModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objADO = Nothing

        'updating sla information
        objADO = CreateObject("EasyAccess.biz")
        EscalationActionSuspended = objADO.checkSLA(wkResolutionID, wkModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objADO = Nothing

        objADO = CreateObject("EasyAccess.biz")
        EscalationActionSuspended = objADO.checkPreDefinedApprovals(wkResolutionID, wkModule, strLoginID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objADO = Nothing

        If IsNothing(AssignedToGroup.SelectedItem) = False And IsNothing(AssignedToGroup.SelectedItem) = False Then

            ' An agent is auto-assigned only when none was chosen, agent assignments are enabled
            ' and a non-blank group is selected.
            If (IsNothing(AssignedTo.SelectedItem) OrElse Trim(AssignedTo.SelectedItem.Text) = "") And Session("AgentAssignments") = "Enabled" And Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                Dim strAssignedToGroupName As String
                strAssignedToGroupName = AssignedToGroup.SelectedItem.Text
                objADO = CreateObject("EasyAccess.biz")
                strAssignedTo = objADO.AssignToAgent(wkModule, wkResolutionID, strAssignedToGroupName, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objADO = Nothing

            End If
        End If

        If Session("AgentAssignments") = "Enabled" Then
            objADO = CreateObject("EasyAccess.biz")
            ' When agent assignments are enabled, the assignment count check runs after any
            ' auto-assignment above.
            AssignmentCountChecked = objADO.checkAssignmentCount(Session("LoginType"), Session("LoginID"), Session.SessionID)
            objADO = Nothing
        End If

        Dim wkSourceID As Object = Session("PreDefinedServiceRequestID") ' ClearDirtyData drops these keys; the copy's custom fields and the reload need them
        ClearDirtyData()
        Session("PreDefinedServiceRequestID") = wkSourceID
        Session("RecordLockServiceRequestID") = numIncidents
        Session("RecordLockServiceRequestIDTryAndGetLock") = numIncidents

        ' The save button is relabelled, and worklogs and attachments are enabled, now that a
        ' request ID exists.
        SaveIncident.Text = Application(Session("Language") & " Modify Request")
        'enable the Tabs
        Worklogs.Enabled = True
        Attach.Enabled = True

        'Big Loop for all custom Attributes
        rstAttribs = New ADODB.Recordset()
        ' The array is reset so no incident fragments leak into the attribute rows built below.
        ReDim wkCustFields(255)

        'get attributes
        objADO = CreateObject("EasyAccess.biz")
        ' The source request's attributes are read in ascending AttributeID order, so the copies
        ' are created in the same order.
        rstAttribs = objADO.EAGet("Attribute", "*", "EAModule = '" & wkModule & "' and EAModuleID = " & Session("PreDefinedServiceRequestID"), 9999, "AttributeID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Do While rstAttribs.EOF <> True
            wkCustFields(0) = "Attribute = '" & Replace(rstAttribs.Fields("Attribute").Value, "'", "''") & "'"
            wkCustFields(1) = "AttributeValue = '" & Replace(Trim(rstAttribs.Fields("AttributeValue").Value), "'", "''") & "'"
            wkCustFields(2) = "EAModule = '" & wkModule & "'"
            ' RecordLockServiceRequestID holds the new ID by now, so every copied attribute is
            ' attached to the new request.
            wkCustFields(3) = "EAModuleID = " & Session("RecordLockServiceRequestID")
            wkCustFields(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            If Trim(CStr(Now())).Length > 0 And IsDate(Now()) Then
                sFieldValue = ""
                ' The timestamp comes from dtNow, taken before the save, so attribute rows share
                ' the request's CreateDate.
                sFieldValue = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                wkCustFields(6) = "LastModifiedDate = '" & Trim(sFieldValue) & "'"
            Else
                wkCustFields(6) = "LastModifiedDate = NULL"
            End If

            ' LastModifiedBy is written only for a non-empty login ID. Otherwise slot 8 keeps
            ' whatever an earlier iteration put there.
            If Trim(Session("LoginID")).Length > 0 Then
                wkCustFields(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If

            strSearchString = "AttributeID = " & Session("RecordLockIncidentAttributeID")

            strLoginID = Replace(Session("LoginID"), "'", "''")
            wkAttributeID = Session("RecordLockIncidentAttributeID")
            objADO = CreateObject("EasyAccess.biz")
            ' Each attribute is inserted as a new row. The returned attribute ID is then given to
            ' the notification check for the "Attribute" module.
            wkAttributeID = objADO.EASave("Attribute", "AttributeID", wkCustFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objADO = Nothing

            'check Notication Criteria
            objADO = CreateObject("EasyAccess.biz")
            EscalationActionSuspended = objADO.CheckNotificationCriteria(wkAttributeID, Replace(Session("LoginID"), "'", "''"), "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objADO = Nothing

            rstAttribs.MoveNext()
        Loop
        rstAttribs.Close()
        objADO = Nothing
        ' Response.Redirect ends the request by raising ThreadAbortException. When the error
        ' handler is active, that exception lands in errorhandler.
        Response.Redirect("ServiceRequest.aspx")

' Return keeps the normal path from falling into the error handler.
Return
errorhandler:
        ' The redirect's ThreadAbortException is ignored. For other errors, quotes are doubled and
        ' CR/LF become spaces so the text fits in a one-line VBScript string.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        ' State 0 is ADO's closed state, so the contact recordset is closed only when an error
        ' left it open.
        If Not rstUser Is Nothing AndAlso rstUser.State <> 0 Then rstUser.Close()
    End Sub

End Class
