' Runs the impacted-area tab of an incident page. It lists the impacted areas tied to the current
' incident in a paged grid, lets the user pick one, and handles clearing, a two-step delete, and
' links to sibling pages. State passes between requests through Session. RecordLockIncidentID
' chooses which incident's areas BindData loads, a row click stores
' RecordLockIncidentImpactedAreaID and HighlightedIncidentImpactedArea and reloads the page, and
' the grid page is kept in IncidentImpactedAreaPageIndex. Reads and deletes go through a
' late-bound BizClass.NET object, and most navigation handlers call SaveDirtyData before
' redirecting.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Partial Public Class IncidentImpactedAreas
    Inherits System.Web.UI.Page


    ' *****************************************************************************
    ' * Familiarize the names in the code below with names in the web page.
    ' *****************************************************************************
    ' Form = IncidentImpactedAreas.aspx
    ' ChangePassword = Label at top of page
    ' Logout = Label at top of page
    ' MainConsole = Label at top of page
    ' ChangeSettings = Label at top of page
    ' Audit = Button on Status History tab
    ' Worklogs = Button on Worklog tab
    ' SearchButton = Button on Search tab
    ' AttachmentsButton = Button on Attachments tab
    ' Associations = Button on Associations tab
    ' DBID = DBID on Impacted Area Header on Impacted Area tab form
    ' Description = Description on Impacted Area Header on Impacted Area tab form
    ' ErrorMessage = Literal used to assemble messages displayed to the user
    ' CreateDate = CreateDate Area Header on Impacted Area tab form
    ' Submitter = Submitter on Impacted Area Header on Impacted Area tab form
    ' LastModifiedDate = LastModifiedDate on Impacted Area Header on Impacted Area tab form
    ' LastModifiedBy = LastModifiedBy on Impacted Area Header on Impacted Area tab form
    ' Status = Status on Impacted Area Header on Impacted Area tab form
    ' Company = Company on Impacted Area tab form
    ' BusinessUnit = BusinessUnit on Impacted Area tab form
    ' Organization = Organization on Impacted Area tab form
    ' Department = Department on Impacted Area tab form
    ' ClearImpactedArea = Button on Impacted Area tab form to empty the page of all data
    ' DeleteImpactedArea = Button on Impacted Area tab form to delete
    ' DataGrid1 = Impacted Area Search Results table
    ' PageLabel1 = Bottom of the Search Results table indicating results found and viewing page x of y
    ' NumFoundLabel = Bottom of the Search Results table indicating records returned

    Private Sub ClearDirtyData()
        ' Every handler here starts the same way. The error handler is installed only when
        ' Session("Tracing") is exactly "False". For any other value, or when the key is missing,
        ' runtime errors propagate to ASP.NET and are not swallowed.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Drops the cached copies of the impacted-area form fields and the selected record ID, so
        ' no earlier area's values are carried over. Each key string must match, letter for
        ' letter, wherever these values are written, or the stale entry stays in the session.
        Session.Remove("IncidentImpactedAreaStatus")
        Session.Remove("IncidentImpactedAreaDescription")
        Session.Remove("IncidentImpactedAreaCompany")
        Session.Remove("IncidentImpactedAreaBusinessUnit")
        Session.Remove("IncidentImpactedAreaSite")
        Session.Remove("IncidentImpactedAreaOrganziation")
        Session.Remove("IncidentImpactedAreaDepartment")
        Session.Remove("IncidentImpactedAreaDBID")
        Session.Remove("IncidentImpactedAreaSubmitter")
        Session.Remove("IncidentImpactedAreaCreateDate")
        Session.Remove("IncidentImpactedAreaLastModifiedBy")
        Session.Remove("IncidentImpactedAreaLastModifiedDate")
        Session.Remove("RecordLockIncidentImpactedAreaID")

        '--------------------------------------------------------
        Exit Sub

