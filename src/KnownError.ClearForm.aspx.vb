' Handles the known-error page's logout, profile and password navigation and search links, and
' resets the form to a blank new record. Each routine reads LoginID, LoginType and the session ID
' from session state and passes them to every business-object call. Those calls return ADODB
' recordsets that refill the drop-down lists. Session keys such as RecordLockKnownErrorID,
' KnownErrorID and the two redirect flags are shared with the pages it redirects to. When the
' Tracing session value is "False", most routines trap runtime errors and jump to an empty label
' at their end; otherwise errors propagate.
Imports System.Web.Mail
Imports Microsoft.VisualBasic


Partial Public Class KnownError
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Releases every record lock owned by this login and marks the agent "Logged Out", then ends
    ''' the session and returns to the login page. The lock delete and status save must come before
    ''' Session.Abandon because both read LoginID and LoginType from the session.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' Resume Next lets a failed lock delete or status save fall through, so the session is
        ' still abandoned and the redirect still happens.
        If Session("Tracing") = "False" Then On Error Resume Next

        Dim sSQL As String
        Dim obj As Object
        Dim sID As Object
        ' Doubling single quotes keeps an ID with an apostrophe inside the quoted SQL literal, so
        ' O'Neil becomes LockOwner = 'O''Neil'.
        sSQL = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"
        obj = CreateObject("EasyAccess.biz")
        sID = obj.EADelete("RecordLock", sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        Dim sAgentID As String
        sAgentID = Replace(Session("LoginID"), "'", "''")
        obj = CreateObject("EasyAccess.biz")
        sID = obj.SaveAgentStatus(sAgentID, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        Session.Abandon()
        Response.Redirect("Login.aspx")

errorHandler:

    End Sub

    ''' <summary>
    ''' Looks the login up first in Agents and, if no row matches, in LDAPLogin. It returns True
    ''' only when a row is found whose Status is not "Logged Out". On a trapped error the label
    ''' returns whatever valid holds at that point, which is False unless already set.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        Dim obj As Object
        Dim rs As ADODB.Recordset
        Dim sTempID As String
        Dim valid As Boolean
        sTempID = Replace(Session("LoginID"), "'", "''")
        obj = CreateObject("EasyAccess.biz")
        ' Asks for at most one Status row for the escaped ID.
        rs = obj.EAGet("Agents", "Status", "AgentID ='" & sTempID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF Then
            valid = False
            rs.Close()
            obj = Nothing
            ' A fresh business object is created for the second lookup after the first recordset
            ' is closed.
            obj = CreateObject("EasyAccess.biz")
            rs = obj.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & sTempID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF Then
                valid = False
            Else
                ' AndAlso tests for DBNull before comparing, so a null LDAPLogin status falls to
                ' the Else and counts as logged in, unlike a null Agents status.
                If Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                    valid = False
                Else
                    valid = True
                End If
            End If
        Else
            rs.MoveFirst()
            If IsDBNull(rs.Fields("Status").Value) Then
                valid = False
            Else
                If rs.Fields("Status").Value = "Logged Out" Then
                    valid = False
                Else
                    valid = True
                End If
            End If
        End If
        ' Closes whichever recordset was read last, from Agents or from LDAPLogin.
        rs.Close()
        obj = Nothing

errorHandler:
        StillLoggedIn = valid

    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        ' SaveDirtyData has to run before the redirect, because Response.Redirect ends processing
        ' of this request.
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

errorHandler:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

errorHandler:
    End Sub

    ''' <summary>
    ''' Returns the form to a blank new-record state. It drops this user's lock on the open known
    ''' error, empties the fields and session keys, and reloads the company, product, SLA, group and
    ''' agent lists. It then reloads KnownError.aspx.
    ''' </summary>
    Function ClearKnownError()
        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        If Not IsNothing(Session("RecordLockKnownErrorID")) Then
            Dim iRecordLockKnownErrorID As Integer
            Dim obj2 As Object
            Dim sSql As String
            sSql = ""
            iRecordLockKnownErrorID = Session("RecordLockKnownErrorID")
            ' For lock ID 42 and login agent1 this builds LockOwner = 'agent1' and EAModule =
            ' 'KnownError' and EAModuleID = 42. Only this user's lock on this one record is
            ' deleted.
            sSql = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'KnownError' and EAModuleID = " & iRecordLockKnownErrorID
            ' This lock delete goes through BizClass.NET, while every other call in the file uses
            ' EasyAccess.biz.
            obj2 = CreateObject("BizClass.NET")
            Dim sID As Object
            sID = obj2.EADelete("RecordLock", sSql, Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj2 = Nothing
            Session.Remove("RecordLockKnownErrorID")
        End If
        StartDate.Text = ""
        CompanyDropDownList.Items(0).Text = ""
        Summary.Text = ""
        ' Each list is cut to a single blank item whose text is then set to empty, so the list
        ' shows no value.
        Priority.Items.Clear()
        Priority.Items.Add(" ")
        Priority.Items(0).Text = ""
        Status.Items.Clear()
        Status.Items.Add(" ")
        Status.Items(0).Text = ""
        Category.Items.Clear()
        Category.Items.Add(" ")
        Category.Items(0).Text = ""
        Impact.Items.Clear()
        Impact.Items.Add(" ")
        Impact.Items(0).Text = ""
        Urgency.Items.Clear()
        Urgency.Items.Add(" ")
        Urgency.Items(0).Text = ""
        Manager.Items.Clear()
        Manager.Items.Add(" ")
        Manager.Items(0).Text = ""
        StatusReason.Items.Clear()
        StatusReason.Items.Add(" ")
        StatusReason.Items(0).Text = ""
        ViewAccess.Items.Clear()
        ViewAccess.Items.Add(" ")
        ViewAccess.Items(0).Text = ""
        VendorSLA.Items.Clear()
        VendorSLA.Items.Add(" ")
        VendorSLA.Items(0).Text = ""
        Product.Items(0).Text = " "
        Version.Items.Clear()
        Platform.Items.Clear()
        Database.Items.Clear()
        VendorName.Text = ""
        Ticket.Text = ""
        VendorContact.Text = ""
        VendorPhone.Text = ""
        VendorEmail.Text = ""
        AssignedDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        AssignedTo.Items(0).Text = " "
        AssignedTo.SelectedIndex = 0
        AssignedToGroup.Items(0).Text = " "
        AssignedToGroup.SelectedIndex = 0
        KnownErrorDBID.Text = ""
        KnownErrorDBIDLabel.Text = ""
        ' Clears the open-record ID, the pending lock attempt and both redirect flags that the
        ' search links set.
        Session.Remove("RecordLockKnownErrorID")
        Session.Remove("RecordLockKnownErrorIDTryAndGetLock")
        Session.Remove("Priority1Redirect")
        Session.Remove("OpenKnownErrorRedirect")
        Session.Remove("KnownErrorID")
        SaveIncident.Text = "Save KnownError"
        DeleteIncident.Enabled = False
        PrintIncident.Enabled = False
        CreateKB.Enabled = False
        CreateKB.Text = "Create Knowledge"
        YesButton.Enabled = False
        NoButton.Enabled = False

        'fill company
        CompanyDropDownList.Items.Clear()
        ' Only agents get the company list, up to 99999 rows ordered by name. Other login types
        ' get just the blank entry.
        If Session("LoginType") = "Agent" Then
            CompanyDropDownList.Items.Add(" ")
            Dim obj As Object
            Dim rs As ADODB.Recordset
            obj = CreateObject("EasyAccess.biz")
            rs = obj.EAGet("Company", "*", "1=1", 99999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            Do While Not rs.EOF
                CompanyDropDownList.Items.Add(rs.Fields("CompanyName").Value)
                rs.MoveNext()
            Loop
            rs.Close()
            obj = Nothing
        Else
            CompanyDropDownList.Items.Add(" ")
        End If


        'fill product 
        Product.Items.Clear()
        Product.Items.Add(" ")

        Dim objProduct As Object
        Dim rsProduct As ADODB.Recordset
        objProduct = CreateObject("EasyAccess.biz")
        ' Lists distinct products, via the appended Group by, for the Incident module or a blank
        ' module. The company must be blank or the name of a group this login belongs to through
        ' GroupMembers.
        rsProduct = objProduct.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) " & " Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not rsProduct.EOF Then
            rsProduct.MoveFirst()
        End If
        Do While Not rsProduct.EOF
            Product.Items.Add(rsProduct.Fields("Product").Value)
            rsProduct.MoveNext()
        Loop
        rsProduct.Close()
        objProduct = Nothing

        ' Version, Platform and Database are left with only a blank item. Nothing here fills them.
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")

        SLA.Items.Clear()
        SLA.Items.Add(" ")
        Dim objSLA As Object
        Dim rsSLA As ADODB.Recordset
        objSLA = CreateObject("EasyAccess.biz")
        ' The SLA list comes from a dedicated short-list call for the KnownError module, not from
        ' a generic table query.
        rsSLA = objSLA.getSLAShortList("KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsSLA.EOF Then
            rsSLA.MoveFirst()
        End If
        Do While Not rsSLA.EOF
            SLA.Items.Add(rsSLA.Fields("SLAName").Value)
            rsSLA.MoveNext()
        Loop
        rsSLA.Close()
        objSLA = Nothing

        AssignedToGroup.Items.Clear()
        AssignedToGroup.Items.Add(" ")
        Dim bizObject As Object
        Dim rsG As ADODB.Recordset
        bizObject = CreateObject("EasyAccess.biz")
        ' Offers every group that is not Inactive, except the one named Contacts.
        rsG = bizObject.EAGet("Groups", "*", "GroupStatus <> 'Inactive' and GroupName <> 'Contacts'", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsG.EOF Then
            rsG.MoveFirst()
        End If
        Do While Not rsG.EOF
            AssignedToGroup.Items.Add(rsG.Fields("GroupName").Value)
            rsG.MoveNext()
        Loop
        rsG.Close()
        bizObject = Nothing

        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")
        Dim obj3 As Object
        Dim rs3 As ADODB.Recordset
        obj3 = CreateObject("EasyAccess.biz")
        rs3 = obj3.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Here the loop sits inside the EOF test. As with the other lists, an empty recordset
        ' leaves only the blank item.
        If Not rs3.EOF Then
            rs3.MoveFirst()
            Do While Not rs3.EOF
                AssignedTo.Items.Add(rs3.Fields("AgentID").Value)
                rs3.MoveNext()
            Loop
        End If
        rs3.Close()
        obj3 = Nothing
        ' UnLockKnownError and ClearDirtyData run after the lists are rebuilt and before the
        ' buttons are disabled and the page is reloaded.
        UnLockKnownError()
        ClearDirtyData()
        Worklogs.Enabled = False
        Attach.Enabled = False
        Audit.Enabled = False
        ResolutionButton.Enabled = False
        Associations.Enabled = False
        Response.Redirect("KnownError.aspx")
errorHandler:
    End Function

    ''' <summary>
    ''' Saves pending edits, then opens the search page with OpenKnownErrorRedirect "True" and
    ''' Priority1Redirect "False". It also removes the stored search grid page key.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        SaveDirtyData()
        Session.Remove("OpenKnownErrorRedirect")
        Session.Add("OpenKnownErrorRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("KnownErrorSearchDatagridPage")
        Response.Redirect("KnownErrorSearch.aspx")
errorHandler:
    End Sub

    ''' <summary>
    ''' Does the same as LinkButton2_Click with the two flags swapped. It has no error trap and
    ''' leaves the stored grid page key in place.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenKnownErrorRedirect")
        Session.Add("OpenKnownErrorRedirect", "False")
        Response.Redirect("KnownErrorSearch.aspx")
    End Sub

End Class
