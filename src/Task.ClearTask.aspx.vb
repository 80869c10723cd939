' ClearTask resets the Task page to a blank new-record state. It first discards the session's
' dirty task data and any RecordLock row this login holds on the current task. It then blanks
' every input control and refills the company, business unit, site, organization, department and
' product lists from EasyAccess.biz queries, taking for the hierarchy lists only rows whose parent
' keys are 0 or null. Last, it releases locks, removes the lock IDs from Session and sets
' localized captions, with the buttons for an existing task disabled.
Imports System.Web.Configuration
Imports VB = Microsoft.VisualBasic

Partial Class Task
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' No return value is assigned, so callers depend only on the side effects on the controls and
    ''' the Session.
    ''' </summary>
    Function ClearTask()
        ' When Session("Tracing") is exactly "False", any runtime error jumps to TheExit and
        ' leaves the form partly cleared. With any other value, errors go up to the page.
        If (Session("Tracing") = "False") Then
            On Error GoTo TheExit
        End If

        'Delete dirty record
        Dim bizObject As New bizClass
        ' Dirty data is cleared before the lock is removed and the controls are reset. Which rows
        ' go is decided inside bizClass.
        Call bizObject.ClearTaskDirtyData()
        bizObject = Nothing

        'Delete record Locks for this item.
        If Not IsNothing(Session("RecordLockTaskID")) Then

            Dim sSql As String = ""
            Dim RecordLockTaskID As VariantType = Session("RecordLockTaskID")
            ' Builds a where clause for RecordLock rows owned by this login for module Task and
            ' the locked task ID. Single quotes in LoginID are doubled, so O'Neil becomes O''Neil
            ' and stays one SQL literal. The ID is joined without quotes, so it must be numeric.
            sSql = "LockOwner = '" & VB.Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Task' and EAModuleID = " & RecordLockTaskID

            Dim recordLockBizObject As Object = CreateObject("BizClass.NET")
            ' Passes the table name, the where clause and the session credentials. The returned
            ' value is not checked, so a failed delete goes unnoticed here.
            Dim deleteResult As Object = recordLockBizObject.EADelete("RecordLock", sSql, Session("LoginType"), Session("LoginID"), Session.SessionID)
            recordLockBizObject = Nothing
        End If


        'Clear control text
        FirstName.Text = ""
        LastName.Text = ""
        ContactID.Items(0).Text = ""
        ContactID.Items(0).Value = ""
        ContactID.SelectedItem.Selected = False
        Address.Text = ""
        City.Text = ""
        Phone.Text = ""
        EMail.Text = ""
        ChangeRequestID.Items(0).Text = " "
        ChangeRequestID.SelectedIndex = 0
        Zip.Text = ""
        State.Items(0).Text = ""
        CompanyDropDownList.Items(0).Text = ""
        Summary.Text = ""
        ' The Count < 1 guard adds a blank item first, because SelectedIndex = 0 or Items(0) on an
        ' empty list would throw. Lists that already have entries keep them, and only the first
        ' entry is blanked and selected.
        If Priority.Items.Count < 1 Then
            Priority.Items.Add("")
        End If
        Priority.SelectedIndex = 0
        Priority.Items(0).Text = ""
        Priority.Items(0).Value = ""

        If Status.Items.Count < 1 Then
            Status.Items.Add("")
        End If
        Status.SelectedIndex = 0
        Status.Items(0).Text = ""
        Status.Items(0).Value = ""
        If SLA.Items.Count < 1 Then
            SLA.Items.Add("")
        End If
        SLA.SelectedIndex = 0
        SLA.Items(0).Text = ""
        SLA.Items(0).Value = ""
        Sequence.Text = ""
        CompletionDate.Text = ""
        ' Product, Version, Platform and Database are emptied here and rebuilt from the database
        ' further down.
        Product.Items.Clear()
        Product.Items.Add(" ")
        Product.Items(0).Text = ""
        Version.Items.Clear()
        Platform.Items.Clear()
        Database.Items.Clear()
        Duration.Text = ""
        DBID.Text = ""
        AssetDropDownList.Items(0).Text = ""
        AssetDropDownList.SelectedIndex = 0
        If Risk.Items.Count < 1 Then
            Risk.Items.Add("")
        End If
        Risk.SelectedIndex = 0
        Risk.Items(0).Text = ""
        Risk.Items(0).Value = ""

        If Impact.Items.Count < 1 Then
            Impact.Items.Add("")
        End If
        Impact.SelectedIndex = 0
        Impact.Items(0).Text = ""
        Impact.Items(0).Value = ""

        If ImplementorManager.Items.Count < 1 Then
            ImplementorManager.Items.Add("")
        End If
        ImplementorManager.SelectedIndex = 0
        ImplementorManager.Items(0).Text = ""
        ImplementorManager.Items(0).Value = ""

        If ImplementorGroup.Items.Count < 1 Then
            ImplementorGroup.Items.Add("")
        End If
        ImplementorGroup.SelectedIndex = 0
        ImplementorGroup.Items(0).Text = ""
        ImplementorGroup.Items(0).Value = ""

        If Implementor.Items.Count < 1 Then
            Implementor.Items.Add("")
        End If
        Implementor.SelectedIndex = 0
        Implementor.Items(0).Text = ""
        Implementor.Items(0).Value = ""

        If CompletionType.Items.Count < 1 Then
            CompletionType.Items.Add("")
        End If
        CompletionType.SelectedIndex = 0
        CompletionType.Items(0).Text = ""
        CompletionType.Items(0).Value = ""
        ChangeRequestID.Items(0).Text = ""
        ChangeRequestID.SelectedIndex = 0
        ' These three lists, and Department, get a placeholder now and are rebuilt from queries
        ' below. If one of those queries fails with tracing off, the placeholder is what remains.
        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = ""
        TaskSite.Items.Clear()
        TaskSite.Items.Add(" ")
        TaskSite.Items(0).Text = ""
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = ""

        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = ""

        StartDate.Text = ""
        StatusReason.Items.Clear()
        StatusReason.Items.Add(" ")
        StatusReason.Items(0).Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        CreateDate.Text = ""
        Submitter.Text = ""

        CompanyDropDownList.Items.Clear()
        Dim eaObject As Object
        ' Only Agent and LDAP-Agent logins get the full company list. Every other login type sees
        ' just a blank entry.
        If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then
            CompanyDropDownList.Items.Add(" ")
            Dim rs As ADODB.Recordset
            eaObject = CreateObject("EasyAccess.biz")
            ' The "1=1" filter matches every row, so the company list is limited only by what
            ' getCompanyNameList applies for the login.
            rs = eaObject.getCompanyNameList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is skipped on an empty recordset, since ADO raises an error when it is
            ' called on one.
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While Not rs.EOF
                CompanyDropDownList.Items.Add(rs.Fields("CompanyName").Value)
                rs.MoveNext()
            End While
            rs.Close()
            eaObject = Nothing
        Else
            CompanyDropDownList.Items.Add(" ")

        End If

        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        BusinessUnit.Items(0).Value = 0
        ' Item 0 is the blank placeholder with value 0, and i holds the index of the item just
        ' added, so Text and Value land on the right entry. Rows with a null name are skipped
        ' without moving i. For example, rows Alpha, null and Beta become items 1 and 2.
        Dim i As Integer = 0
        Dim rs2 As ADODB.Recordset
        eaObject = CreateObject("EasyAccess.biz")
        ' The arguments are table, columns, where clause, a 9999-row cap and sort order, then the
        ' credentials. Only business units attached to no company are listed.
        rs2 = eaObject.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs2.EOF Then
            rs2.MoveFirst()
            While Not rs2.EOF
                If Not IsDBNull(rs2.Fields("BusinessUnitName").Value) Then
                    i += 1
                    BusinessUnit.Items.Add(rs2.Fields("BusinessUnitName").Value)
                    BusinessUnit.Items.Item(i).Text = rs2.Fields("BusinessUnitName").Value
                    BusinessUnit.Items.Item(i).Value = rs2.Fields("BusinessUnitID").Value
                End If
                rs2.MoveNext()
            End While
        End If
        rs2.Close()
        eaObject = Nothing
        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        TaskSite.Items.Clear()
        TaskSite.Items.Add(" ")
        TaskSite.Items(0).Text = " "
        TaskSite.Items(0).Value = 0
        i = 0
        eaObject = CreateObject("EasyAccess.biz")
        ' Only sites tied to neither a business unit nor a company are listed.
        rs2 = eaObject.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs2.EOF Then
            rs2.MoveFirst()
            While Not rs2.EOF
                If Not IsDBNull(rs2.Fields("SiteName").Value) Then
                    i += 1
                    TaskSite.Items.Add(rs2.Fields("SiteName").Value)
                    TaskSite.Items.Item(i).Text = rs2.Fields("SiteName").Value
                    TaskSite.Items.Item(i).Value = rs2.Fields("SiteID").Value
                End If
                rs2.MoveNext()
            End While
        End If
        rs2.Close()
        eaObject = Nothing
        If TaskSite.Items.Count < 1 Then
            TaskSite.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If


        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0
        i = 0
        eaObject = CreateObject("EasyAccess.biz")
        ' Only organizations with no site, business unit or company are listed.
        rs2 = eaObject.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs2.EOF Then
            rs2.MoveFirst()
            While Not rs2.EOF
                If Not IsDBNull(rs2.Fields("OrganizationName").Value) Then
                    i += 1
                    Organization.Items.Add(rs2.Fields("OrganizationName").Value)
                    Organization.Items.Item(i).Text = rs2.Fields("OrganizationName").Value
                    Organization.Items.Item(i).Value = rs2.Fields("OrganizationID").Value
                End If
                rs2.MoveNext()
            End While
        End If
        rs2.Close()
        eaObject = Nothing
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If


        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        i = 0
        eaObject = CreateObject("EasyAccess.biz")
        ' Only departments detached from all four parents are listed. Unlike the three lists
        ' above, no fallback item is added afterwards.
        rs2 = eaObject.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs2.EOF Then
            rs2.MoveFirst()
            While Not rs2.EOF
                If Not IsDBNull(rs2.Fields("DepartmentName").Value) Then
                    i += 1
                    Department.Items.Add(rs2.Fields("DepartmentName").Value)
                    Department.Items.Item(i).Text = rs2.Fields("DepartmentName").Value
                    Department.Items.Item(i).Value = rs2.Fields("DepartmentID").Value
                End If
                rs2.MoveNext()
            End While
        End If
        rs2.Close()
        eaObject = Nothing

        Product.Items.Clear()
        Product.Items.Add(" ")
        Dim rs1 As ADODB.Recordset
        eaObject = CreateObject("EasyAccess.biz")
        rs1 = eaObject.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & VB.Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs1.EOF Then
            rs1.MoveFirst()
        End If
        While Not rs1.EOF
            Product.Items.Add(rs1.Fields("Product").Value)
            rs1.MoveNext()
        End While
        rs1.Close()
        eaObject = Nothing

        'Clear all other values for future categorizations change(s).
        Version.Items.Clear()
        ' Each dependent categorization list is left with a single blank entry.
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")

        eaObject = CreateObject("EasyAccess.biz")
        ' The SLA recordset is opened and closed here without filling any control.
        rs1 = eaObject.getSLAShortList("Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs1.EOF Then
            rs1.MoveFirst()
        End If
        rs1.Close()
        eaObject = Nothing

        eaObject = CreateObject("EasyAccess.biz")
        ' The group and agent lists below are read through to EOF and closed. None of their fields
        ' are copied into controls.
        rs1 = eaObject.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs1.EOF Then
            rs1.MoveFirst()
        End If
        While Not rs1.EOF
            rs1.MoveNext()
        End While
        rs1.Close()
        eaObject = Nothing

        eaObject = CreateObject("EasyAccess.biz")
        rs1 = eaObject.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs1.EOF Then
            rs1.MoveFirst()
            While Not rs1.EOF
                rs1.MoveNext()
            End While
        End If
        rs1.Close()
        eaObject = Nothing


        '' These functions could possibly cause more than one(1) record lock.
        UnLockTask()

        'Sanity check. Clear record lock.
        Session.Remove("RecordLockTaskID")
        Session.Remove("RecordLockTaskIDTryAndGetLock")

        ' Captions are looked up in Application by the language, a space and the word. For
        ' example, if Language is "English", the key is "English Save".
        CurrentTasklabel.Text = Application.Item(Session("Language") & " Task")
        SaveTask.Text = Application.Item(Session("Language") & " Save")
        ' Delete, change, worklog, attachments, audit, associations and the delete confirmation
        ' buttons are all disabled on the blank form.
        DeleteTask.Enabled = False
        DeleteTask.Text = Application.Item(Session("Language") & " Delete")
        ChangeButton.Enabled = False
        Me.Worklog.Enabled() = False
        AttachmentsButton.Enabled = False
        Me.Audit.Enabled = False
        Associations.Enabled = False
        NoDeleteTaskButton.Enabled = False
        YesDeleteTaskButton.Enabled = False

' TheExit is both the On Error target and the normal end of the function, so an error and a full
' reset leave the same way.
TheExit:
        Exit Function
    End Function

End Class