' With the handler active, any runtime error jumps here and the method returns without reporting
' anything.
Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler


        ' Cached form values are saved before leaving the page, as in the other tab buttons below.
        SaveDirtyData()
        Session.Remove("JustLoggedIn")
        ' Session.Add would replace an existing value anyway; removing first keeps the same
        ' pattern used for every session key in this class.
        Session.Add("JustLoggedIn", "True")
        Response.Redirect("Search.aspx")

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Returns the Boolean answer of the middle layer's CheckPermissions. If an error is trapped by
    ''' the handler, the function falls through and returns False, the Boolean default.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler


        Dim oBizObject As Object
        Dim bReturnValue As Boolean

        ' For LDAP logins the real agent ID is replaced by the login type string, so permissions
        ' are checked for that login class rather than for the individual user.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        ' CreateObject binds late by ProgID, so the member calls below are resolved at run time. A
        ' misspelled member name fails only when the call runs.
        oBizObject = CreateObject("BizClass.NET")
        bReturnValue = oBizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = bReturnValue
        oBizObject = Nothing
        '--------------------------------------------------------
        Exit Function

Err_Handler:
        '--------------------------------------------------------
    End Function

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Abandoning the session discards every cached value and record lock key together, so no
        ' ClearDirtyData or SaveDirtyData call is needed before redirecting.
        Session.Abandon()
        Response.Redirect("Login.aspx")

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData()
        ' The console page's address is taken from the session, so the target depends on what was
        ' stored there earlier.
        Response.Redirect(Session("ConsolePage"))

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData()
        Response.Redirect("Worklog.aspx")

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler


        SaveDirtyData()
        Response.Redirect("Attachments.aspx")

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler


        SaveDirtyData()
        Response.Redirect("IncidentAssociations.aspx")

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Unlike the tab buttons, this method has no Handles clause. It is only reached if it is
    ''' attached to a control some other way.
    ''' </summary>
    Private Sub ProblemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData()
        Response.Redirect("Problem.aspx")

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Paging has no error handler, so any failure in BindData raised from here propagates.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, _
                      ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        Me.DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' The highlighted row index belongs to the old page, so it is dropped before the grid
        ' moves to a new page.
        Session.Remove("HighlightedIncidentImpactedArea")
        Session.Remove("IncidentImpactedAreaPageIndex")
        ' The new page index is kept in the session so the chosen page survives later requests.
        Session.Add("IncidentImpactedAreaPageIndex", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub

    ''' <summary>
    ''' Reacts only to the ID button column built in BindData; the CommandName checked here must
    ''' match the one set on objC1Col.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler


        If e.CommandName = "ImpactedAreaID_Click" Then
            Dim vImpactedAreaID As String
            ' The record ID is read from the grid's DataKeys at the clicked row's index, not from
            ' the cell text.
            vImpactedAreaID = CStr(DataGrid1.DataKeys(e.Item.ItemIndex))
            ' ClearDirtyData also removes RecordLockIncidentImpactedAreaID, so the new ID must be
            ' added after this call, as it is below.
            ClearDirtyData()
            Session.Remove("HighlightedIncidentImpactedArea")
            ' The stored highlight is the row's index within the current page, not a record ID.
            Session.Add("HighlightedIncidentImpactedArea", e.Item.ItemIndex)
            Session.Remove("RecordLockIncidentImpactedAreaID")
            Session.Add("RecordLockIncidentImpactedAreaID", vImpactedAreaID)
            ' Reloading the page leaves the new selection in the session for the next request to
            ' pick up.
            Response.Redirect("IncidentImpactedAreas.aspx")
        End If

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler


        ' With no incident selected there is nothing to list, and the grid keeps whatever it held
        ' before.
        If IsNothing(Session("RecordLockIncidentID")) Then
            Exit Sub
        End If

        'Get a dataset from the middle layer
        Dim RetrieveRecords As String
        ' The filter is built as a criteria string, for example "EAModuleID = 42" when the
        ' incident ID is 42.
        RetrieveRecords = "EAModuleID = " & Session("RecordLockIncidentID")

        Dim MaxRows As Object
        MaxRows = Session("MaxRows")

        Dim MyBizObject As Object
        Dim MyDataset As DataSet
        MyBizObject = CreateObject("BizClass.NET")
        ' Each field is aliased to C1 through C6 so the grid columns below bind to fixed names.
        ' The ID is fetched twice, once for the visible button column and once for the hidden C6
        ' column. The 9999 argument is passed in the row-limit position.
        MyDataset = MyBizObject.EAGet("ImpactedArea", "ImpactedAreaID as C1, Company as C2, BusinessUnit as C3, Status as C4, Description as C5, ImpactedAreaID as C6", RetrieveRecords, 9999, "ImpactedAreaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim NumRows As Object
        ' NumRows counts every row returned, not only the rows on the current page. It becomes the
        ' "Of" total in the footer.
        NumRows = MyDataset.Tables(0).Rows.Count

        ' Dim associative objects
        Dim adC2Col As BoundColumn
        Dim adC3Col As BoundColumn
        Dim adC4Col As BoundColumn
        Dim adC5Col As BoundColumn
        Dim adC6Col As BoundColumn


        ' Now dynamically add the datafields that we care about
        DataGrid1.Columns.Clear()
        Dim objC1Col As New ButtonColumn
        ' Header text is looked up in Application state by the session language plus a suffix. For
        ' example, the language "English" gives the key "English ID".
        objC1Col.HeaderText = Application.Item(Session("Language") & " ID")
        objC1Col.DataTextField = "C1"
        ' This CommandName is what DataGrid1_Click tests for, so the two strings must stay
        ' identical.
        objC1Col.CommandName = "ImpactedAreaID_Click"
        objC1Col.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(objC1Col)

        adC2Col = New BoundColumn
        adC2Col.HeaderText = Application.Item(Session("Language") & " Company")
        adC2Col.DataField = "C2"
        DataGrid1.Columns.Add(adC2Col)

        adC3Col = New BoundColumn
        adC3Col.HeaderText = Application.Item(Session("Language") & " Business Unit")
        adC3Col.DataField = "C3"
        DataGrid1.Columns.Add(adC3Col)

        adC4Col = New BoundColumn
        adC4Col.HeaderText = Application.Item(Session("Language") & " Status")
        adC4Col.DataField = "C4"
        DataGrid1.Columns.Add(adC4Col)

        adC5Col = New BoundColumn
        adC5Col.HeaderText = Application.Item(Session("Language") & " Description")
        adC5Col.DataField = "C5"
        DataGrid1.Columns.Add(adC5Col)

        adC6Col = New BoundColumn
        adC6Col.HeaderText = Application.Item(Session("Language") & " ID")
        adC6Col.DataField = "C6"
        ' Bound but hidden, so the ID stays in the grid's data without being shown a second time.
        adC6Col.Visible = False
        DataGrid1.Columns.Add(adC6Col)

        DataGrid1.DataSource = MyDataset.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the saved search criteria begin with "1=2", the empty grid shows no message at
            ' all; otherwise the localized "No Search Results" text is shown.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            ' The page number is shown 1-based: CurrentPageIndex 0 of a 3-page grid reads "Viewing
            ' Page 1 Of 3".
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            Dim iStart, iEnd As Integer
            ' The first row number assumes five rows per page, giving (page+1)*5-4. For page index
            ' 2 that is 3*5-4=11. With five items iEnd is 15, so the footer reads "Displaying
            ' 11-15 Of NumRows". On a short last page iEnd follows Items.Count.
            iStart = (DataGrid1.CurrentPageIndex + 1) * 5 - (5 - 1)
            iEnd = iStart + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & iStart & "-" & iEnd & " " & Application.Item(Session("Language") & " Of") & " " & NumRows
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        ' Disposed only on the success path; if an error is trapped, the handler skips these
        ' lines.
        MyDataset.Dispose()
        MyBizObject = Nothing
        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData()
        Response.Redirect("Audit.aspx")

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Like ProblemButton_Click, this method has no Handles clause. It clears the impacted-area
    ''' cache and flags a new incident before going to the incident page.
    ''' </summary>
    Private Sub NewProblemRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler


        ClearDirtyData()

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub ClearImpactedArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearImpactedArea.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Response.Redirect ends the current response, so when the session has timed out the
        ' clearing steps below do not run.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ClearDirtyData()
        ' ClearDirtyData empties the session cache, then ClearFields empties the controls and
        ' reloads the page.
        ClearFields()

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub ClearFields()
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler


        DBID.Text = ""
        Description.Text = ""
        CreateDate.Text = ""
        Submitter.Text = ""
        LastModifiedDate.Text = ""
        LastModifiedBy.Text = ""
        ' Each drop-down is reduced to one entry whose text is then blanked, so the list shows an
        ' empty choice and not the last record's values.
        Status.Items.Clear()
        Status.Items.Add(" ")
        Status.Items.Item(0).Text = ""
        Company.Items.Clear()
        Company.Items.Add(" ")
        Company.Items.Item(0).Text = ""
        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items.Item(0).Text = ""
        ImpactedAreaSite.Items.Clear()
        ImpactedAreaSite.Items.Add(" ")
        ImpactedAreaSite.Items.Item(0).Text = ""
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = ""
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items.Item(0).Text = ""
        ' Delete stays disabled until a record is loaded again, since there is no DBID to delete
        ' after clearing.
        DeleteImpactedArea.Enabled = False
        Session.Remove("RecordLockIncidentImpactedAreaID")
        SaveImpactedArea.Text = Application.Item(Session("Language") & " Save Impacted Area")
        Session.Remove("HighlightedIncidentImpactedArea")
        Session.Remove("IncidentImpactedAreaPageIndex")
        ' The redirect ends this request, so whatever a caller does after calling ClearFields does
        ' not run on this request.
        Response.Redirect("IncidentImpactedAreas.aspx")

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub DeleteImpactedArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteImpactedArea.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' A blank DBID means no area is selected. The message is sent as a client-side script in
        ' the ErrorMessage literal, which shows a VBScript MsgBox in the browser.
        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Impacted Area.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' First step of a two-step delete: the button text becomes the localized confirmation and
        ' is disabled, and the Yes and No buttons appear. The record is removed only in Yes_Click.
        DeleteImpactedArea.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteImpactedArea.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
        Yes.Visible = True
        No.Visible = True

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler


        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        ' Call into the middle layer
        Dim Ret As Boolean
        Dim DeleteRecordID As Object
        ' The ID to delete is taken from the DBID control as posted back, not from the session
        ' record lock.
        DeleteRecordID = DBID.Text

        Dim MyBizObject As Object
        MyBizObject = CreateObject("BizClass.NET")
        ' EADelete is called only for a numeric DBID, converted with CLng into the criteria, for
        ' example "ImpactedAreaID= 17". A non-numeric value deletes nothing, but the clearing
        ' steps below still run.
        If IsNumeric(DeleteRecordID) Then
            Ret = MyBizObject.EADelete("ImpactedArea", "ImpactedAreaID= " & CLng(DeleteRecordID), Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        MyBizObject = Nothing

        ClearDirtyData()
        ' ClearFields redirects back to this page, so the request ends here.
        ClearFields()

        Session.Remove("RecordLockIncidentImpactedAreaID")

        Response.Redirect("IncidentImpactedAreas.aspx")
        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Cancels the confirmation by disabling Yes and No and restoring the Delete button with
        ' its localized label. Yes and No stay visible but cannot be clicked.
        Yes.Enabled = False
        No.Enabled = False

        DeleteImpactedArea.Text = Application.Item(Session("Language") & " Delete")
        DeleteImpactedArea.Enabled = True

        '--------------------------------------------------------
        Exit Sub

Err_Handler:
        '--------------------------------------------------------
    End Sub

#Region " Web Form Designer Generated Code "

    '--------------------------------------------------------

#Region " inserted code "

#End Region


#End Region

End Class
