Imports System.Web.UI.WebControls

Partial Class KnownError
    Inherits System.Web.UI.Page


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When the session's Tracing value is "False", any runtime error below jumps to
        ' TraceOffErrorHandler and the rest of the load is skipped without a message. With tracing
        ' on, errors are raised normally.
        If Session("Tracing") = "False" Then
            On Error GoTo TraceOffErrorHandler
        End If

        ' Contacts never use this page. Every check after this point assumes an agent-type login.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then 'If this user is a contact forward in the frameset
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""


        'Set the language
        If Not IsNothing(Session("LCID")) Then
            ' An LCID of 0 is skipped. A nonzero value sets the session culture, which shapes how
            ' the dates and numbers written into text boxes below are formatted.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' A missing LoggedIn entry means the session was lost, so the login page is told this was
        ' a timeout.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Read access is checked against the "Incident" module. The login ID has its quotes
        ' doubled because CheckPermissions receives it as SQL text.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            Response.Redirect("Contact.aspx")
        End If

        ' LDAP agents are exempt from the StillLoggedIn check. Every other login type must pass
        ' it.
        If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If

        'Fill in the tooltips only the first time.
        If Not (Page.IsPostBack) Then
            loadtooltips()
        End If

        Dim Find As Boolean
        Dim Rst As New ADODB.Recordset, Rst2 As New ADODB.Recordset
        Dim Obj, CurrentKnownErrorID, TempArray()
        Dim RecordLock, LockOwner As String
        Dim TempProduct, Temp As String

        '*******************Load Status Drop Down**********************
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            Rst = Obj.getStatusList("KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rst.EOF Then
                Rst.MoveFirst()
            End If

            While Not Rst.EOF
                Status.Items.Add(Rst.Fields("Status").Value)
                Rst.MoveNext()
            End While
            Rst.Close()
            Obj = Nothing
        End If

        ' This is the only StatusReason item added here. Item 0 must exist before the record's
        ' StatusReason is written into it.
        If StatusReason.Items.Count < 1 Then StatusReason.Items.Add(" ")


        '*******************Load Priority Dropdown*********************
        If Priority.Items.Count < 1 Then
            Priority.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            Rst = Obj.getPriorityList("KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The priority list is sorted in the recordset by ID, whatever order getPriorityList
            ' returned.
            Rst.Sort = "PriorityID Asc"
            If Not Rst.EOF Then
                Rst.MoveFirst()
            End If

            While Not Rst.EOF
                Priority.Items.Add(New ListItem(Rst.Fields("PriorityID").Value))
                Rst.MoveNext()
            End While
            Rst.Close()
            Obj = Nothing
        End If

        '*******************Load Impact Dropdown*********************
        If Impact.Items.Count < 1 Then
            Impact.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")

            Rst = Obj.EAGet("Impact", "Impact", "EAModule='KnownError'", 9999, "Impact Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rst.EOF Then
                Rst.MoveFirst()
            End If

            While Not Rst.EOF
                Impact.Items.Add(New ListItem(Rst.Fields("Impact").Value))
                Rst.MoveNext()
            End While
            Rst.Close()
            Obj = Nothing
        End If

        '*******************Load Category Dropdown*********************
        If Category.Items.Count < 1 Then
            Category.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            Rst = Obj.EAGet("Category", "Category", "EAModule='KnownError'", 9999, "Category Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rst.EOF Then
                Rst.MoveFirst()
            End If
            While Not Rst.EOF
                Category.Items.Add(New ListItem(Rst.Fields("Category").Value))
                Rst.MoveNext()
            End While
            Rst.Close()
            Obj = Nothing
        End If

        '*******************Load Urgency Dropdown*********************

        If Urgency.Items.Count < 1 Then
            Urgency.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            Rst = Obj.eaget("Urgency", "Urgency", "EAModule='KnownError'", 9999, "UrgencyID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rst.EOF Then
                Rst.MoveFirst()
            End If
            While Not Rst.EOF
                Urgency.Items.Add(New ListItem(Rst.Fields("Urgency").Value))
                Rst.MoveNext()
            End While
            Rst.Close()
            Obj = Nothing
        End If

        '******************Load View Access Dropdown*****************
        If ViewAccess.Items.Count < 1 Then
            ViewAccess.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            Rst = Obj.eaget("ViewAccess", "ViewAccess", "EAModule='KnownError'", 9999, "ViewAccessID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rst.EOF Then
                Rst.MoveFirst()
            End If

            While Not Rst.EOF
                ViewAccess.Items.Add(New ListItem(Rst.Fields("ViewAccess").Value))
                Rst.MoveNext()
            End While
            Rst.Close()
            Obj = Nothing
        End If

        '***********************Load Manager*****************
        If Manager.Items.Count < 1 Then
            Manager.Items.Clear()
            Manager.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            Rst = Obj.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rst.EOF Then
                Rst.MoveFirst()
                While Not Rst.EOF
                    Manager.Items.Add(Rst.Fields("AgentID").Value)
                    Rst.MoveNext()
                End While
            End If
            Rst.Close()
            Obj = Nothing
        End If

        '*******************Load Product Dropdown*********************
        'When loading the initial page load the product drop down from the database.
        If Product.Items.Count < 1 Then
            Product.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            ' This offers products tagged for Incident or for no module. A product qualifies when
            ' it has no company, or its company names a group the agent belongs to. The GROUP BY
            ' inside the where text removes duplicate product names. The login ID is quote-doubled
            ' because it is concatenated into SQL.
            Rst = Obj.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not Rst.EOF Then
                Rst.MoveFirst()
            End If
            While Not Rst.EOF
                Product.Items.Add(Rst.Fields("Product").Value)
                Rst.MoveNext()
            End While
            Rst.Close()
            Obj = Nothing
        End If

        'Add the blank entry to the Version, Platform and Database Drop Down.
        If Version.Items.Count < 1 Then Version.Items.Add(" ")
        If Platform.Items.Count < 1 Then Platform.Items.Add(" ")
        If Database.Items.Count < 1 Then Database.Items.Add(" ")

        '********************Load Vendor SLA Combo Box*********************************
        If VendorSLA.Items.Count < 1 Then
            VendorSLA.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            Rst = Obj.getSLAShortList("KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rst.EOF Then
                Rst.MoveFirst()
            End If

            While Not Rst.EOF
                VendorSLA.Items.Add(Rst.Fields("SLAName").Value)
                Rst.MoveNext()
            End While
            Rst.Close()
            Obj = Nothing
        End If

        '********************Load the SLA Drop Down************************************
        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            Rst = Obj.getSLAShortList("KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rst.EOF Then
                Rst.MoveFirst()
            End If

            While Not Rst.EOF
                SLA.Items.Add(Rst.Fields("SLAName").Value)
                Rst.MoveNext()
            End While
            Rst.Close()
            Obj = Nothing
        End If

        'Only agents get the full list of companies in the company combo box.
        If Session("LoginType") = "Agent" Then
            'V1.3.3 Updated Dropdowns to only fill in once.
            If CompanyDropDownList.Items.Count < 1 Then
                ' Index starts at 1 because the blank sits at 0. Each company is then addressed by
                ' its position: the first company is at 1, the second at 2.
                Dim Index As Integer
                Index = 1
                CompanyDropDownList.Items.Add(" ")

                Obj = CreateObject("EasyAccess.biz")
                Rst = Obj.EAget("Company", "*", "1=1", 99999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not Rst.EOF Then
                    Rst.MoveFirst()
                End If

                While Not Rst.EOF
                    CompanyDropDownList.Items.Add(Rst.Fields("CompanyName").Value)
                    'Need this to have the DB value link with the display value
                    CompanyDropDownList.Items(Index).Text() = Rst.Fields("CompanyName").Value
                    CompanyDropDownList.Items(Index).Value() = Rst.Fields("CompanyName").Value
                    Rst.MoveNext()
                    Index = Index + 1
                End While

                Rst.Close()
                Obj = Nothing
            End If
        Else
            If CompanyDropDownList.Items.Count < 1 Then CompanyDropDownList.Items.Add(" ")
        End If

        '******************************Load Group Drop Down*************************************************
        If AssignedToGroup.Items.Count < 2 Then
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            Rst = Obj.EAGet("Groups", "*", "GroupStatus <> 'Inactive' and GroupName <> 'Contacts'", 99999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rst.EOF Then
                Rst.MoveFirst()
            End If
            While Not Rst.EOF
                AssignedToGroup.Items.Add(Rst.Fields("GroupName").Value)
                Rst.MoveNext()
            End While
            Rst.Close()
            Obj = Nothing
        End If




        '******************************Load Assignedto Drop Down********************************************
        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Clear()
            AssignedTo.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            Rst = Obj.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rst.EOF Then
                Rst.MoveFirst()
                While Not Rst.EOF
                    AssignedTo.Items.Add(Rst.Fields("AgentID").Value)
                    Rst.MoveNext()
                End While
            End If
            Rst.Close()
            Obj = Nothing
        End If

        ' The flag is consumed here. Resetting it to "False" stops the next load from wiping the
        ' form again.
        If Session("StartNewKnownError") = "True" Then
            'New Known Error button was pressed
            ClearDirtyData()
            ClearKnownError()
            'Set the Start a New Known Error session variable back to false.
            Session.Remove("StartNewKnownError")
            Session.Add("StartNewKnownError", "False")
        End If

        'The user must press the find button to get a list of knownerrors,
        'therefore there is no need to instantialize the recordset in the Page Load Event.
        If Session("Language") <> "English" And Not (Page.IsPostBack) Then
            Translate()
        End If

        ' Display text comes from Application entries keyed by the language name plus the English
        ' phrase.
        KnownErrorDBIDLabel.Text = Application.Item(Session("Language") & " Known Error")

        'Instantiate the variable Obj to run the VB COM object.
        Obj = CreateObject("EasyAccess.biz")
        'Set the flag Find to the value returned for the EasyAccess.biz component
        'function CheckPermissions

        Find = Obj.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Obj = Nothing
        If Find = False Then
            DeleteIncident.Enabled = False
        End If

        'Retrieve the Known Error ID from the session.
        If Not IsNothing(Session("RecordLockKnownErrorIDTryAndGetLock")) Then
            'V1.3.3 Moved the Get RecordLockIncident ID Query String to a session variable.
            CurrentKnownErrorID = Session("RecordLockKnownErrorIDTryAndGetLock")
            KnownErrorDBIDLabel.Text = Application.Item(Session("Language") & " Known Error") & " " & Session("RecordLockKnownErrorIDTryAndGetLock")
        End If

        If Not IsNothing(CurrentKnownErrorID) Then
            If IsNumeric(CurrentKnownErrorID) Then
                'Need to get the RecordLock variable here for the code to work correctly.
                'Doing so here allows for the Page to be refreshed multiple times
                'This control structure is needed when the user selects the delete button, and the cancel on the
                'confirmation message (the server postbacks to the client, and the RecordLockKnownErrorID is deleted).
                Session.Remove("RecordLockKnownErrorIDTryAndGetLock")
                Session.Add("RecordLockKnownErrorIDTryAndGetLock", CurrentKnownErrorID)
            End If
        End If

        'Locking the incident never worked in V1.3.2
        'In version 1.3.3 We fixed this by first checking that the database is open and a valid serial number is in
        'the license table.  If a licensed has expired a -1 is returned when checking this.
        'We then check for a not nothing incident id (so the user has to get to the find incident screen at lesat
        'before we lock the record).  We then check to see if the Knownerror page that is opening is a postback
        'e.g save or modify due to accepting the data or purposed coding change

        If CurrentKnownErrorID Is Nothing Then
            ' With no record ID there is nothing to delete, print or turn into a KB article.
            DeleteIncident.Enabled = False
            PrintIncident.Enabled = False
            CreateKB.Enabled = False
        End If

        ' An ID of -1 means the license has expired. Exit Sub stops before any lock is taken or
        ' any field is loaded.
        If CurrentKnownErrorID = -1 Then
            'Expired license
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Your Current Server License has expired. Please contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        ' Locking and field loading happen only on the first request. Postbacks keep the values
        ' the user has edited in the controls.
        If Not CurrentKnownErrorID Is Nothing And Not Page.IsPostBack Then
            'If Last knownerror is locked, try and get the lock on this one
            RecordLock = Session("LoginID")
            'Release the lock on the last record they accessed.
            If Not IsNothing(Session("RecordLockKnownErrorID")) Then
                'V1.3.3 Moved the Get RecordLockIncident ID Query String to a session variable
                Obj = CreateObject("EasyAccess.biz")
                ' This releases the lock on the previously viewed record. The LockOwner filter
                ' means only a lock held by this login is removed, even when the earlier record
                ' was locked by someone else.
                Find = Obj.EADelete("RecordLock", "EAModuleID = " & Session("RecordLockKnownErrorID") & " And EAModule = 'KnownError' And LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                Obj = Nothing
            End If


            'Retrieve the lock for this record
            If CurrentKnownErrorID > 0 Then
                Obj = CreateObject("EasyAccess.biz")
                ' checkRecordLock returns "False" when the record is unlocked, or the owner's
                ' login ID when it is locked.
                LockOwner = Obj.checkRecordLock(CurrentKnownErrorID, "KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
                Obj = Nothing
                ' The record is locked by another agent, so the page becomes read-only. The ID is
                ' still stored so the next load attempts the release above, and the owner filter
                ' keeps that release from touching the other agent's lock.
                If LockOwner <> "False" And LockOwner <> Session("LoginID") Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Known Error is currently locked. You will not be able to make changes to this Known Error.") & " " & Application.Item(Session("Language") & " The Lock Owner is") & " " & LockOwner & "."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("RecordLockKnownErrorID")
                    Session.Add("RecordLockKnownErrorID", CurrentKnownErrorID)
                    LockKnownError()
                Else
                    ' This login's own lock is deleted and taken again, so reopening or refreshing
                    ' one's own record does not show it as locked.
                    If LockOwner = Session("LoginID") Then
                        Obj = CreateObject("EasyAccess.biz")
                        Find = Obj.deleteRecordLock(CurrentKnownErrorID, "KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        Obj = Nothing
                    End If
                    Obj = CreateObject("EasyAccess.biz")
                    Find = Obj.getRecordLock(CurrentKnownErrorID, RecordLock, "KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    Obj = Nothing
                    ' A false result means the lock could not be taken, for example because
                    ' another agent got it between the check and this call. The page is made
                    ' read-only.
                    If Find = False Then
                        Session.Remove("RecordLockKnownErrorID")
                        Session.Add("RecordLockKnownErrorID", CurrentKnownErrorID)
                        LockKnownError()
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Known Error is currently locked. You will not be able to make changes to this Known Error.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Else
                        Session.Remove("RecordLockKnownErrorID")
                        Session.Add("RecordLockKnownErrorID", CurrentKnownErrorID)

                    End If
                End If
            End If

            ' The worklog redirect happens after the lock is settled but before any fields are
            ' loaded.
            If Not IsNothing(Session("WorklogTimeEntryRedirect")) AndAlso Session("WorklogTimeEntryRedirect") = "True" Then
                Response.Redirect("KnownErrorWorklog.aspx")
            End If

            '*******************Load Known Error Information*********************
            Obj = CreateObject("EasyAccess.biz")
            ' The ID is concatenated without quotes, so it has to be numeric. If no row matches,
            ' the first Fields read raises an error, which ends the load when tracing is off.
            Rst = Obj.EAGet("KnownError", "*", "KnownErrorID = " & CurrentKnownErrorID, 999, "KnownErrorID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            'Need to first fill the hidden label with the known error id
            KnownErrorDBID.Text = CurrentKnownErrorID
            If Not IsDBNull(Rst.Fields("CompanyName").Value) Then
                ' Item 0 is the selected item by default, so writing the record's value into its
                ' text shows that value as the current choice.
                CompanyDropDownList.Items(0).Text = Rst.Fields("CompanyName").Value
            End If

            If Not IsDBNull(Rst.Fields("ViewAccess").Value) Then
                ViewAccess.Items(0).Text = Rst.Fields("ViewAccess").Value
            End If

            If Not IsDBNull(Rst.Fields("VendorName").Value) Then
                VendorName.Text = Rst.Fields("VendorName").Value
            End If

            If Not IsDBNull(Rst.Fields("VendorPhone").Value) Then
                VendorPhone.Text = Rst.Fields("VendorPhone").Value
            End If

            If Not IsDBNull(Rst.Fields("VendorEMail").Value) Then
                VendorEmail.Text = Rst.Fields("VendorEmail").Value
            End If

            If Not IsDBNull(Rst.Fields("Ticket").Value) Then
                Ticket.Text = Rst.Fields("Ticket").Value
            End If

            If Not IsDBNull(Rst.Fields("VendorContact").Value) Then
                VendorContact.Text = Rst.Fields("VendorContact").Value
            End If

            If Not IsDBNull(Rst.Fields("StartDate").Value) Then
                ' When CreateDate is present, it overwrites this text box below.
                StartDate.Text = Rst.Fields("StartDate").Value
            End If

            'Note: it is not possible to edit the following fields in this form.
            If Not IsDBNull(Rst.Fields("KnownErrorID").Value) Then
                KnownErrorDBID.Text = Rst.Fields("KnownErrorID").Value
                KnownErrorDBIDLabel.Text = Application.Item(Session("Language") & " Known Error") & " " & Rst.Fields("KnownErrorID").Value
                'Put the id into a session variable so it can be used in other pages
                Session.Remove("KnownErrorID")
                Session.Add("KnownErrorID", Rst.Fields("KnownErrorID").Value)
            End If

            'Test if there is a KB entry, if so add this to the button name and enable the button

            If Not IsDBNull(Rst.Fields("KBID").Value) Then
                Session.Remove("KnownErrorKBID")
                Session.Add("KnownErrorKBID", (Rst.Fields("KBID").Value))
                ' The button's text becomes "KB " followed by the KBID. This is why the later
                ' check that enables "Create Knowledge" leaves the button alone when a KB already
                ' exists.
                CreateKB.Text = "KB " & Rst.Fields("KBID").Value
                CreateKB.Enabled = True
            End If

            If Not IsDBNull(Rst.Fields("AssignedDate").Value) Then
                'V1.3.3 DoV Bug Fixes, for incidents converted from defects which don't have an assigned
                'date of NULL.  For these Defects, Assigned Start Date is = 1900-01-01 - we don't want to display this date.
                If Rst.Fields("AssignedDate").Value = "1900-01-01" Then
                    AssignedDate.Text = ""
                Else
                    AssignedDate.Text = Rst.Fields("AssignedDate").Value
                End If
            End If

            If Not IsDBNull(Rst.Fields("Category").Value) Then
                Category.Items(0).Text = Rst.Fields("Category").Value
            End If

            If Not IsDBNull(Rst.Fields("Submitter").Value) Then
                Submitter.Text = Rst.Fields("Submitter").Value
            End If

            If Not IsDBNull(Rst.Fields("CreateDate").Value) Then
                StartDate.Text = Rst.Fields("CreateDate").Value
            End If

            If Not IsDBNull(Rst.Fields("LastModifiedBy").Value) Then
                LastModifiedBy.Text = Rst.Fields("LastModifiedBy").Value
            End If

            If Not IsDBNull(Rst.Fields("LastModifiedDate").Value) Then
                LastModifiedDate.Text = Rst.Fields("LastModifiedDate").Value
            End If

            If Not IsDBNull(Rst.Fields("KnownErrorID").Value) Then
                KnownErrorDBID.Text = Rst.Fields("KnownErrorID").Value
            End If
            If Not IsDBNull(Rst.Fields("Summary").Value) Then
                Summary.Text = Rst.Fields("Summary").Value
            End If
            If Not IsDBNull(Rst.Fields("Priority").Value) Then
                ' Text and Value are both set, and index 0 is selected explicitly, so the posted
                ' value matches the record.
                Priority.Items(0).Text = Rst.Fields("Priority").Value
                Priority.Items(0).Value = Rst.Fields("Priority").Value
                Priority.SelectedIndex = 0
            End If
            If Not IsDBNull(Rst.Fields("Impact").Value) Then
                Impact.Items(0).Text = Rst.Fields("Impact").Value
                Impact.Items(0).Value = Rst.Fields("Impact").Value
                Impact.SelectedIndex = 0
            End If

            If Not IsDBNull(Rst.Fields("Urgency").Value) Then
                Urgency.Items(0).Text = Rst.Fields("Urgency").Value
                Urgency.Items(0).Value = Rst.Fields("Urgency").Value
                Urgency.SelectedIndex = 0
            End If
            If Not IsDBNull(Rst.Fields("Status").Value) Then
                Status.Items(0).Text = Rst.Fields("Status").Value
                Status.Items(0).Value = Rst.Fields("Status").Value
                Status.SelectedIndex = 0
            End If
            If Not IsDBNull(Rst.Fields("StatusReason").Value) Then
                StatusReason.Items(0).Text = Rst.Fields("StatusReason").Value
                StatusReason.Items(0).Value = Rst.Fields("StatusReason").Value
                StatusReason.SelectedIndex = 0
            End If
            If Not IsDBNull(Rst.Fields("SLAName").Value) Then
                SLA.Items(0).Text = Rst.Fields("SLAName").Value
            End If
            If Not IsDBNull(Rst.Fields("VendorSLA").Value) Then
                VendorSLA.Items(0).Text = Rst.Fields("VendorSLA").Value
            End If
            'if changing this way you need to both add the item and set the value
            If Not IsDBNull(Rst.Fields("AssignedToGroup").Value) Then
                AssignedToGroup.Items(0).Text = Rst.Fields("AssignedToGroup").Value
            End If

            If Not IsDBNull(Rst.Fields("AssignedTo").Value) Then
                AssignedTo.Items(0).Text = Rst.Fields("AssignedTo").Value
            End If

            If Not IsDBNull(Rst.Fields("Manager").Value) Then
                Manager.Items(0).Text = Rst.Fields("Manager").Value
            End If


            'DOV 1.5.10 - this is to make sure that the assignedTo field only shows the values for the AssignedToGroup if something comes in on a
            'created alert
            If Trim(AssignedToGroup.SelectedItem.Value) <> "" Then
                'so the assigned to drop down has only those for the  selected group and the existing selection for the ticket
                If Not IsDBNull(Rst.Fields("AssignedTo").Value) Then
                    AssignedTo.Items(0).Text = Rst.Fields("AssignedTo").Value
                Else
                    AssignedTo.Items(0).Text = " "
                End If
                'fill in the dropdown for assignedto
                Obj = CreateObject("EasyAccess.biz")
                Rst2 = Obj.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                Temp = AssignedTo.Items(0).Text
                AssignedTo.Items.Clear()
                AssignedTo.Items.Add(Temp)
                While Not Rst2.EOF
                    If Not IsDBNull(Rst2.Fields("AgentID")) Then
                        If Rst2.Fields("AgentID").Value <> Temp Then
                            AssignedTo.Items.Add(Rst2.Fields("AgentID").Value)
                        End If
                    End If
                    Rst2.MoveNext()
                End While
                Rst2.Close()
                Obj = Nothing
                'added a blank entry into the Drop down
                AssignedTo.Items.Add(" ")
                'put value into first line
                AssignedTo.Items(0).Text = Temp
            End If


            'If the row tier1 is not null, you can add all the values into the
            'Product product
            If Not IsDBNull(Rst.Fields("Tier1").Value) Then
                ' Tier1 is placed at index 0 so it becomes the selected product. The full product
                ' list follows after a blank.
                Product.Items.Clear()
                Product.Items.Add(Rst.Fields("Tier1").Value)
                'Add the blank entry to the Product Combo box content
                Product.Items.Add(" ")

                'Fill in the dropdown for the rest of the products
                Obj = CreateObject("EasyAccess.biz")
                Rst2 = Obj.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not Rst2.EOF Then
                    Rst2.MoveFirst()
                End If
                While Not Rst2.EOF
                    If Not IsDBNull(Rst2.Fields("Product").Value) Then
                        Product.Items.Add(Rst2.Fields("Product").Value)
                    End If
                    Rst2.MoveNext()
                End While
                Rst2.Close()
                Obj = Nothing
                If Not IsDBNull(Rst.Fields("Tier1").Value) Then
                    Product.Items(0).Value = Rst.Fields("Tier1").Value
                End If
            Else
                'If the tier 1 is set up as a null instance of the product combo box add the blank entry to the Product Combo box.
                Product.Items.Add(" ")
            End If

            '*******************************Set up the values for the VERSION drop down box******************
            'If the next row for tier 2 is not null, only add the entries for the product tier 1
            'to the version drop down box.

            If Not (IsDBNull(Rst.Fields("Tier2").Value)) And Product.SelectedItem.Text <> " " Then
                'Set up a temporary version variable for tier 1
                Temp = Replace(Product.SelectedItem.Text, "'", "''")
                Version.Items.Clear()
                Version.Items.Add(Rst.Fields("Tier2").Value)
                'Add the blank entry if the user wants to change it in the Version Combo box content
                Version.Items.Add(" ")

                'Fill in the dropdown for the rest of the version's
                'Agg. Categorizations
                Obj = CreateObject("EasyAccess.biz")
                Rst2 = Obj.getVersionList("Incident", Temp, Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not Rst2.EOF Then
                    Rst2.MoveFirst()
                End If
                While Not Rst2.EOF
                    If Not IsDBNull(Rst2.Fields("Version").Value) Then
                        Version.Items.Add(Rst2.Fields("Version").Value)
                    End If
                    Rst2.MoveNext()
                End While
                Rst2.Close()
                Obj = Nothing
            Else
                'If the tier 2 is set up as null Add the blank entry to the version Combo box.
                Version.Items.Add(" ")
            End If

            '************************************Set up the values for the PLATFORM drop down box*******************
            'If the tier 3 is not null, and the tier 2 and tier 1 are set up only add the rows for the
            'Platform drop down box.
            If Not (IsDBNull(Rst.Fields("Tier3").Value)) And Product.SelectedItem.Text <> " " And Version.SelectedItem.Text <> " " Then
                Platform.Items.Clear()
                Platform.Items.Add(Rst.Fields("Tier3").Value)
                'Add the blank entry to the Platform Combo box content if the user wants to change it
                Platform.Items.Add(" ")
                ' ReDim with an upper bound of 4 gives five slots, 0 through 4. A product or
                ' version slot stays empty when its selection is blank.
                ReDim TempArray(4)
                If Product.SelectedItem.Value <> " " Then
                    'the value entry in the dropdown boxes are always html encoded
                    TempArray(0) = Replace(Product.SelectedItem.Text, "'", "''")
                End If
                If Version.SelectedItem.Value <> " " Then
                    TempArray(1) = Replace(Version.SelectedItem.Text, "'", "''")
                End If
                ' Unused tiers are passed here as a single space. The database lookup below passes
                ' "" instead.
                TempArray(2) = " "
                TempArray(3) = " "
                'Fill in the dropdown for the rest of the platforms
                Obj = CreateObject("EasyAccess.biz")
                Rst2 = Obj.getPlatformList("Incident", TempArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not Rst2.EOF Then
                    Rst2.MoveFirst()
                End If
                While Not Rst2.EOF
                    If Not IsDBNull(Rst2.Fields("Platform").Value) Then
                        Platform.Items.Add(Rst2.Fields("Platform").Value)
                    End If
                    Rst2.MoveNext()
                End While
                Rst2.Close()
                Obj = Nothing
            Else
                'If the tier 3 is set up as null Add the blank entry to the Platform Combo box.
                Platform.Items.Add(" ")
            End If

            '**************************** Set up the values for the DB drop down box *********************
            'If the tier 4 is not null, and the tier 3 2 and 1 is set up,
            'add to the Database drop down box.
            If Not (IsDBNull(Rst.Fields("Tier4").Value)) And Product.SelectedItem.Text <> " " And Version.SelectedItem.Text <> " " And Platform.SelectedItem.Text <> " " Then
                Database.Items.Clear()
                Database.Items.Add(Rst.Fields("Tier4").Value)
                'Add the blank entry to the Database Combo box content
                Database.Items.Add(" ")
                ReDim TempArray(4)
                TempArray(0) = Replace(Product.SelectedItem.Text, "'", "''")
                TempArray(1) = Replace(Version.SelectedItem.Text, "'", "''")
                TempArray(2) = Replace(Platform.SelectedItem.Text, "'", "''")
                TempArray(3) = ""
                Obj = CreateObject("EasyAccess.biz")

                Rst2 = Obj.getDatabaseList("Incident", TempArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not Rst2.EOF Then
                    Rst2.MoveFirst()
                End If

                While Not Rst2.EOF
                    If Not IsDBNull(Rst2.Fields("DB").Value) Then
                        Database.Items.Add(Rst2.Fields("DB").Value)
                    End If
                    Rst2.MoveNext()
                End While
                Rst2.Close()
                Obj = Nothing

                ' With GroupAssignments enabled, the groups mapped to this categorization are
                ' appended after the full group list. This lookup uses the selected item Value
                ' rather than Text.
                If Session("GroupAssignments") = "Enabled" Then
                    TempArray(0) = Replace(Product.SelectedItem.Value, "'", "''")
                    TempArray(1) = Replace(Version.SelectedItem.Value, "'", "''")
                    TempArray(2) = Replace(Platform.SelectedItem.Value, "'", "''")
                    TempArray(3) = ""
                    Obj = CreateObject("EasyAccess.biz")
                    Rst2 = Obj.getAssignToGroup("KnownError", TempArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    AssignedToGroup.Items.Add(" ")

                    While Not Rst2.EOF
                        If Not IsDBNull(Rst2.Fields("GroupName").Value) Then
                            AssignedToGroup.Items.Add(Rst2.Fields("GroupName").Value)
                        End If
                        Rst2.MoveNext()
                    End While
                    Rst2.Close()
                    Obj = Nothing
                End If
            Else
                'If the tier 4 is set up as null add the blank entry to the database Combo box
                Database.Items.Add(" ")
            End If

            'DOV 1.5.11. This is to add the ability to restrict the modify ability of an agent.
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Incident") Then
                SaveIncident.Enabled = False
            End If

            ' The selected product is saved before the list is cleared, so that it stays at index
            ' 0.
            If Not IsNothing(Product.SelectedItem) Then
                TempProduct = Product.SelectedItem.Text
            End If


            'Set the Product combo text to be a blank string so the Version Drop Down box
            'properly displays the data once the Product combo box is set off.
            Product.Items.Clear()
            Product.Items.Add(TempProduct)
            Product.Items.Add(" ")


            Temp = ""
            Obj = CreateObject("EasyAccess.biz")

            'V1.3.2 #248 - Only display the Products marked for Incident Modules for Agents
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                Rst = Obj.EAGet("Categorizations", "Product", "(EAModule = 'Incident' or EAModule = '' or EAModule is Null) and ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or Company is NULL or Company = '') Or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' With no company selected, only products that have no company or belong to one of
                ' the agent's groups are offered.
                Rst = Obj.EAGet("Categorizations", "Product", "(EAModule = 'Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' Group by Product)))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            If Not Rst.EOF Then
                Rst.MoveFirst()
            End If
            ' The rows are sorted by product, so comparing with the previous name drops repeats.
            ' For example, A, A, B adds A and B.
            While Not Rst.EOF
                If Not IsDBNull(Rst.Fields("Product").Value) Then
                    If Temp <> Rst.Fields("Product").Value Then
                        'Fill in the dropdown for the rest of the products.
                        Product.Items.Add(Rst.Fields("Product").Value)
                    End If
                    Temp = Rst.Fields("Product").Value
                End If
                Rst.MoveNext()
            End While

            'Close the recordset and the Obj object.
            Rst.Close()
            Obj = Nothing

            'Change the Create Incident image to the Save Incident image.
            SaveIncident.Text = Application.Item(Session("Language") & " Modify")

            'Turn the delete and print button on once we have a vaild ticket id.
            DeleteIncident.Enabled = True
            PrintIncident.Enabled = True

            'Enable create KB if no KB has been created yet
            If CreateKB.Text = Application.Item(Session("Language") & " Create Knowledge") Then
                CreateKB.Enabled = True
            End If
        End If

        SetLoginView()

        ' The flag is checked again after loading, and the form is cleared if it is still "True".
        If Session("StartNewKnownError") = "True" Then
            ClearKnownError()
            Session.Remove("StartNewKnownError")
            Session.Add("StartNewKnownError", "False")
        End If

        ' A quick ticket starts unsaved. The ID is blanked and the lock request is removed, so the
        ' next load does not reopen the record.
        If Session("QuickTicket") = "True" Then
            SaveIncident.Text = Application.Item(Session("Language") & " Save")
            KnownErrorDBID.Text = ""
            KnownErrorDBID.Text = ""
            Session.Remove("QuickTicket")
            Session.Remove("RecordLockKnownErrorIDTryAndGetLock")
        End If

        ' These buttons are enabled only when the session's KnownErrorLocked value is "True".
        If Not IsNothing(Session("KnownErrorLocked")) AndAlso Session("KnownErrorLocked") = "True" Then
            Worklogs.Enabled = True
            Attach.Enabled = True
            Me.Audit.Enabled = True
            ResolutionButton.Enabled = True
            Attach.Enabled = True
        End If

        ' Only the label styling changes here. Nothing on this page enforces the four tiers.
        If Session("ForceCategorizations") = "Enabled" Then
            ProductLabel.Font.Bold = True
            VersionLabel.Font.Bold = True
            Platformlabel.Font.Bold = True
            DatabaseLabel.Font.Bold = True
        End If

        ' This runs last and only on first load, after the record's fields are set, so anything it
        ' sets is not overwritten by the loading above.
        If Not Page.IsPostBack Then
            RestoreDirtyData()
        End If

' The target of On Error when tracing is off. Reaching it ends the load.
TraceOffErrorHandler:
    End Sub

End Class
