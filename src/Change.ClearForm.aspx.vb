' Resets the Change page to a blank new-record state, and handles the links that leave the page.
' ClearChange first deletes any record lock the session holds. It then empties every input,
' reloads the lookup lists from the business layer, clears the lock and status session keys and
' reloads Change.aspx. Each click handler calls SaveDirtyData before redirecting, and some first
' replace a session flag with "True". In every routine, errors jump to an empty PageError label
' only when the Tracing session value is "False"; otherwise they propagate.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Change
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The order of steps matters here: the lock row is deleted first, the controls are emptied and
    ''' refilled, and UnLockChange runs. Only then are the lock keys removed from the session, and
    ''' the routine ends by redirecting to Change.aspx.
    ''' </summary>
    Public Function ClearChange()

        ' With tracing off, any failure skips the rest of the reset silently, including the
        ' session cleanup and the redirect.
        If Session("Tracing") = "False" Then On Error GoTo PageError


        Dim objBiz As Object
        Dim rs As ADODB.Recordset
        ' The locked ID from session is converted into this enum-typed variable, so it is appended
        ' to the where clause as a bare number.
        Dim value As VariantType
        Dim result As Object
        Dim bizObject As Object
        Dim WhereClause As String
        ' Only when a change is locked does this delete its RecordLock row, matched on owner,
        ' module and ID. For example, ID 42 and login o'neil give: LockOwner = 'o''neil' and
        ' EAModule = 'Change' and EAModuleID = 42.
        If IsNothing(Session("RecordLockChangeID")) = False Then
            WhereClause = ""
            value = Session("RecordLockChangeID")
            WhereClause = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Change' and EAModuleID = " & value
            bizObject = CreateObject("BizClass.NET")
            result = bizObject.EADelete("RecordLock", WhereClause, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If
        FirstName.Text = ""
        LastName.Text = ""
        Address.Text = ""
        City.Text = ""
        Phone.Text = ""
        EMail.Text = ""
        Zip.Text = ""
        ' State, Type, Risk, Impact and several other lists are left completely empty, with no
        ' blank entry.
        State.Items.Clear()

        'Clear Left Panel
        AssetDropDownList.Items.Clear()
        ' Adding " " and then setting its text to "" leaves exactly one empty, selectable entry
        ' instead of an empty list.
        AssetDropDownList.Items.Add(" ")
        AssetDropDownList.Items(0).Text = ""
        Sequence.Text = ""
        CompanyDropDownList.Items.Clear()
        CompanyDropDownList.Items.Add(" ")
        CompanyDropDownList.Items(0).Text = ""
        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = ""
        SiteDropDown.Items.Clear()
        SiteDropDown.Items.Add(" ")
        SiteDropDown.Items(0).Text = ""
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = ""
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = ""
        Department.Items.Clear()
        Type.Items.Clear()
        Risk.Items.Clear()
        Impact.Items.Clear()
        Urgency.Items.Clear()
        SLA.Items.Clear()
        Summary.Text = ""
        CompletionType.Text = ""

        Priority.Items.Clear()
        Status.Items.Clear()
        StatusReason.Items.Clear()
        StatusReason.Items.Add(" ")
        ' Unlike the other lists, StatusReason keeps a single space as the text of its blank
        ' entry.
        StatusReason.Items(0).Text = " "
        ApprovalStatus.Items.Clear()
        Product.Items.Clear()
        Version.Items.Clear()
        Platform.Items.Clear()
        Database.Items.Clear()
        Duration.Text = ""
        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")
        AssignedToGroup.Items.Clear()
        AssignedToGroup.Items.Add(" ")
        ChangeManager.Items.Clear()
        Implementor.Items.Clear()
        ImplementorGroup.Items.Clear()
        PlannedEndDate.Text = ""
        PlannedStartDate.Text = ""
        PlannedDuration.Text = ""
        ActualStartDate.Text = ""
        ActualEndDate.Text = ""
        ActualDuration.Text = ""
        ChangeID.Text = ""
        Submitter.Text = ""
        CreateDate.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""

        ' The caption comes from application state, keyed by the session language plus " Save";
        ' for example, "English" reads "English Save".
        SaveChange.Text = Application.Item(Session("Language") & " Save")


        'Load Company field
        CompanyDropDownList.Items.Clear()
        ' Agents and LDAP agents get a blank entry followed by every company name. Every other
        ' login type gets only the blank entry.
        If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then
            CompanyDropDownList.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            rs = objBiz.getCompanyNameList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is guarded because the recordset may be empty; in that case the loop below
            ' exits at once.
            If rs.EOF <> True Then
                rs.MoveFirst()
            End If
            Do While rs.EOF <> True
                CompanyDropDownList.Items.Add(rs.Fields("CompanyName").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            objBiz = Nothing
        Else
            CompanyDropDownList.Items.Add(" ")
        End If


        Product.Items.Clear()
        Product.Items.Add(" ")
        'gets a list of of Products. Any changes made must also be made to the Console.Aspx.vb getProductList call!
        objBiz = CreateObject("EasyAccess.biz")
        ' Only products tagged for Change, or with no module at all, are kept. Each must also have
        ' an empty company or a company matching a group this login belongs to. Group by removes
        ' duplicates, and the rows come back ascending, up to 9999 of them.
        rs = objBiz.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF <> True Then
            rs.MoveFirst()
        End If
        Do While rs.EOF <> True
            Product.Items.Add(rs.Fields("Product").Value)
            rs.MoveNext()
        Loop
        rs.Close()
        objBiz = Nothing

        ' Version, Platform and Database get only a blank entry here; nothing is loaded into them.
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")

        'Load SLAs
        objBiz = CreateObject("EasyAccess.biz")
        rs = objBiz.getSLAShortList("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
        SLA.Items.Add(" ")
        If rs.EOF <> True Then
            rs.MoveFirst()
        End If
        Do While rs.EOF <> True
            ' SLA rows with a null name are skipped, so only named SLAs appear after the leading
            ' blank.
            If IsDBNull(rs.Fields("SLAName").Value) <> True Then
                SLA.Items.Add(rs.Fields("SLAName").Value)
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        objBiz = Nothing

        'Load AssignedToGroup Field
        AssignedToGroup.Items.Clear()
        AssignedToGroup.Items.Add(" ")
        objBiz = CreateObject("EasyAccess.biz")
        rs = objBiz.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF <> True Then
            rs.MoveFirst()
        End If
        Do While rs.EOF <> True
            If IsDBNull(rs.Fields("GroupName").Value) <> True Then
                AssignedToGroup.Items.Add(rs.Fields("GroupName").Value)
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        objBiz = Nothing
        ' A second blank is appended after the group names, so the list starts and ends with an
        ' empty entry.
        AssignedToGroup.Items.Add(" ")

        'Load AssignedTo Field
        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")
        objBiz = CreateObject("EasyAccess.biz")
        rs = objBiz.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Here the loop sits inside the EOF check, so an empty agent list adds nothing between the
        ' two blanks.
        If rs.EOF <> True Then

            rs.MoveFirst()
            Do While rs.EOF <> True
                If IsDBNull(rs.Fields("AgentID").Value) <> True Then
                    AssignedTo.Items.Add(rs.Fields("AgentID").Value)
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        objBiz = Nothing
        ' As with the group list, a trailing blank follows the agent IDs.
        AssignedTo.Items.Add(" ")

        'Get ContactID Field
        ContactID.Items.Clear()
        ContactID.Items.Add(" ")
        objBiz = CreateObject("EasyAccess.biz")
        ' A Contact login sees only its own ContactID, with the apostrophe doubled. Every other
        ' login type is given the full contact list.
        If Session("LoginType") = "Contact" Then
            rs = objBiz.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            rs = objBiz.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        ' The returned recordset is reordered by ContactID ascending before it is read.
        rs.Sort = "ContactID Asc"
        If rs.EOF = False Then
            rs.MoveFirst()
        End If
        Do While rs.EOF = False
            If IsDBNull(rs.Fields("ContactID").Value) = False Then
                ContactID.Items.Add(New ListItem(rs.Fields("ContactID").Value))
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        objBiz = Nothing

        ' UnLockChange is called while the lock session keys still exist; they are removed just
        ' after.
        UnLockChange()

        ' Without Create permission on Change, the blank form can be filled in but the Save button
        ' stays disabled.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Change") = False Then
            SaveChange.Enabled = False
        End If
        ' With RecordLockChangeID gone, a later ClearChange skips the RecordLock delete at the
        ' top.
        Session.Remove("RecordLockChangeID")
        Session.Remove("RecordLockChangeIDTryAndGetLock")
        Session.Remove("OriginalChangeStatus")
        ApprovalStatus.Enabled = True
        ApprovalStatusLabel.Enabled = True
        ' Approvals, Tasks, Finances and Associations are disabled on the blank form, while
        ' ApprovalStatus is re-enabled.
        ApprovalsButton.Enabled = False
        TasksButton.Enabled = False
        Finances.Enabled = False
        Associations.Enabled = False
        ' ClearDirtyData runs here, whereas the navigation handlers below call SaveDirtyData
        ' before leaving.
        ClearDirtyData()
        Response.Redirect("Change.aspx")

' The label has no handling code, so a trapped error simply ends the routine with no message.
PageError:

    End Function

    ''' <summary>
    ''' Saves the form state and replaces OpenChangeRedirect with "True", since Remove then Add
    ''' drops any older value. It also forgets the stored search grid page, then opens
    ''' ChangeSearch.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError

        SaveDirtyData()
        Session.Remove("OpenChangeRedirect")
        Session.Add("OpenChangeRedirect", "True")
        Session.Remove("ChangeSearchDatagridPage")
        Response.Redirect("ChangeSearch.aspx")

PageError:

    End Sub

    ''' <summary>
    ''' Saves the form state, sets MyPendingApprovals to "True" and opens ChangeSearch.aspx.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        If Session("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Session.Remove("MyPendingApprovals")
        Session.Add("MyPendingApprovals", "True")
        Response.Redirect("ChangeSearch.aspx")

PageError:

    End Sub

    ''' <summary>
    ''' Saves the form state, sets StartNewChange to "True" and reloads Change.aspx itself.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")
PageError:
    End Sub

    ''' <summary>
    ''' The target URL is read from the ConsolePage session value, not fixed in code.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo PageError

        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))

PageError:

    End Sub

    ''' <summary>
    ''' Saves the form state, then opens ChangeTasks.aspx.
    ''' </summary>
    Private Sub TasksButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TasksButton.Click

        If Session("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Response.Redirect("ChangeTasks.aspx")

PageError:

    End Sub

    ''' <summary>
    ''' Saves the form state, then opens ChangeApprovals.aspx.
    ''' </summary>
    Private Sub ApprovalsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApprovalsButton.Click

        If Session("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Response.Redirect("ChangeApprovals.aspx")
PageError:

    End Sub

    ''' <summary>
    ''' Saves the form state, then opens ChangeWorklog.aspx.
    ''' </summary>
    Private Sub Worklogs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Worklogs.Click

        If Session("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Response.Redirect("ChangeWorklog.aspx")
PageError:

    End Sub

    ''' <summary>
    ''' Saves the form state, then opens ChangeAttachments.aspx.
    ''' </summary>
    Private Sub AttachmentsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click

        If Session("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Response.Redirect("ChangeAttachments.aspx")

PageError:

    End Sub
    ''' <summary>
    ''' Saves the form state, then opens ChangeFinance.aspx.
    ''' </summary>
    Private Sub Finances_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Finances.Click

        If Session("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Response.Redirect("ChangeFinance.aspx")
PageError:

    End Sub
    ''' <summary>
    ''' Saves the form state, then opens ChangeAssociations.aspx.
    ''' </summary>
    Private Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Response.Redirect("ChangeAssociations.aspx")
PageError:

    End Sub
    ''' <summary>
    ''' Does the same as Worklogs_Click but has no Handles clause, so it runs only when attached to
    ''' an event by other means.
    ''' </summary>
    Private Sub ChangeWorklogs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo PageError
        SaveDirtyData()
        Response.Redirect("ChangeWorklog.aspx")
PageError:
    End Sub
End Class
